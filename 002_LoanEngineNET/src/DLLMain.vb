'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
' Class : DLLMain (inLoanEngine2.dll - Compiled as a Class Module)
'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
'
' Purpose: Called by External Client Code.
'          Initialises Licsing Functions and Provides Access to Initialisation Instuctions within DLL.
'
'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Module DLLMain

    ''' <summary>
    ''' Runs start-up in a fixed order: variables, licence file, licence keys, registry settings,
    ''' validation, then engine setup. InitVariables must come first because later steps build
    ''' registry paths from its globals. If the licence file loads without a duration, or fails to
    ''' load, gdblLicenseDuration falls back to gcstDefaultEvaluationDuration. InitialiseEngine is
    ''' reached only if ValidateLicense does not raise an error.
    ''' </summary>
    Public Sub InitLicense()

        'initialise variables if necessary
        'overrides those in component.lic
        Call InitVariables()

        'load details in componentname.lic
        If LoadLicenseFile() Then

            'override the default setting
            gblnIgnoreDefaultEvaluation = True

            'if not default duration specified in licensing then set to the current library's value
            'note  -a default must be set for this to work
            If gdblLicenseDuration = 0 Then gdblLicenseDuration = gcstDefaultEvaluationDuration

        Else

            'failed to read the file so initialise variables to defaults
            gdblLicenseDuration = LicensingConstants.gcstDefaultEvaluationDuration

        End If

        'load all the products license keys in
        LicenseKeys.InitialiseLicenseKeyNumbers()

        'MOVED FROM LOGIN - LOAD APPLICATION SPECIFE STUFF WITH ADDIN INCLUSIONS KIT THEN THESE CAN BE LOADED ON LOGON !!
        'initialise global settings
        'moved the method as these settings will be used and available for all users
        GetLicenseSettings()

        'VALDIATE PRODUCT INSTALLATION
        ValidateLicense()
        'note now (post validation) the License status will now reflect full, evaluation or unlicensed.

        'perform initialisation of engine
        Call InitialiseEngine()


    End Sub
    ''' <summary>
    ''' Sets the names used for titles, messages and registry paths; gstrRegRootKey\gstrRegAppKey is
    ''' the parent of the Record Locks and User Record Locks keys. The values are fixed, so calling
    ''' this again resets any changes.
    ''' </summary>
    Public Sub InitVariables()

        'version 1.1.0.0
        gstrRegAppTitle = "Loan Engine VB.NET"

        'version 1.1.0.0
        gstrRegAppKey = "Loan Engine VB.NET"

        'version 1.1.0.0
        'used in MsgBoxes !!
        gstrAppTitle = "Loan Engine VB.NET"

        gstrAppProductName = "Loan Engine for VB.NET"

        'CASE SENSITIVE TO FILE NAME !!!
        gstrAppLicense = "LoanEngineNET"

        ' Same text as gcstApplicationKey, so the lock keys and the licence settings sit under one
        ' root.
        gstrRegRootKey = "Software\MIROVAN Components"

    End Sub
    ''' <summary>
    ''' Passes when the product is registered, licensed or in evaluation. Otherwise it jumps to the
    ''' handler, which clears gblnValidating and raises vbObjectError + 3 with the product name.
    ''' gblnValidated becomes True only on the passing path.
    ''' </summary>
    Private Sub ValidateLicense()

        'PURPOSE:                                   POP APPLICATION u to IAPPLICATIONAND TEST IT SOMEHOW
        'CREATION DATE:                             201102
        'BRIEF DESIGN DETAILS:                      As per PROCEDURE

        On Error GoTo ErrorHandler

        ' Re-entry guard: a nested call made while validation is in progress returns at once
        ' without validating.
        If gblnValidating = True Then Exit Sub

        Dim lobjISetup As New ISetup
        Dim lblnRegistered As Boolean
        Dim lblnEvaluation As Boolean
        Dim lblnLicensed As Boolean

        gblnValidating = True

        ' The application path comes from ISetup before any checks run.
        gstrAppPath = lobjISetup.Path
        gstrLicenseKeyLink = "http://www.ralrolor.example/software/components/order"

        ' Only registration is checked here; the evaluation and licensed states come from globals
        ' set earlier in InitLicense.
        lblnRegistered = IsProductRegistered()
        lblnEvaluation = gblnEvaluation
        lblnLicensed = gblnLicensed


        'If the product is registered then do not need to continue to validate 
        'If product has an evaluation period to use then do not need to continue to validate version -as can use evaluation
        'If the product has not been evaluated or registered then need to valiidate progress as cannot be running in current 'unlicensed' state -you cannot register if you dont know what version you have 
        If lblnRegistered = False And lblnLicensed = False And lblnEvaluation = False Then GoTo ErrorHandler

        gblnValidating = False
        gblnValidated = True

        Exit Sub

ErrorHandler:

        ' Clearing the flag before raising lets a later InitLicense attempt validate again.
        gblnValidating = False
        Err.Raise(vbObjectError + 3, gstrAppTitle, "Cannot Validate License Information for " & gstrAppProductName & ".")
        Exit Sub


    End Sub
    ''' <summary>
    ''' Reads optional branding and link settings from HKLM\gcstApplicationKey\gcstProductGUID.
    ''' Because of Resume Next, a missing key or value leaves the related global untouched. GetValue
    ''' returns Nothing for a missing value, and Trim turns that into an empty string, so the checks
    ''' below just fail. Flags are only ever set to True here, never reset.
    ''' </summary>
    Private Sub GetLicenseSettings()

        On Error Resume Next

        '               <---[SETTINGS ON LOGIN]
        'get suppress logo                                                  SuppressLogoStr                     - sir
        'logo image
        'get home page                                                      HomePage                            - sir

        '               <---[SETTINGS ON PASSWORD]
        'override license key link                                          OverrideLicKeyLinksStr              - sir
        'get licence key link                                               LicenceKeyWebIPLink                 - sir
        'get alt license key link                                           AltLicenceKeyLink                   - sir
        'get suppress get key message license key reminder screen           SuppressGetKeyMessageScreenStr      - sir
        'get license key reminder message                                   SuppressGetKeyMessageScreenStr      - as

        'DECLARATIONS
        Dim lRegistry As Microsoft.Win32.RegistryKey
        Dim lstrKey As String
        Dim lstrValue As String


        'SET REGISTRY KEY
        lRegistry = Registry.LocalMachine.OpenSubKey(gcstApplicationKey & "\" & gcstProductGUID, True)


        '----------
        'GET SUPPRESS LOGO - ---------SIR
        '----------
        lstrKey = "Suppress Logo"
        lstrValue = lRegistry.GetValue(lstrKey)

        ' The comparison ignores case and surrounding spaces, so "true" and " TRUE " both count;
        ' any other text leaves the flag unchanged.
        If UCase(Trim(lstrValue)) = "TRUE" Then
            gblnSuppressLogo = True
        End If

        'GET LOGO IMAGE
        If gblnSuppressLogo = False Then

            ' The logo image is read only when the logo is not suppressed, and an empty value
            ' keeps the earlier gstrLogoImage.
            lstrKey = "Logo Image"
            lstrValue = lRegistry.GetValue(lstrKey)

            If Trim(lstrValue) <> vbNullString Then gstrLogoImage = Trim(lstrValue)

        End If

        '----------
        'GET SUPPRESS GET KEY MESSAGE SCREEN - ---------SIR
        '----------
        lstrKey = "Suppress Get Key Message"
        lstrValue = lRegistry.GetValue(lstrKey)

        If UCase(Trim(lstrValue)) = "TRUE" Then
            gblnSuppressGetKeyMessage = True
        End If

        'GET KEY MESSAGE
        If gblnSuppressGetKeyMessage = False Then

            ' Read only when the reminder is not suppressed; an empty value keeps the existing
            ' gstrGetKeyMessage.
            lstrKey = "Get Key Message"
            lstrValue = lRegistry.GetValue(lstrKey)

            If Trim(lstrValue) <> vbNullString Then gstrGetKeyMessage = Trim(lstrValue)

        End If

        '----------
        'GET HOME PAGE - ---------SIR
        '----------
        lstrKey = "Home Page"
        lstrValue = lRegistry.GetValue(lstrKey)

        If Trim(lstrValue) <> vbNullString Then gstrHomePage = Trim(lstrValue)


        '----------
        'GET OVERRIDE LIC KEY LINKS ---------SIR
        '----------
        lstrKey = "Override License Key Links"
        lstrValue = lRegistry.GetValue(lstrKey)

        ' Both links are read only when the override flag is set; otherwise gstrLicenseKeyLink and
        ' gstrAltLicenseKeyLink keep their earlier values.
        If UCase(Trim(lstrValue)) = "TRUE" Then
            gblnOverrideLicKeyLinks = True
        End If


        'GET LICENCE KEY WEB LINK ---------SIR
        If gblnOverrideLicKeyLinks = True Then

            lstrKey = "License Key Link"
            lstrValue = lRegistry.GetValue(lstrKey)

            If Trim(lstrValue) <> vbNullString Then gstrLicenseKeyLink = Trim(lstrValue)

            'GET ALT LICENCE KEY WEB LINK ---------SIR
            lstrKey = "Alt License Key Link"
            lstrValue = lRegistry.GetValue(lstrKey)

            If Trim(lstrValue) <> vbNullString Then gstrAltLicenseKeyLink = Trim(lstrValue)

        End If

    End Sub

    ''' <summary>
    ''' Engine setup consists only of loading defaults, and it runs last in InitLicense, after
    ''' validation.
    ''' </summary>
    Private Sub InitialiseEngine()

        'load engine or tab dependent or application constants
        'and disable menus that are disabled

        'load defauls
        Call LoadDefaultSettings()

    End Sub
    Private Sub LoadDefaultSettings()

        ' Set unconditionally on every start-up, so any earlier value is overwritten.
        gblnIgnoreSyncErrors = True


    End Sub


End Module
