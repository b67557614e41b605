Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic

Module ActiveXLicensing
	'
	' Publisher ID and control reference for the eSellerate service
	Public Const eSelleratePUB As String = "PUB-PLACEHOLDER"
	Public Const eSellerateLibRef As String = "eSellerateControl.365"
	
	Public Const TRIAL_NAG_PERIOD As Short = 15
	
	' Set the Evaluation to be enhanced for CPU control
	Public Const ENHANCED_SERIALS As Boolean = True
	Private Const MaxAllowedCPUS As Short = 32767
	
	Private Const cstRegEnUser As String = "ASKLAJLKJGFLSDKJFL"
	Private Const cstRegEnOrg As String = "EWOPIRPOEWIDMNVCL"
	Private Const cstRegEnFirstUseDate As String = "EPOWIJJFIOREJFOIJRD"
    Private Const cstRegEnExpiryDate As String = "SJJSD9S8JGFJDGKLFJDJ"
    Private Const cstRegEnLicenseKey As String = "OIQJDIJDOIJEWIJOIDEW7"
    Private Const cstRegEnEvaluationExpired As String = "WQPOIUEIKLDSCKNKLNCDBHD"
    Private Const cstRegEnLicenseGUID As String = "KLDSMFLKMSA28MDCCLN332094DK"
    Private Const cstRegEnSerialNumber As String = "VNSLKFNMKLWM02C3095JM70947N"
    Private Const cstRegEnValidationDate As String = "FDLJKWJFCM29URNC274CN9WEURMCWQ"
    Private Const INI_LICENSE_SECTION As String = "Licensing"
    Private Const INI_LICENSE_GUID As String = "License GUID"
    Private Const INI_LICENSE_PRODUCT_GUID As String = "License Product GUID"
    Private Const INI_LICENSE_USER As String = "License User"
    Private Const INI_LICENSE_TYPE As String = "License Type"
    Private Const INI_LICENSE_REFERENCE As String = "License Reference"
    Private Const INI_LICENSE_ISSUED As String = "License Issued"
    Private Const INI_LICENSE_DURATION As String = "License Duration"
    Private Const INI_LICENSE_VALIDATION As String = "License Validation"
    Private Const INI_LICENSE_SILENT As String = "License Silent"
    Public LicenseForm As New frmLicense
    '''' eSellerate Vars
    Public ProductID As String
    Public SKU As String
    Public RefNum As String
    Public PubID As String
    Public PCertificate As String
    Public Activation As String
    Public AffiliateID As String
    Public CouponID As String
    Public Prefix As String
    Public PublisherKey As String
    Public HomePage As String
    Public KeyLink As String
    Public BuyLink As String
    Public PreviewBuy As Boolean

    Enum LicenseType
        EvaluationLicense = 0
        CPU1License = 1
        CPU4License = 2
        CPU8License = 3
        CPU16License = 4
        CPU32License = 5
        CPU64License = 6
        CPU128License = 7
        CPU256License = 8
        CPU512License = 9
        SiteLicense = 10
    End Enum

    Public Structure LicenseFile
        <VBFixedString(100)> Dim ProductGUID As String
        <VBFixedString(100)> Dim LicenseGUID As String
        <VBFixedString(50)> Dim LicenseUser As String
        <VBFixedString(50)> Dim LicenseType As String
        <VBFixedString(50)> Dim LicenseReference As String
        Dim LicenseIssued As Date
        Dim LicenseDuration As Double
        Dim LicenseValidation As Short
        Dim LicenseSilent As Boolean
        <VBFixedString(512)> Dim LicenseNotice As String
    End Structure ' LicenseFile
    Structure LicenseHeader
        <VBFixedString(2048)> Dim LicenseString As String
    End Structure ' LicenseHeader

    Structure LicenseBlock
        <VBFixedString(50)> Dim LicenseKey As String
        <VBFixedString(100)> Dim LicenseGUID As String
        <VBFixedString(50)> Dim RegisteredUser As String
        <VBFixedString(100)> Dim RegisteredComputer As String
        <VBFixedString(50)> Dim RegisteredOrganization As String
        <VBFixedString(512)> Dim LicenseNotice As String
    End Structure
    Public gstrAppPath As String
    Public gstrAppTitle As String
    Public gstrAppProductName As String
    Public gstrAppLicense As String
    Public gblnValidating As Boolean
    Public gblnValidated As Boolean
    Public gblnLicensed As Boolean
    Public gblnEvaluation As Boolean
    Public genuLicenseType As LicenseType
    Public gstrLicenseGUID As String
    Public gstrLicenseUser As String
    Public gstrLicenseType As String
    Public gstrLicenseReference As String
    Public gdteLicenseIssued As Date
    Public gdblLicenseDuration As Double
    Public gintLicenseValidation As Short
    Public gblnLicenseSilent As Boolean
    Public gstrLicenseKeyLink As String
    Public gstrAltLicenseKeyLink As String
    Public gblnIgnoreDefaultEvaluation As Boolean
    Public gblnSuppressLogo As Boolean
    Public gstrLogoImage As String
    Public gblnOverrideLicKeyLinks As Boolean
    Public gstrGetKeyMessage As String
    Public gstrHomePage As String
    Public gblnSuppressGetKeyMessage As Boolean

    Public Function CheckLicenseKey(ByRef strKey As String) As Boolean
        Dim intKeyIndex As Short
        Dim udtCryptoAPI As CryptoAPI
        Dim strLicenseKey As String
        Dim strEncryptedKey As String

        udtCryptoAPI = New CryptoAPI

        If Trim(strKey) = "" Then
            Exit Function
        End If

        For intKeyIndex = 1 To LicenseKeys.GetLicenseKeyCount
            strLicenseKey = udtCryptoAPI.Decrypt(GetLicenseKey(intKeyIndex), "ENCRYPTION-KEY-PLACEHOLDER")

            'If the CURRENT license = the CURRENT array key then set the
            'type of license from the index of the KEY

            If Trim(UCase(strKey)) = Trim(UCase(strLicenseKey)) Then
                CheckLicenseKey = True
                genuLicenseType = GetLicenseType(intKeyIndex)
                strEncryptedKey = strLicenseKey
                Exit For
            End If

        Next intKeyIndex

    End Function

    '
    Public Function GetLicenseType(ByRef KeyIndex As Short) As LicenseType

        Select Case KeyIndex
            Case 1 To 100
                GetLicenseType = LicenseType.CPU1License
            Case 101 To 200
                GetLicenseType = LicenseType.CPU4License
            Case 201 To 300
                GetLicenseType = LicenseType.CPU8License
            Case 301 To 400
                GetLicenseType = LicenseType.CPU16License
            Case 401 To 500
                GetLicenseType = LicenseType.CPU32License
            Case 501 To 600
                GetLicenseType = LicenseType.CPU64License
            Case 601 To 700
                GetLicenseType = LicenseType.CPU128License
            Case 701 To 800
                GetLicenseType = LicenseType.CPU256License
            Case 801 To 900
                GetLicenseType = LicenseType.CPU512License
            Case 901 To 1000
                GetLicenseType = LicenseType.SiteLicense
            Case Else
                GetLicenseType = LicenseType.EvaluationLicense
        End Select

    End Function

    Public Function GetRequiredLicenseType(ByRef NumCPUS As Short) As LicenseType

        Select Case NumCPUS
            Case 1
                GetRequiredLicenseType = LicenseType.CPU1License
            Case 2 To 4
                GetRequiredLicenseType = LicenseType.CPU4License
            Case 5 To 8
                GetRequiredLicenseType = LicenseType.CPU8License
            Case 7 To 16
                GetRequiredLicenseType = LicenseType.CPU16License
            Case 17 To 32
                GetRequiredLicenseType = LicenseType.CPU32License
            Case 33 To 64
                GetRequiredLicenseType = LicenseType.CPU64License
            Case 65 To 128
                GetRequiredLicenseType = LicenseType.CPU128License
            Case 129 To 256
                GetRequiredLicenseType = LicenseType.CPU256License
            Case 257 To 512
                GetRequiredLicenseType = LicenseType.CPU512License
            Case 513 To MaxAllowedCPUS
                GetRequiredLicenseType = LicenseType.SiteLicense
            Case Else
                GetRequiredLicenseType = LicenseType.EvaluationLicense
        End Select
    End Function

    Public Function GetLicenseTypeName(ByRef enuLicenseType As LicenseType) As String
        GetLicenseTypeName = ""
        Select Case enuLicenseType
            Case ActiveXLicensing.LicenseType.EvaluationLicense
                GetLicenseTypeName = "Evaluation"
            Case ActiveXLicensing.LicenseType.CPU1License
                GetLicenseTypeName = "Single Developer"
            Case ActiveXLicensing.LicenseType.CPU4License
                GetLicenseTypeName = "Four Developers"
            Case ActiveXLicensing.LicenseType.CPU8License
                GetLicenseTypeName = "Eight Developers"
            Case ActiveXLicensing.LicenseType.CPU16License
                GetLicenseTypeName = "Sixteen Developers"
            Case ActiveXLicensing.LicenseType.CPU32License
                GetLicenseTypeName = "Thirty Two Developers"
            Case ActiveXLicensing.LicenseType.CPU64License
                GetLicenseTypeName = "Sixty Four Developers"
            Case ActiveXLicensing.LicenseType.CPU128License
                GetLicenseTypeName = "One Hundred and Twenty Eight Developers"
            Case ActiveXLicensing.LicenseType.CPU256License
                GetLicenseTypeName = "Two Hundred and Fifty Six Developers"
            Case ActiveXLicensing.LicenseType.CPU512License
                GetLicenseTypeName = "Five Hundred and Twelve Developers"
            Case ActiveXLicensing.LicenseType.SiteLicense
                GetLicenseTypeName = "Site License"
        End Select

    End Function ' GetLicenseTypeName
    Public Function ValidateLicenseType(ByRef NumCPUS As Integer) As Boolean
        '
        Dim intMaxCPUS As Integer
        Dim blnCancelled As Boolean
        '
        Select Case genuLicenseType
            Case LicenseType.EvaluationLicense
                intMaxCPUS = System.Int16.MaxValue
            Case LicenseType.CPU1License
                intMaxCPUS = 1
            Case LicenseType.CPU4License
                intMaxCPUS = 4
            Case LicenseType.CPU8License
                intMaxCPUS = 8
            Case LicenseType.CPU16License
                intMaxCPUS = 16
            Case LicenseType.CPU32License
                intMaxCPUS = 32
            Case LicenseType.CPU64License
                intMaxCPUS = 64
            Case LicenseType.CPU128License
                intMaxCPUS = 128
            Case LicenseType.CPU256License
                intMaxCPUS = 256
            Case LicenseType.CPU512License
                intMaxCPUS = 512
            Case LicenseType.SiteLicense
                intMaxCPUS = System.Int16.MaxValue
        End Select
        '
        ' If we have more CPUS than allowed make it go through
        If ((genuLicenseType <> LicenseType.SiteLicense) And _
            (genuLicenseType <> LicenseType.EvaluationLicense)) Then
            '
            If (NumCPUS > intMaxCPUS) Then
                ValidateLicenseType = False
                LicenseForm.InvalidType = True
                LicenseForm.ShowDialog()
                blnCancelled = LicenseForm.Cancelled
                If Not blnCancelled Then ValidateLicenseType = True
                LicenseForm.Close()
            Else
                ValidateLicenseType = True
            End If
        Else
            ValidateLicenseType = True
        End If
    End Function

    Public Sub WriteLicenseKeyFile(ByRef strLicenseKey As String, ByRef strRegisteredUser As String, ByRef strRegisteredOrganization As String)
        '************************************************************************************************
        '** This sub creates the License file on disk and stores the encrypted License Key in the file. **
        '************************************************************************************************

        Dim intLicKeyFileNum As Short
        Dim strLicenseFilePathName As String
        Dim intRecordLenght As Short
        Dim udtLicStructBlock As LicenseBlock
        Dim strLicenseInfo As String
        Dim strLicenseGUID As String
        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        If strLicenseKey = "" Then Exit Sub

        strLicenseFilePathName = gstrAppPath & "\" & gstrAppLicense & ".lic"

        If My.Computer.FileSystem.FileExists(strLicenseFilePathName) Then
            On Error Resume Next
            SetAttr(strLicenseFilePathName, FileAttribute.Normal)
        End If

        intLicKeyFileNum = FreeFile()
        intRecordLenght = Len(udtLicStructBlock)
        FileOpen(intLicKeyFileNum, strLicenseFilePathName, OpenMode.Random, OpenAccess.ReadWrite, , intRecordLenght)

        strLicenseInfo = gstrAppProductName & " " & My.Application.Info.Copyright & vbCrLf
        strLicenseInfo = strLicenseInfo & "Warning:  This product is licensed to you pursuant to the terms of the" & vbCrLf & _
            "License agreement included with the original software, and is" & vbCrLf & _
            "protected by copyright law and international treaties.  Unauthorized" & vbCrLf & _
            "reproduction or distribution may result in severe civil and criminal" & vbCrLf & _
            "penalties, and will be prosecuted to the maximum extent possible under the law."

        strLicenseGUID = GetGUID()
        SetLicenseGUID(strLicenseGUID)

        strLicenseKey = udtCryptoAPI.Encrypt(strLicenseKey, "ENCRYPTION-KEY-PLACEHOLDER")
        strLicenseGUID = udtCryptoAPI.Encrypt(strLicenseGUID, "ENCRYPTION-KEY-PLACEHOLDER")

        udtLicStructBlock.LicenseKey = strLicenseKey
        udtLicStructBlock.LicenseGUID = strLicenseGUID
        udtLicStructBlock.RegisteredUser = strRegisteredUser
        udtLicStructBlock.RegisteredComputer = My.Computer.Name
        udtLicStructBlock.RegisteredOrganization = strRegisteredOrganization
        udtLicStructBlock.LicenseNotice = strLicenseInfo

        FilePut(intLicKeyFileNum, udtLicStructBlock, 1)
        FileClose(intLicKeyFileNum)

    End Sub


    Public Function GetRegisteredLicenseKey(Optional ByRef strLicenseGUID As String = "") As String
        '***************************************************************************************************
        '** This Function tries to open the Product Key File, if the file is present it grabs the license **
        '** key from it's structured block.  The Key is then extracted from the structure and Decrypted   **
        '** before being handed back to the caller                                                         **
        '***************************************************************************************************
        On Error Resume Next

        Dim intLicKeyFileNum, intRecordLength As Short
        Dim strLicenseFilePathName As String
        Dim udtLicenseGotken As LicenseBlock
        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        GetRegisteredLicenseKey = ""

        strLicenseFilePathName = gstrAppPath & "\" & gstrAppLicense & ".lic"

        intLicKeyFileNum = FreeFile()
        intRecordLength = Len(udtLicenseGotken)

        If My.Computer.FileSystem.FileExists(strLicenseFilePathName) Then
            FileOpen(intLicKeyFileNum, strLicenseFilePathName, OpenMode.Random, OpenAccess.Read, OpenShare.Shared, intRecordLength)
            FileGet(intLicKeyFileNum, udtLicenseGotken, 1)

            GetRegisteredLicenseKey = udtLicenseGotken.LicenseKey
            strLicenseGUID = Trim(udtLicenseGotken.LicenseGUID)

            If GetRegisteredLicenseKey <> "" Then
                GetRegisteredLicenseKey = udtCryptoAPI.Decrypt(GetRegisteredLicenseKey, "ENCRYPTION-KEY-PLACEHOLDER")
                GetRegisteredLicenseKey = Trim(Left(GetRegisteredLicenseKey, 19))

            End If

            If strLicenseGUID <> "" Then strLicenseGUID = udtCryptoAPI.Decrypt(strLicenseGUID, "ENCRYPTION-KEY-PLACEHOLDER")
            FileClose(intLicKeyFileNum)
        End If

    End Function

    Public Function GetValidationDate() As String

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)
        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnValidationDate, "ENCRYPTION-KEY-PLACEHOLDER")

        GetValidationDate = CStr(regkey.GetValue(strRegistryItem))

        GetValidationDate = Trim(udtCryptoAPI.Decrypt(GetValidationDate, "ENCRYPTION-KEY-PLACEHOLDER"))

    End Function


    Public Function GetFirstUseDate() As String
        '************************************************************************************************
        '** This Function attempts to find and read a registry entry that contains the date that the
        '** component was first used if available.
        '************************************************************************************************

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnFirstUseDate, "ENCRYPTION-KEY-PLACEHOLDER")

        GetFirstUseDate = CStr(regkey.GetValue(strRegistryItem))

        GetFirstUseDate = Trim(udtCryptoAPI.Decrypt(GetFirstUseDate, "ENCRYPTION-KEY-PLACEHOLDER"))

    End Function

    Public Function GetEvaluationExpired() As Boolean
        '************************************************************************************************
        '** This Function attempts to find and read a registry entry to check if the Evaluation has    **
        '** Expired on this system                                                                       **
        '************************************************************************************************

        If gblnIgnoreDefaultEvaluation Then Exit Function

        Dim regkey As Microsoft.Win32.RegistryKey
        Dim udtCryptoAPI As CryptoAPI
        Dim strRetreivedString, strRegistryItem As String

        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        strRegistryItem = udtCryptoAPI.Encrypt(cstRegEnEvaluationExpired, "ENCRYPTION-KEY-PLACEHOLDER")

        strRetreivedString = Trim(CStr(regkey.GetValue(strRegistryItem)))

        GetEvaluationExpired = IIf(UCase(udtCryptoAPI.Decrypt(strRetreivedString, "ENCRYPTION-KEY-PLACEHOLDER")) = "TRUE", True, False)

    End Function

    Public Function GetExpiryDate() As String
        '************************************************************************************************
        '** This Function attempts to find and read a registry entry that contains the date that the
        '** Evaluation will expire                                                                       **
        '************************************************************************************************

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)
        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnExpiryDate, "ENCRYPTION-KEY-PLACEHOLDER")

        GetExpiryDate = CStr(regkey.GetValue(strRegistryItem))

        GetExpiryDate = Trim(udtCryptoAPI.Decrypt(GetExpiryDate, "ENCRYPTION-KEY-PLACEHOLDER"))

    End Function

    Public Function GetRegisteredUser() As String
        '********************************************************************************************************************
        '** This Function attempts to find and read a registry entry that contains the user for             **
        '** this version of component.  Although the User could be set through other means this Function   **
        '** ONLY Uses the registry to read the User from, it is up to you to create the View User Dialogs **
        '** Code to read the User from the Registry and write back to the Registry.                        **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        Dim strRegKey As String

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)
        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnUser, "ENCRYPTION-KEY-PLACEHOLDER")

        strRegKey = CStr(regkey.GetValue(strRegistryItem))

        GetRegisteredUser = Trim(udtCryptoAPI.Decrypt(strRegKey, "ENCRYPTION-KEY-PLACEHOLDER"))

    End Function


    Public Function GetLicenseGUID() As String
        '********************************************************************************************************************
        '** This Function attempts to find and read a registry entry that contains the License GUID         **
        '** this version of component.                                                                     **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        Dim strRegKey As String

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnLicenseGUID, "ENCRYPTION-KEY-PLACEHOLDER")

        strRegKey = CStr(regkey.GetValue(strRegistryItem))

        GetLicenseGUID = Trim(udtCryptoAPI.Decrypt(strRegKey, "ENCRYPTION-KEY-PLACEHOLDER"))
    End Function

    Public Function GetSerialNumber() As String
        '********************************************************************************************************************
        '** This Function attempts to find and read a registry entry that contains the Serial Number         **
        '** this version of component.                                                                     **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        Dim strRegKey As String

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnSerialNumber, "ENCRYPTION-KEY-PLACEHOLDER")

        strRegKey = CStr(regkey.GetValue(strRegistryItem))

        GetSerialNumber = Trim(udtCryptoAPI.Decrypt(strRegKey, "ENCRYPTION-KEY-PLACEHOLDER"))
    End Function

    Public Function GetRegisteredOrganization() As String
        '********************************************************************************************************************
        '** This Function attempts to find and read a registry entry that contains the organization for    **
        '** this version of component.  Although the organization could be set through other means this    **
        '** Function ONLY Uses the registry to read the Organization from, it is up to you to create the  **
        '** View User Dialogs Code to read the User and Organization from the Registry and write back to **
        '** the Registry.                                                                                 **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey, udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        Dim strRegKey As String

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)
        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnOrg, "ENCRYPTION-KEY-PLACEHOLDER")

        strRegKey = CStr(regkey.GetValue(strRegistryItem))

        GetRegisteredOrganization = Trim(udtCryptoAPI.Decrypt(strRegKey, "ENCRYPTION-KEY-PLACEHOLDER"))
    End Function

    Public Function ValidateEvaluation() As Boolean
        '
        '************************************************************************************************
        '** This Function reads the defined First Use Date from the registry (if any) and checks that  **
        '** the system date has not been set back before the date the component was first used.        **
        '************************************************************************************************

        Dim intDaysSinceFirstUse As Short
        Dim blnValidEvaluation As Boolean
        Dim dteTodaysDate As String
        Dim dteFirstUse As String

        ' First check if the evaluation has already been locked
        If ReadLock() = True Then

        Else
            ' Get Todays date
            dteTodaysDate = CStr(Today)

            ' Get the First Use Date
            dteFirstUse = GetFirstUseDate()
            If Trim(dteFirstUse) = "" Then Exit Function

            ' Subtract the First Login Date from Todays date to get the difference in Days between the Two Dates
            intDaysSinceFirstUse = DateDiff(DateInterval.Day, CDate(dteFirstUse), CDate(dteTodaysDate))
            ' If the Days Difference is less than zero then the system date was changed backwards, so lock the evaluation
            If intDaysSinceFirstUse >= 0 Then
                blnValidEvaluation = True
            Else
                WriteLock(True)
            End If

            If blnValidEvaluation Then ValidateEvaluation = True

        End If
    End Function

    Public Function IsEvaluationSet() As Boolean
        '*****************************************************************************************************
        '** This Function attempts to find and read a registry entry showing that the first date that     **
        '** the component was used.                                                                       **
        '*****************************************************************************************************

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)
        If Not IsNothing(regkey) Then
            Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnFirstUseDate, "ENCRYPTION-KEY-PLACEHOLDER")

            Dim strTempUser As String = CStr(regkey.GetValue(strRegistryItem))

            If Trim(strTempUser) <> "" Then
                Return True
            Else
                Return False
            End If

        End If

    End Function

    Public Sub SetEvaluation()
        ' set the Evaluation in a Dev state to assist with development
        SetFirstUse()
        SetFirstUseDate()
        SetExpiryDate()
    End Sub
    Public Sub SetValidationDate()
        '*************************************************************************************************************
        '** This Sub sets the last time the registration was checked against an online license Server
        '**********************************************************************************************

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnValidationDate, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strTodaysDate As String = udtCryptoAPI.Encrypt(CStr(Today), "ENCRYPTION-KEY-PLACEHOLDER")

        regkey.SetValue(strRegistryItem, CObj(strTodaysDate))
    End Sub

    Public Sub SetFirstUseDate()
        '*************************************************************************************************************
        '** This Sub sets the first Date the component was first used if not set already.
        '**********************************************************************************************

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI

        udtCryptoAPI = New CryptoAPI


        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnFirstUseDate, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strTodaysDate As String = udtCryptoAPI.Encrypt(CStr(Today), "ENCRYPTION-KEY-PLACEHOLDER")

        regkey.SetValue(strRegistryItem, CObj(strTodaysDate))
    End Sub
    Public Sub SetExpiryDate()
        '*************************************************************************************************************
        '** This Sub sets the Evaluation Expiry Date based on the First Use date and the Days of Evaluation
        '**********************************************************************************************

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnExpiryDate, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strExpiryDate As String = DateAdd(DateInterval.Day, gdblLicenseDuration, CDate(CStr(Today)))
        strExpiryDate = udtCryptoAPI.Encrypt(strExpiryDate, "ENCRYPTION-KEY-PLACEHOLDER")

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        regkey.SetValue(strRegistryItem, CObj(strExpiryDate))


    End Sub

    Public Sub SetEvaluationExpired()
        ' Set the Evaluation Expiry flag to disallow any attempts to get around the expiry
        '
        ' NOTE: PEOPLE MAY NOT BE ABLE TO RE-REGISTER AFTER AN EXPIRED LICENSE IS RE-INSTALLED.
        ' THE FIRST USED DATE AND EVALUATION EXPIRY DATE ARE STILL STORED. THE OBJECTIVE IS TO
        ' DISALLOW THE USER FROM FURTHER EVALUATION OF THE PRODUCT.
        '
        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnEvaluationExpired, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strEvaluationExpired As String = udtCryptoAPI.Encrypt("TRUE", "ENCRYPTION-KEY-PLACEHOLDER")

        regkey.SetValue(strRegistryItem, CObj(strEvaluationExpired))


    End Sub

    Public Sub SetRegisteredUser(ByRef RegisteredUser As String)

        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnUser, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strUser As String = udtCryptoAPI.Encrypt(RegisteredUser, "ENCRYPTION-KEY-PLACEHOLDER")

        regkey.SetValue(strRegistryItem, CObj(strUser))


    End Sub
    Public Sub SetRegisteredOrganization(ByRef Organization As String)
        '********************************************************************************************************************
        '** This SUB attempts to Write to a registry entry that contains the organization for   **
        '** this version of component.  Although the organization could be set through other means this  **
        '** SUB ONLY Uses the registry to Write the organization to, it is up to you to create the      **
        '** View User Dialogs Code to Write the User and organization to the Registry.                    **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey

        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI


        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnOrg, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strOrganization As String = udtCryptoAPI.Encrypt(Organization, "ENCRYPTION-KEY-PLACEHOLDER")

        regkey.SetValue(strRegistryItem, CObj(strOrganization))



    End Sub
    Public Sub SetLicenseGUID(ByRef LicenseGUID As String)
        '********************************************************************************************************************
        '** This SUB attempts to Write to a registry entry that contains the License GUID for              **
        '** this version of component.                                                                     **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey
        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnLicenseGUID, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strLicenseGUID As String = udtCryptoAPI.Encrypt(LicenseGUID, "ENCRYPTION-KEY-PLACEHOLDER")

        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)

        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        regkey.SetValue(strRegistryItem, CObj(strLicenseGUID))


    End Sub

    Public Sub SetSerialNumber(ByRef SerialNumber As String)
        '********************************************************************************************************************
        '** This SUB attempts to Write to a registry entry that contains the  Serial Number for            **
        '** this version of component.                                                                     **
        '********************************************************************************************************************
        Dim regkey As Microsoft.Win32.RegistryKey
        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI


        regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", True)
        If IsNothing(regkey) Then ' Check if the key exists and if it doesn't, create it!
            regkey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If

        Dim strRegistryItem As String = udtCryptoAPI.Encrypt(cstRegEnSerialNumber, "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strSerialNumber As String = udtCryptoAPI.Encrypt(SerialNumber, "ENCRYPTION-KEY-PLACEHOLDER")

        regkey.SetValue(strRegistryItem, CObj(strSerialNumber))


    End Sub

    Sub WriteLock(ByRef blnStatus As Boolean)
        Dim objCypto As CryptoAPI
        objCypto = New CryptoAPI
        Dim strKey As String
        strKey = objCypto.Encrypt("Locked", "ENCRYPTION-KEY-PLACEHOLDER")
        Dim strstatus As String
        If blnStatus Then
            strstatus = "TRUE"
        Else
            strstatus = "FALSE"
        End If
        Dim strValue As String
        strValue = objCypto.Encrypt(strstatus, "ENCRYPTION-KEY-PLACEHOLDER")
        SaveSetting("8a04ca07-7ee6-498e-8c44-6d941346072a", "Settings", strKey, strValue)
    End Sub

    Function ReadLock() As Boolean
        Dim udtCryptoAPI As CryptoAPI
        Dim strValue, strSetting, strKey As String

        strSetting = ""

        udtCryptoAPI = New CryptoAPI
        strKey = udtCryptoAPI.Encrypt("Locked", "ENCRYPTION-KEY-PLACEHOLDER")
        strValue = GetSetting("8a04ca07-7ee6-498e-8c44-6d941346072a", "Settings", strKey, "")
        If strValue <> "" Then
            strSetting = Trim(udtCryptoAPI.Decrypt(strValue, "ENCRYPTION-KEY-PLACEHOLDER"))
        End If
        If UCase(strSetting) = "TRUE" Then
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub SetFirstUse()

        Dim udtCryptoAPI As CryptoAPI
        Dim strKey, strValue As String

        udtCryptoAPI = New CryptoAPI

        strKey = udtCryptoAPI.Encrypt("First Use", "ENCRYPTION-KEY-PLACEHOLDER")

        strValue = udtCryptoAPI.Encrypt("TRUE", "ENCRYPTION-KEY-PLACEHOLDER")

        SaveSetting("8a04ca07-7ee6-498e-8c44-6d941346072a", "Settings", strKey, strValue)
    End Sub

    Public Function IsFirstUse() As Boolean

        Dim udtCryptoAPI As CryptoAPI
        Dim strKey, strValue, strSetting As String
        strSetting = ""
        udtCryptoAPI = New CryptoAPI

        strKey = udtCryptoAPI.Encrypt("First Use", "ENCRYPTION-KEY-PLACEHOLDER")
        strValue = GetSetting("8a04ca07-7ee6-498e-8c44-6d941346072a", "Settings", strKey, "")
        If strValue <> "" Then
            strSetting = Trim(udtCryptoAPI.Decrypt(strValue, "ENCRYPTION-KEY-PLACEHOLDER"))
        End If
        If UCase(strSetting) = "TRUE" Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsProductRegistered() As Boolean
        '********************************************************************************************************************
        '** This Function checks if License is valid based on the Key, Evaluation, Expiry, etc.
        '********************************************************************************************************************
        ' 1 - Firstly this Function checks that the required information has been set before it
        '     Proceeds with the rest of the Code.
        ' 2 - It reads any Key information from the Registration file.  It checks this key information
        '     against the Key array of predefined Licensing Key's.
        ' 3 - If Key information NOT found in Registration file or the Key was incorrect then Reads
        '     the Registry to check if the First Use Date Value has been Set.
        '     A - If the First Use Date IS FOUND and the Evaluation period has passed, then prompt
        '         the User to Buy the License.
        '     B - If NOT FOUND then assume that this is the First Run of the package, write the
        '         evaluation data into the registry and prompt the User to Register.
        '********************************************************************************************************************
        Dim strFirstDate, strKey As String
        Dim blnValidKey, blnRegisteredOK As Boolean

        blnRegisteredOK = False

        If gstrAppTitle = "" Or gstrAppPath = "" Or gstrAppProductName = "" Then
            Err.Raise(vbObjectError + 4, gstrAppProductName & ".IsComponentRegistered", "License Information Incomplete")
        End If

        strKey = GetRegisteredLicenseKey()

        blnValidKey = CheckLicenseKey(strKey)
        ' If the Registration key checks out then exit we have a valid registration
        blnRegisteredOK = blnValidKey
        If IsNothing(LicenseForm) Then LicenseForm = New frmLicense
        If Not blnValidKey Then
            ' if the registration key was no good then check if we have reached the Evaluation end date
            If IsEvaluationSet() Then
                If ValidateEvaluation() Then
                    strFirstDate = GetFirstUseDate()
                    If Today >= (DateAdd(DateInterval.Day, gdblLicenseDuration, CDate(strFirstDate))) Or GetEvaluationExpired() Then
                        SetEvaluationExpired() ' Set the DLL to dissallow an Evaluation restart
                        LicenseForm.Expired = True ' Otherwise Prompt the user with the evaluation expired message
                        LicenseForm.ShowDialog()
                        If LicenseForm.TryIt Then
                            ' The evaluation cannot be continued
                            GoTo EvaluationExpired
                        End If
                        If LicenseForm.Licensed Then
                            blnRegisteredOK = True
                        End If
                        GoTo CloseLicenseForm
                    Else
                        ' Then we are evaluating, inside the evaluation period
                    End If
                Else
                    ' Evaluation is Invalid so we cannot evaluate
                    GoTo InvalidEvaluation
                End If
            Else
                ' If the registry item denoting a First run is NOT found then set the
                ' first run code and run
                If Not ReadLock() And Not IsFirstUse() Then
                    SetEvaluation()
                Else
                    GoTo InvalidEvaluation
                End If
            End If

            ' Only display this License form if we only have an evaluation.
            ' If the License file sets the silent option then the evaluation runs without the form.

            If gblnLicenseSilent Then
                'Essentially do nothing here ...
                gblnEvaluation = True
                genuLicenseType = LicenseType.EvaluationLicense
            Else
                LicenseForm.ShowDialog()
                If LicenseForm.TryIt Then
                    ' We are in an evaluation state!
                    gblnEvaluation = True
                    genuLicenseType = LicenseType.EvaluationLicense
                Else
                    ' We are in a License state
                    gblnEvaluation = False

                End If
            End If
            GoTo CloseLicenseForm

InvalidEvaluation:
            While 1

                LicenseForm.Close()

                LicenseForm = New frmLicense

                gblnEvaluation = False
                If MsgBox("The Evaluation on " & gstrAppProductName & " is invalid. Press OK to enter a License key.", MsgBoxStyle.Critical _
                    + MsgBoxStyle.OkCancel, gstrAppProductName) = MsgBoxResult.Ok Then

                    LicenseForm.Expired = True
                    LicenseForm.ShowDialog()
                    If LicenseForm.TryIt Then GoTo InvalidEvaluation
                    If LicenseForm.Licensed Then
                        blnRegisteredOK = True
                    End If
                    GoTo CloseLicenseForm
                Else
                    Exit While
                End If
            End While
            Err.Raise(vbObjectError + 2, gstrAppProductName, "The Evaluation on " & gstrAppProductName & " is invalid please purchase a License key or the Retail product.")
            GoTo CloseLicenseForm

EvaluationExpired:
            LicenseForm.Close()
            gblnEvaluation = False
            MsgBox("The Evaluation on " & gstrAppProductName & " has expired!", MsgBoxStyle.Critical, gstrAppProductName)
            Err.Raise(vbObjectError + 2, gstrAppProductName, "The Evaluation on " & gstrAppProductName & " has expired!")
        End If

CloseLicenseForm:
        On Error Resume Next
        LicenseForm.Close()
        IsProductRegistered = blnRegisteredOK
    End Function

    Public Function IsValidKey(ByRef strKey As String) As Boolean
        '***************************************************************************************************
        '** The purpose of this Function is to determine if the Licensing Code passed as a string argument**
        '** is valid or not.                                                                              **
        '***************************************************************************************************
        Dim intKeyIndex As Short
        Dim udtCryptoAPI As CryptoAPI
        Dim strLicenseKey As String

        udtCryptoAPI = New CryptoAPI
        'set up some defaults
        If Trim(strKey) = "" Then Exit Function

        For intKeyIndex = 1 To LicenseKeys.GetLicenseKeyCount
            strLicenseKey = udtCryptoAPI.Decrypt(GetLicenseKey(intKeyIndex), "ENCRYPTION-KEY-PLACEHOLDER")

            If Trim(UCase(strKey)) = Trim(UCase(strLicenseKey)) Then
                IsValidKey = True
                Exit For
            End If

        Next intKeyIndex

    End Function
    Public Function MakeRandomNumber(ByRef upperbound As Short, Optional ByRef lowerbound As Short = 0) As Short
        Randomize()
        MakeRandomNumber = Int(((upperbound - lowerbound) + 1) * Rnd + lowerbound)
    End Function
    Public Function GetRandomLicenseKey() As String
        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI
        With udtCryptoAPI
            GetRandomLicenseKey = .Decrypt(GetLicenseKey(GetRandomLicenseKeyIndex), "ENCRYPTION-KEY-PLACEHOLDER")
        End With
    End Function
    Public Sub DeleteLicenseFile()
        Dim strLicenseFilePathName As String

        strLicenseFilePathName = gstrAppPath & "\" & gstrAppLicense & ".lic"
        If My.Computer.FileSystem.FileExists(strLicenseFilePathName) Then Kill(strLicenseFilePathName)
    End Sub
    Public Function ValidateLicensePeriod() As Boolean
        '
        Dim strCurrentLicenseDate As String
        Dim strMessage As String
        '
        On Error Resume Next

        ' Prompt the user if the component has not been validated
        ' within the last 90 Days
        '
        strCurrentLicenseDate = GetValidationDate()
        If strCurrentLicenseDate = "" Then
            ' We have never validated before so go with it this time
            SetValidationDate()
            ValidateLicensePeriod = True
        Else
            ' Check if we have exceeded our grace period for license validation
            If Today >= (DateAdd(DateInterval.Day, 90, CDate(strCurrentLicenseDate))) Then
                '
                strMessage = gstrAppProductName & " needs the license validating every " & 90 & " day(s). Click OK to validate or Cancel to exit the program."
                strMessage = strMessage & vbCrLf & vbCrLf & "The last time the license was validated was on the " & strCurrentLicenseDate & ".  To continue using this product you must validate the license!"
                '
                If MsgBox(strMessage, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, gstrAppProductName) = MsgBoxResult.Cancel Then
                    ValidateLicensePeriod = False
                Else
                    If eSellerateValidateIt() = True Then
                        ValidateLicensePeriod = True
                        SetValidationDate()
                    Else
                        ValidateLicensePeriod = False
                    End If
                    '
                End If
            Else
                ValidateLicensePeriod = True
            End If
        End If
    End Function
    Public Function ValidateLicenseKeyOnLine() As Boolean
        '
        Dim strLicenseKey As String
        '
        On Error Resume Next
        ' Get the license key from the file.
        strLicenseKey = GetRegisteredLicenseKey()
        LicenseForm.Visible = False
        '
        ValidateLicenseKeyOnLine = LicenseForm.ValidateLicenseKeyOnLine(strLicenseKey)
        LicenseForm.Close()
    End Function
    Public Function ValidateLicenseFileOnLine() As Boolean
        '
        On Error Resume Next
        LicenseForm.Visible = False
        LicenseForm.Close()
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' ESELLERATE VALIDATION ROUTINE
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub GeteSellTransmissionInfo()
        ' Values that are sent to eSellerate.
        Dim TempCert As String
        TempCert = ""
        ' By default don't send the PCert to eSellerate. This is only used if you have a
        ' full 35 digit CPU locked serial number that you want to validate instead of just
        ' the 17 digit base serial number.
        '

        ' Depending on the application set the required system variables.
        Select Case gstrAppTitle
            Case "Loan Engine VB.NET"
                '
                ' Application Definitions
                SKU = "SKU-PLACEHOLDER-1"
                RefNum = "REFNUM-PLACEHOLDER-1"
                TempCert = "PC-PLACEHOLDER-1"
                Prefix = "NETLENG"
                ' Standard variables
                Activation = "ACTIVATION-PLACEHOLDER-1"
                PublisherKey = "PUBLISHER-KEY-PLACEHOLDER-1"
                BuyLink = "http://store.esellerate.net/s.aspx?s=STORE-ID-PLACEHOLDER"

            Case "Loan Engine Lite VB.NET"
                ' Application Definitions
                SKU = "SKU-PLACEHOLDER-2"
                RefNum = "REFNUM-PLACEHOLDER-2"
                TempCert = "PC-PLACEHOLDER-2"
                Prefix = "NETLENL"
                ' Standard variables
                Activation = "ACTIVATION-PLACEHOLDER-2"
                PublisherKey = "PUBLISHER-KEY-PLACEHOLDER-2"
                BuyLink = "http://store.esellerate.net/s.aspx?s=STORE-ID-PLACEHOLDER"
        End Select

        'Flip off the PC variables if not turned on for the demo
        If PreviewBuy Then
            PCertificate = TempCert
        Else
            PCertificate = ""
        End If

    End Sub
    Public Function eSellerateValidateIt() As Boolean
        '
        Dim Transmission As Object
        Dim Response As Long
        Dim Code As Long
        Dim SerialNum As String

        On Error GoTo SetUpError

        GeteSellTransmissionInfo()

        Transmission = CreateObject(eSellerateLibRef)

        Cursor.Current = Cursors.WaitCursor

        SerialNum = GetSerialNumber()

        Response = Transmission.ValidateSerialNumber(SerialNum, "", "", _
        PublisherKey)
        ' Only allow serial numbers whose prefix matches this application.
        ' Note the Prefix field is set depending on the application
        If Response > 0 Then
            If UCase(Trim(Prefix)) <> UCase(Trim(Left(SerialNum, 7))) Then Response = 0
        Else
            Response = 0
        End If

        If Response > 0 Then
            Code = Transmission.ValidateActivation(eSelleratePUB, Activation, SerialNum)
            If Code Then
                ' Activate the serial number
                Code = Transmission.ActivateSerialNumber(eSelleratePUB, Activation, SerialNum, 0)
            End If

            Select Case Code
                Case 0
                    eSellerateValidateIt = True
                Case Else
                    Call HandleeSellError(Code)
                    DeleteLicenseFile()
                    eSellerateValidateIt = False
            End Select
        Else
            Call HandleeSellError(Response)
        End If

        Cursor.Current = Cursors.Default

        Exit Function

SetUpError:
        MsgBox("Error Initialising the eSellerate Purchase Engine!!", MsgBoxStyle.Exclamation)
        Cursor.Current = Cursors.Default
    End Function
    Public Function HandleeSellError(ByVal ErrorNumber As Long) As MsgBoxResult
        '
        Dim Temp As String
        Temp = ""
        Dim tempobj As Object
        Dim Result As MsgBoxResult
        tempobj = CreateObject(eSellerateLibRef)
        ' Translate the result code.
        Temp = tempobj.TranslateResultCode(ErrorNumber)

        Select Case ErrorNumber
            Case -2 ' Server not found
                MsgBox("The eSellerate Purchase engine was not found!!", MsgBoxStyle.Exclamation)

            Case -1 ' Not valid
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. Please contact the makers of " & gstrAppProductName & " for further information. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25000 ' No match
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25001 ' Serial not found
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. The server may not have finished processing your order yet. Please recheck your serial number and try again in a few minutes. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25002 ' Invalid publisher
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25003 ' Activation expired
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25004 ' Incorrect publisher key
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. Error Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25005 ' Multiple series prevented
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. " & gstrAppProductName & " has already been registered on another computer. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case -25009 ' Multiple login prevented
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. " & gstrAppProductName & " has already been registered on another computer. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")

            Case Else
                Result = MsgBox("Product activation for " & gstrAppProductName & " failed. Error # " & ErrorNumber, MsgBoxStyle.Exclamation, "Error")
        End Select
        HandleeSellError = Result
    End Function
    Public Function LoadLicenseFile() As Boolean
        '
        Dim strLicenseFilePathName As String
        Dim udtCryptoAPI As CryptoAPI
        Dim objINIFile As INIFile
        Dim enuLicenseFile As LicenseFile
        udtCryptoAPI = New CryptoAPI
        objINIFile = New INIFile
        '
        strLicenseFilePathName = My.Application.Info.DirectoryPath & "\8a04ca07-7ee6-498e-8c44-6d941346072a.lic"
        If My.Computer.FileSystem.FileExists(strLicenseFilePathName) Then
            ' If the GUID matches the product GUID then read in the
            ' License Information.
            Dim strProductGUID As String
            enuLicenseFile = ParseLicenseFile(strLicenseFilePathName)
            strProductGUID = Trim(enuLicenseFile.ProductGUID)
            ' See if the Product GUID is the GUID expected,
            If (strProductGUID = "8a04ca07-7ee6-498e-8c44-6d941346072a") Then
                gstrLicenseGUID = Trim(enuLicenseFile.LicenseGUID)
                gstrLicenseUser = Trim(enuLicenseFile.LicenseUser)
                gstrLicenseType = Trim(enuLicenseFile.LicenseType)
                gstrLicenseReference = Trim(enuLicenseFile.LicenseReference)
                gdteLicenseIssued = enuLicenseFile.LicenseIssued
                gdblLicenseDuration = enuLicenseFile.LicenseDuration
                gintLicenseValidation = enuLicenseFile.LicenseValidation
                gblnLicenseSilent = enuLicenseFile.LicenseSilent

                ' Validate the license file online when the License Validation value is 0
                If gintLicenseValidation = 0 Then
                    If ValidateLicenseFileOnLine() Then
                        LoadLicenseFile = True
                    Else
                        GoTo LoadLicenseErrorHandler
                    End If
                End If
            End If
            Exit Function
LoadLicenseErrorHandler:
            Err.Raise(vbObjectError + 3, gstrAppTitle, "Cannot Validate License Information for " & gstrAppProductName & ".")
        End If
    End Function
    Public Function ParseLicenseFile(ByRef LicensePathName As String) As LicenseFile
        '
        On Error Resume Next
        Dim intLicKeyFileNum As Short
        Dim intRecordLength As Short
        Dim strLicenseFileEncrypted As String
        Dim udtCryptoAPI As CryptoAPI
        Dim objINIFile As INIFile
        Dim strTemp As String
        Dim strINIFileName As String
        Dim objFile As File
        Dim udtLicenseFileData As LicenseHeader
        Dim udtLicenseFile As LicenseFile
        '
        udtCryptoAPI = New CryptoAPI
        objINIFile = New INIFile
        objFile = New File

        intLicKeyFileNum = FreeFile()
        intRecordLength = Len(udtLicenseFileData)
        If My.Computer.FileSystem.FileExists(LicensePathName) Then
            strINIFileName = objFile.StripExtension(LicensePathName) & ".ini"
            ' Read in the License file
            FileOpen(intLicKeyFileNum, LicensePathName, OpenMode.Random, , , intRecordLength)
            FileGet(intLicKeyFileNum, udtLicenseFileData, 1)
            FileClose(intLicKeyFileNum)
            ' Strip out the License information
            strTemp = Trim(udtLicenseFileData.LicenseString)
            strLicenseFileEncrypted = udtCryptoAPI.Decrypt(strTemp, "ENCRYPTION-KEY-PLACEHOLDER")

            ' Create the INI file and write out the License Information
            intLicKeyFileNum = FreeFile()

            FileOpen(intLicKeyFileNum, strINIFileName, OpenMode.Output)
            PrintLine(intLicKeyFileNum, strLicenseFileEncrypted)
            FileClose(intLicKeyFileNum)
            ' Set up the INIFile Object
            objINIFile.Filename = strINIFileName
            ' Read in the license information
            With udtLicenseFile
                objINIFile.Section = INI_LICENSE_SECTION
                objINIFile.Key = INI_LICENSE_PRODUCT_GUID
                .ProductGUID = objINIFile.Value
                '
                objINIFile.Key = INI_LICENSE_GUID
                .LicenseGUID = objINIFile.Value
                '
                objINIFile.Key = INI_LICENSE_USER
                .LicenseUser = objINIFile.Value
                '
                objINIFile.Key = INI_LICENSE_TYPE
                .LicenseType = objINIFile.Value
                '
                objINIFile.Key = INI_LICENSE_REFERENCE
                .LicenseReference = objINIFile.Value
                '
                objINIFile.Key = INI_LICENSE_ISSUED
                .LicenseIssued = objINIFile.Value
                '
                objINIFile.Key = INI_LICENSE_DURATION
                .LicenseDuration = Val(objINIFile.Value)
                '
                objINIFile.Key = INI_LICENSE_VALIDATION
                .LicenseValidation = Val(objINIFile.Value)
                '
                objINIFile.Key = INI_LICENSE_SILENT
                .LicenseSilent = IIf(objINIFile.Value = "True", True, False)
            End With
            ' Delete the INI file.
            FileIO.FileSystem.DeleteFile(strINIFileName)
            ParseLicenseFile = udtLicenseFile
        End If
    End Function
    Public Function GetProductGUID(ByRef AppTitle As String) As String
        '
        GetProductGUID = ""
        Select Case AppTitle
            Case "Loan Engine NET"
                ' Set the Product GUID for the license file.
                GetProductGUID = "8a04ca07-7ee6-498e-8c44-6d941346072a"
        End Select
    End Function
    Public Sub WriteLicenseFile(ByRef LicensePathName As String, ByRef enuLicenseFile As LicenseFile)
        '
        On Error Resume Next
        Dim intLicKeyFileNum As Short
        Dim intRecordLength As Short
        Dim strLicenseFileEncrypted As String
        Dim udtLicenseFileData As LicenseHeader
        Dim strLicenseFileData As String
        Dim udtCryptoAPI As CryptoAPI
        udtCryptoAPI = New CryptoAPI
        '
        With enuLicenseFile
            strLicenseFileData = "[Licensing]" & vbCrLf
            strLicenseFileData = strLicenseFileData & "License Product GUID=" & .ProductGUID & vbCrLf
            strLicenseFileData = strLicenseFileData & "License GUID=" & .LicenseGUID & vbCrLf
            strLicenseFileData = strLicenseFileData & "License User=" & .LicenseUser & vbCrLf
            strLicenseFileData = strLicenseFileData & "License Type=" & .LicenseType & vbCrLf
            strLicenseFileData = strLicenseFileData & "License Reference=" & .LicenseReference & vbCrLf
            strLicenseFileData = strLicenseFileData & "License Issued=" & .LicenseIssued & vbCrLf
            strLicenseFileData = strLicenseFileData & "License Duration=" & .LicenseDuration & vbCrLf
            strLicenseFileData = strLicenseFileData & "License Validation=" & .LicenseValidation & vbCrLf
            strLicenseFileData = strLicenseFileData & INI_LICENSE_SILENT & "=" & IIf(.LicenseSilent, "True", "False") & vbCrLf
        End With
        ' Encrypt the data.
        strLicenseFileEncrypted = udtCryptoAPI.Encrypt(strLicenseFileData, "ENCRYPTION-KEY-PLACEHOLDER")

        ' Put it into the structured format ...
        udtLicenseFileData.LicenseString = strLicenseFileEncrypted

        ' Write the License file on disk.
        intLicKeyFileNum = FreeFile()
        intRecordLength = Len(udtLicenseFileData)
        If My.Computer.FileSystem.FileExists(LicensePathName) Then
            FileIO.FileSystem.DeleteFile(LicensePathName)
        End If
        ' Opens the file and writes the license data.
        FileOpen(intLicKeyFileNum, LicensePathName, OpenMode.Random, , , intRecordLength)
        '

        FilePut(intLicKeyFileNum, udtLicenseFileData, 1)
        '
        FileClose(intLicKeyFileNum)
    End Sub
End Module
