' Drives a Windows Forms license dialog that lets the user start a trial, buy online, reinstall,
' or activate with a serial number, and reports the outcome through public flags on the form. Load
' runs Initialise and then GetSettings, and the first Activated event then runs LoadSettings and
' SetCommandButtons, so the status flags must be set on the instance before it is first shown.
' Each purchase path goes through a late-bound COM control created with CreateObject. On success
' it generates a local license key, checks it, writes the license file and saves the user details.
' The purchase and reinstall routines and the Cancel and Try It buttons end by hiding the form
' rather than closing it, so its flags stay readable afterwards.
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6.Support

Friend Class frmLicense
	Inherits System.Windows.Forms.Form
	'API to Get the apps filename
	Private Declare Function GetModuleFileName Lib "Kernel32" Alias "GetModuleFileNameA" (ByVal hModule As Integer, ByVal lpFileName As String, ByVal nSize As Integer) As Integer
	
	'Message Box Title,
	Private Const MSGBOX_TITLE As String = "License Manager"
	'Default License Key WebSite Link
	Private Const cstDefaultLicenseKeyLink As String = "http://www.brightfield.example/software/order"
    Private Const eSellerate As Boolean = True
    Private Const FTP_LICENSE_DIR As String = "/software/licensing/files/"
	Private Const FTP_RETRIES As Short = 3
	''' <summary>
	''' Primary and fallback hosts for the banned-key list; ValidateLicenseKeyOnLine appends a slash
	''' and the lowercased application title plus .txt, and tries the second host only when the
	''' first fails or returns nothing.
	''' </summary>
	Private Const BANNED_LICENSE_KEYS_LINK As String = "http://www.brightfield.example/software/license/keys/banned"
	Private Const ALT_BANNED_LICENSE_KEYS_LINK As String = "http://www.brightfield-mirror.example/software/license/keys/banned"
	Private Const LICENSE_FILES_LINK As String = "http://www.brightfield.example/software/license/files"
	Private Const ALT_LICENSE_FILES_LINK As String = "http://www.brightfield-mirror.example/software/license/files"
	'Some Flags and Variables
	Private mblnFormLoad As Boolean
    ''' <summary>
    ''' Outcome flags read back from the instance after it hides: Cancel, a user close and the
    ''' declined path in ValidateKey set Cancelled, Try It sets TryIt, and each successful
    ''' activation sets Licensed and clears Expired.
    ''' </summary>
    Public Cancelled As Boolean
	Public TryIt As Boolean
	''' <summary>
	''' Expired, InvalidType, Upgrade and InvalidGUID are inputs as well; LoadSettings reads them on
	''' first activation to choose the caption and message, so they have to be set before the form
	''' is shown.
	''' </summary>
	Public Expired As Boolean
	Public Licensed As Boolean
	Public InvalidType As Boolean
	Public Upgrade As Boolean
	Public InvalidGUID As Boolean
	''' <summary>
	''' Initialise sets a default, and ValidateLicenseKeyOnLine substitutes a built-in address if
	''' this has been blanked.
	''' </summary>
	Public SupportEMail As String
	''' <summary>
	''' Passed as the custom page text to the control's Purchase, ReInstall and CheckForUpdate
	''' calls.
	''' </summary>
	Public CustomPageText As String
	''' <summary>
	''' Initialise gives this a default, then GetSettings overwrites it with the registry value when
	''' the key exists; an absent value leaves Nothing, which Trim treats as blank, so
	''' GetLicenseKeyLink moves on to the global links.
	''' </summary>
	Private mstrDefaultLicenseKeyLink As String
	
	''' <summary>
	''' Filled by Inet_StateChanged when the control reports state 11.
	''' </summary>
	Public InetResponseCode As Integer
	Public InetResponseInfo As String
	
	
	'Sub Activate Button
    Private Sub cmdActivate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActivate.Click
        Dim SerialNumber As String
' An empty entry offers Retry, which jumps back here and reprompts from a blank box, or Cancel,
' which just returns; any non-empty text goes to eSellerateActivateIt, whose own checks decide
' validity.
TOP:
        SerialNumber = ""
        SerialNumber = InputBox("Enter Serial Number:", gstrAppProductName & " Activation", SerialNumber)
        If SerialNumber <> "" Then
            eSellerateActivateIt(SerialNumber)
        Else
            If MsgBox("Please Enter a Valid Serial Number.", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, gstrAppProductName) = MsgBoxResult.Retry Then GoTo TOP
        End If
	End Sub
	
	
	'Sub Cancel Button
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Hiding instead of closing keeps the instance alive, so Cancelled can still be read.
		Cancelled = True
		Me.Hide()
	End Sub
	
	'Sub Shows Help File
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        Dim mstrMessage As String
        Dim mstrText As String

        ' Builds one message from the purchase, activation and reinstall instructions followed by
        ' the licensing conditions, and shows it in a single information box.
        mstrMessage = "To purchase " & gstrAppProductName & " click the 'Buy It' button and follow the on screen instructions. " & gstrAppProductName & " will become Activated after your transaction has been successfully processed."
        mstrMessage = mstrMessage & vbNewLine
        mstrMessage = mstrMessage & vbNewLine & "If you have purchased " & gstrAppProductName & " online or already have a valid Serial Number then click the 'Activate' button and enter your Serial Number to Activate " & gstrAppProductName & " on this computer."
        mstrMessage = mstrMessage & vbNewLine
        mstrMessage = mstrMessage & vbNewLine & "To Reinstall " & gstrAppProductName & " then click 'Reinstall' and follow the on screen instructions.  You will be required to enter your order reference number!"
        mstrText = vbNewLine & vbNewLine & "IMPORTANT NOTICE, PLEASE READ VERY CAREFULLY."
        mstrText = mstrText & vbNewLine & vbNewLine & "CONDITIONS OF LICENSING AND ACTIVATION:-"
        mstrText = mstrText & vbNewLine & vbNewLine & "1).  Activations and Licenses are unique to each computer."
        mstrText = mstrText & vbNewLine & "2).  Moving, changing Executable or License files will stop the program working!"
        mstrText = mstrText & vbNewLine & "3).  Executable and License files must reside on the computer they where installed on and in the same directory."
        mstrText = mstrText & vbNewLine & "4).  Only 1 Activation per License is allowed. Hardware changes may require a new Activation code."
        MsgBox(mstrMessage & mstrText, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, gstrAppProductName)
    End Sub

	'Sub Process OK Button
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Initialise relabels this button Buy It, so it starts the online purchase rather than key
		' entry.
		eSellerateBuyIt()
	End Sub
	
	'Sub Validate Keys
	Sub ValidateKey()
		Dim LicenseKey As String
        ' Joins the four key boxes with hyphens after trimming each; for example ABC, D12, EFG and
        ' 345 give ABC-D12-EFG-345, and empty boxes still leave their hyphens, as in ABC---.
        LicenseKey = Trim(txtKey(0).Text) & "-" & Trim(txtKey(1).Text) & "-" & Trim(txtKey(2).Text) & "-" & Trim(txtKey(3).Text)
        ' The key must pass both the online banned-list check and CheckLicenseKey; only then are
        ' the flags set, the license file written and the user details saved before the form
        ' hides.
        If ValidateLicenseKeyOnLine(LicenseKey) Then
            'our License Key is within the series of valid serial numbers
            If CheckLicenseKey(LicenseKey) Then
                MsgBox("Congratulations, you entered the correct License Key. The product is now registered!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, gstrAppProductName)
                Licensed = True
                gblnLicensed = True
                Expired = False
                WriteLicenseKeyFile(LicenseKey, Trim(txtUser.Text), Trim(txtOrganization.Text))
                SaveUserInfo()
                Me.Hide()
            Else
                ' Cancel marks the dialog cancelled and hides it; Retry keeps it open and returns
                ' focus to the first key box.
                If MsgBox("You don't have a valid License Key.", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, gstrAppProductName) = MsgBoxResult.Cancel Then
                    Cancelled = True
                    Me.Hide()
                Else
                    ' Errors from Focus are ignored here, so a retry cannot raise.
                    On Error Resume Next
                    txtKey(0).Focus()
                End If
            End If
        Else
            ' A false online result (the user cancelled or the key is banned) leaves the form open
            ' with focus on the first key box.
            On Error Resume Next
            txtKey(0).Focus()
        End If
	End Sub
	
	
	'Function connects to the web site and checks the License Key is not
	'Stored on the web page!  This stops people illegally using the same License Key
	Function ValidateLicenseKeyOnLine(ByRef LicenseKey As String) As Boolean
		' Errors are suppressed for the whole function, so download failures show up only through
		' Err.Number and an empty result.
		On Error Resume Next
		Dim strBannedLicenses As String
        Dim strBannedLicenseKeysFilename As String
        Dim strBannedLicenseKeysFilenameAlt As String
		Dim strSupportEMail As String
		' Builds the banned-list address on both hosts; for example, a title of LoanEngine becomes
		' loanengine.txt under each.
		strBannedLicenseKeysFilename = BANNED_LICENSE_KEYS_LINK & "/" & LCase(gstrAppTitle & ".txt")
		strBannedLicenseKeysFilenameAlt = ALT_BANNED_LICENSE_KEYS_LINK & "/" & LCase(gstrAppTitle & ".txt")
		strSupportEMail = SupportEMail
		If strSupportEMail = "" Then
			strSupportEMail = "support@brightfield.example"
		End If
        ' Each pass asks for consent, downloads the list and checks the key; it repeats only when
        ' the key is found banned and the user picks Retry, and Cancel on any prompt returns
        ' False.
        Do
            If MsgBox("The License Key " & LicenseKey & " needs to be validated online. Press OK to continue or Cancel to abort.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, MSGBOX_TITLE) = MsgBoxResult.Cancel Then
                ValidateLicenseKeyOnLine = False
                Exit Function
            Else
                ' Repeats the download for as long as the user picks Retry; it leaves with a
                ' non-empty list or returns False on Cancel.
                Do While True
                    Me.Cursor = System.Windows.Forms.Cursors.AppStarting
                    Inet.URL = strBannedLicenseKeysFilename
                    strBannedLicenses = CStr(Inet.OpenURL)
                    strBannedLicenses = Trim(strBannedLicenses)
                    ' An error or an empty reply from the primary host triggers one attempt at the
                    ' fallback host per pass.
                    If Err.Number <> 0 Or strBannedLicenses = "" Then
                        On Error Resume Next
                        Inet.URL = strBannedLicenseKeysFilenameAlt
                        strBannedLicenses = CStr(Inet.OpenURL)
                        strBannedLicenses = Trim(strBannedLicenses)
                    End If
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    If Err.Number <> 0 Or strBannedLicenses = "" Then
                        If MsgBox("Could not establish a connection to the Licensing Server or retrieve a file to validate License Key.", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, MSGBOX_TITLE) = MsgBoxResult.Retry Then
                            'Do nothing here!
                        Else
                            ValidateLicenseKeyOnLine = False
                            Exit Function
                        End If
                    Else
                        Exit Do
                    End If
                Loop
                ' Text comparison makes the match case-insensitive, and it is a substring search,
                ' so the key counts as banned wherever it appears in the downloaded text, even
                ' inside a longer entry.
                If InStr(1, strBannedLicenses, LicenseKey, CompareMethod.Text) > 0 Then
                    ' Select Case True with only Case Else always runs this branch.
                    Select Case True
                        Case Else
                            ' Retry goes round the outer loop again, re-asking and re-downloading
                            ' the list; Cancel returns False.
                            If MsgBox("The License Key " & LicenseKey & " has been banned for activation." & vbNewLine & vbNewLine & "This could be because somebody has illegally used this Key or claimed a refund against it." & vbNewLine & vbNewLine & "To obtain another License Key please e-mail " & strSupportEMail & " with full details of your original order.", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, MSGBOX_TITLE) = MsgBoxResult.Retry Then
                            Else
                                ValidateLicenseKeyOnLine = False
                                Exit Function
                            End If
                    End Select
                Else
                    Exit Do
                End If
            End If
        Loop
        ' Reached only after the key was absent from a non-empty list that was fetched without
        ' error.
        ValidateLicenseKeyOnLine = True
	End Function
	
	
	'Save User Registration Settings
	Private Sub SaveUserInfo()
		' Stores the trimmed user and organization texts; every caller in this form runs it only
		' after WriteLicenseKeyFile.
		Dim lstrUser As String
		Dim lstrOrg As String
		lstrUser = Trim(txtUser.Text)
		SetRegisteredUser(lstrUser)
		lstrOrg = Trim(txtOrganization.Text)
		SetRegisteredOrganization(lstrOrg)
	End Sub
	
	
	'Sub ReInstall Button
    Private Sub cmdReInstall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReInstall.Click
		eSellerateReInstall()
		
	End Sub
	
	'Sub TryIt Button
    Private Sub cmdTryIt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTryIt.Click
        ' TryIt is set and Cancelled cleared, so this exit can be told apart from Cancel.
        TryIt = True
        Cancelled = False
		Me.Hide()
	End Sub
	
	'Sub Form Activate
    Private Sub frmLicense_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Any error in loading settings is skipped and the remaining steps still run.
        On Error Resume Next
        ' Load sets this flag and this handler clears it, so the status text, button states and
        ' focus on the OK button are set on first display only.
        If mblnFormLoad = True Then
            mblnFormLoad = False
            LoadSettings()
            SetCommandButtons()
            cmdOK.Select()
        End If
    End Sub
	
	'Sub Initialise Form
	Private Sub Initialise()
		' Sets fixed defaults and layout; Load calls it before GetSettings, so the registry link
		' can override the default link set here.
		On Error Resume Next
		mstrDefaultLicenseKeyLink = "http://www.brightfield.example/buy"
		SupportEMail = "support@brightfield.example"
		picIcon.SizeMode = PictureBoxSizeMode.StretchImage
		picLogo.SizeMode = PictureBoxSizeMode.StretchImage
		lblLicense.TextAlign = ContentAlignment.TopCenter
		lblCaption.Text = gstrAppProductName
		lblDisclaimer.Text = "Warning: This product is protected by copyright law and international treaties. Unauthorized reproduction or distribution of this program, or any portion of it, may result in severe civil and criminal penalties, and will be prosecuted to the maximum extent possible under the law."
		' The splash picture is hidden and moved far off-screen, and only its image is reused as
		' the license panel background.
		picSplash.Visible = False
		picSplash.Left = TwipsToPixelsX(-10000)
		picSplash.Top = TwipsToPixelsY(-10000)
        cmdOK.Text = "Buy It"
        cmdActivate.Visible = True
        cmdReInstall.Visible = True
        picLicense.BackgroundImage = picSplash.Image
        CustomPageText = "Welcome to the Software Delivery Wizard. This wizard will walk you through the steps needed to deliver and configure your new software. Thank you for choosing Northwind Labs products!"
        ' The key, user and organization inputs start hidden, which also makes SetCommandButtons
        ' enable the OK button without needing a user name.
        HideLicenseKeyInput(True)
	End Sub
	
	'Sub Hides License Inputs
    Private Sub HideLicenseKeyInput(Optional ByRef HideIt As Boolean = True)
		' One flag drives the key picture, the three labels, the four key boxes and both name
		' boxes together.
		imgKey.Visible = Not HideIt
		lblKey.Visible = Not HideIt
		lblUser.Visible = Not HideIt
		lblOrganization.Visible = Not HideIt
		
		txtKey(0).Visible = Not HideIt
		txtKey(1).Visible = Not HideIt
		txtKey(2).Visible = Not HideIt
		txtKey(3).Visible = Not HideIt
		txtUser.Visible = Not HideIt
		txtOrganization.Visible = Not HideIt
	End Sub
	
	'Sub Load Settings
    Private Sub LoadSettings()
        ' Errors are skipped line by line, so a failure in one step, such as loading the logo or
        ' converting a date, does not stop the rest.
        On Error Resume Next
        Dim lstrLicenseStatus As String = ""
        Dim lstrTxt As String
        Dim ldatExpireAt As String
        Dim ldblDaysRemaining As String

        lstrTxt = "Click the Light Bulb to Buy this product"
		' Logo visibility and the tooltip follow global switches; the tooltip uses the global
		' message when it is non-blank and the default text otherwise.
		picLogo.Visible = Not gblnSuppressLogo
        If gblnSuppressGetKeyMessage = False Then
            If Trim(gstrGetKeyMessage) = "" Then
                ToolTip1.SetToolTip(picLogo, lstrTxt)
            Else
                ToolTip1.SetToolTip(picLogo, gstrGetKeyMessage)
            End If
        End If
        ' The image is loaded only when a non-blank path points to an existing file.
        If Trim(gstrLogoImage) <> "" And FileIO.FileSystem.FileExists(gstrLogoImage) = True Then
            picLogo.Image = System.Drawing.Image.FromFile(gstrLogoImage)
        End If
        ' Checks run in priority order: an invalid GUID, then an upgrade, each exiting early with
        ' Try It disabled; then an invalid type; and only otherwise the trial state.
        If InvalidGUID = True Then
            Me.Text = "Invalid GUID in License File"
            ' lstrLicenseStatus starts empty, so these messages begin with two blank lines.
            lstrLicenseStatus = lstrLicenseStatus & vbNewLine & vbNewLine & "The License file contains an Invalid GUID.  This is because somebody has illegally copied and used the License file on an Unlicensed Computer!"
            lblLicense.Text = lstrLicenseStatus
            cmdTryIt.Enabled = False
            Exit Sub
        End If
        If Upgrade = True Then
            Me.Text = "Upgrade License Type"
            lstrLicenseStatus = lstrLicenseStatus & vbNewLine & vbNewLine & "To upgrade your License please enter the new License Key in the boxes provided."
            lblLicense.Text = lstrLicenseStatus
            cmdTryIt.Enabled = False
            Exit Sub
        End If
        If InvalidType = True Then
            Me.Text = "Invalid License Type"
            ' Try It is disabled here but, unlike the cases above, the method falls through to its
            ' end.
            lstrLicenseStatus = "The License on this product is invalid. You have purchased a " & GetLicenseTypeName(genuLicenseType) & " License."
            lblLicense.Text = lstrLicenseStatus
            cmdTryIt.Enabled = False
        Else
            If Expired = False Then
                'Evaluation is still Active
                'Work out end of evaluation
                Me.Text = "Product Evaluation"
                ' Expiry is the first-use date plus gdblLicenseDuration days, and the count is
                ' whole days from today; for example, first use 20 days ago with a duration of 30
                ' leaves 10 days.
                ldatExpireAt = DateAdd(DateInterval.Day, gdblLicenseDuration, CDate(GetFirstUseDate))
                ldblDaysRemaining = DateDiff(DateInterval.Day, Today, CDate(ldatExpireAt))
                lstrLicenseStatus = "There are " & ldblDaysRemaining & " days remaining in the trial period."
                lblLicense.Text = lstrLicenseStatus
            Else
                'evaluation has expired
                Me.Text = "Product Evaluation"
                ' An expired trial gets a bold heading and SetEvaluationExpired, and
                ' SetCommandButtons, run right after, disables Try It because Expired is True.
                lblLicense.Font = FontChangeBold(lblLicense.Font, True)
                lblLicense.Text = "Evaluation Expired"
                SetEvaluationExpired()
            End If
        End If
    End Sub
	
	Private Sub frmLicense_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The flag defers LoadSettings to the first Activated event; Initialise must come before
		' GetSettings so the registry value replaces the default link.
		mblnFormLoad = True
		Call Initialise()
		Call GetSettings()
	End Sub
	
	Private Sub frmLicense_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		On Error Resume Next
        ' Only a user close, such as the title-bar close box, is cancelled and turned into a hide
        ' with Cancelled set; closes for any other reason proceed.
        If UnloadMode = CloseReason.UserClosing Then
            eventArgs.Cancel = True
            Cancelled = True
            Me.Hide()
        End If
	End Sub
	
	Private Sub frmLicense_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
	End Sub
	
	Private Sub Inet_StateChanged(ByVal eventSender As System.Object, ByVal eventArgs As AxInetCtlsObjects.DInetEvents_StateChangedEvent) Handles Inet.StateChanged
		Dim State As Short = eventArgs.state
		Select Case State
			' Only state 11 is handled, copying the control's response code and text into the
			' public fields; other states are ignored.
			Case 11
				InetResponseCode = Inet.ResponseCode
				InetResponseInfo = Inet.ResponseInfo
		End Select
	End Sub
	
    Private Sub picLogo_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picLogo.MouseUp
        ' MouseButtons values are powers of two starting at &H100000 for Left, so integer division
        ' maps Left to 1, Right (&H200000) to 2 and Middle (&H400000) to 4; only 1 acts here.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        Select Case Button
            Case 1 'MOUSEUP - Left Mouse Button Click
                ' A left click on the logo starts the purchase and then opens the key link in the
                ' browser.
                Call GetLicenseKeyLink()
        End Select
    End Sub

    Private Sub imgKey_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles imgKey.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        Select Case Button
            Case 1 'MOUSEUP - Left Mouse Button Click
                ' The key picture behaves the same way as the logo.
                Call GetLicenseKeyLink()
        End Select
    End Sub

    Private Sub lblRalroLor_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lblRalroLor.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        Select Case Button
            Case 1 'MOUSEUP - Left Mouse Button Click
                ' A left click on this label, the banner or the icon opens the home page.
                ShowHomePage()
        End Select
    End Sub

    Private Sub picBanner_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picBanner.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        Select Case Button
            Case 1 'MOUSEUP - Left Mouse Button Click
                ShowHomePage()
        End Select
    End Sub

    Private Sub picIcon_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picIcon.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = PixelsToTwipsY(eventArgs.Y)
        Select Case Button
            Case 1 'MOUSEUP - Left Mouse Button Click
                ShowHomePage()
        End Select
    End Sub

    Private Sub txtOrganization_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtOrganization.Enter
        txtOrganization.SelectAll()
    End Sub

	Private Sub txtKey_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKey.Enter
		' Selects from the start for the trimmed length, so a box holding AB followed by a space
		' selects only AB.
		Dim Index As Short = txtKey.GetIndex(eventSender)
		With txtKey.Item(Index)
			.SelectionStart = 0
			.SelectionLength = Len(Trim(.Text))
		End With
	End Sub
	
	Private Sub txtKey_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtKey.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim Index As Short = txtKey.GetIndex(eventSender)
		
        With txtKey.Item(Index)
            ' With three or more characters already in the box and nothing selected, any key other
            ' than codes 46, 8 and 27 sends Tab, which moves on to the next control and gives
            ' auto-advance between key boxes.
            If Len(.Text) > 2 And KeyAscii <> 46 And KeyAscii <> 8 And KeyAscii <> 27 Then
                If .SelectionLength = 0 Then
                    System.Windows.Forms.SendKeys.Send("{TAB}")
                End If
            End If
            ' Backspace (8) in an empty box sends Shift+Tab to step back to the previous control.
            If Len(.Text) = 0 And KeyAscii = 8 Then
                System.Windows.Forms.SendKeys.Send("+{TAB}")
            End If
        End With
		' Each typed character is upper-cased before it reaches the box, and a code of 0 marks the
		' key as handled.
		KeyAscii = Asc(StrConv(Chr(KeyAscii), VbStrConv.Uppercase))
        eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	'Sub Show HomePage aka Online Help
	Private Sub ShowHomePage()
		Dim objShell As New Shell
		Dim strLink As String
		' A blank global home page falls back to a fixed site address.
		If Trim(gstrHomePage) = "" Then
			strLink = "http://www.brightfield.example"
		Else
			strLink = gstrHomePage
		End If
		objShell.InvokeIE(strLink)
	End Sub
	
	'Sub Get the License Key link
	Private Sub GetLicenseKeyLink()
		On Error Resume Next
        ' The purchase flow runs first and hides the form; because errors are skipped, the key
        ' link is opened afterwards in any case.
        eSellerateBuyIt()
		Dim objShell As New Shell
		Dim lstrLink As String
        lstrLink = ""
        ' Link priority is the registry-backed default, then gstrLicenseKeyLink, then
        ' gstrAltLicenseKeyLink, each trimmed; if all are blank, the built-in constant is used.
        If Trim(mstrDefaultLicenseKeyLink) <> "" Then
            lstrLink = Trim(mstrDefaultLicenseKeyLink)
        ElseIf Trim(gstrLicenseKeyLink) <> "" Then
            lstrLink = Trim(gstrLicenseKeyLink)
        ElseIf Trim(gstrAltLicenseKeyLink) <> "" Then
            lstrLink = Trim(gstrAltLicenseKeyLink)
        End If
        If Trim(lstrLink) = "" Then
            objShell.InvokeIE(cstDefaultLicenseKeyLink)
        Else
            objShell.InvokeIE(lstrLink)
        End If
	End Sub
	
	'Sub - Get Settings
	Private Sub GetSettings()
		Dim objReg As Microsoft.Win32.RegistryKey
		Dim Value As String
		
		' Opened read-only under HKEY_LOCAL_MACHINE; a missing key leaves the default from
		' Initialise untouched.
		objReg = Registry.LocalMachine.OpenSubKey("Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a", False)
		If objReg Is Nothing Then Exit Sub
		Value = objReg.GetValue("Default License Key Link")
		mstrDefaultLicenseKeyLink = Value
	End Sub
	
	'Sub Text changed
    Private Sub txtUser_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUser.TextChanged
		' Runs after each edit, so the OK button reflects the final user name text.
		SetCommandButtons()
	End Sub
	
	Private Sub txtUser_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUser.Enter
		txtUser.SelectAll()
	End Sub
	
	Private Sub txtUser_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtUser.KeyPress
		Dim KeyCode As Short = Asc(eventArgs.KeyChar)
		' KeyPress fires before the character is inserted, so this call sees the old text; the
		' TextChanged handler supplies the up-to-date state.
		SetCommandButtons()
        ' The character is written back unchanged, and a code of 0 is swallowed.
        eventArgs.KeyChar = Chr(KeyCode)
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub SetCommandButtons()
        ' OK needs a non-empty user name only while the user box is shown; with the inputs hidden,
        ' it is always enabled.
        If txtUser.Visible = True Then
            cmdOK.Enabled = IIf(Len(txtUser.Text) > 0, True, False)
        Else
            cmdOK.Enabled = True
        End If
        ' Expired only disables Try It here; nothing in this method enables it again.
        If Expired = True Then
            cmdTryIt.Enabled = False
        End If
	End Sub
	
	'This Function connects to eSellerate and obtains the Sellers Product Purchase Web page
	'- To test this function you will require a valid Publisher ID and Certificate or you can
	'sign up to a FREE eSellerate Trial
	Private Sub eSellerateBuyIt()
		' Any runtime error, including failure to create the control, jumps to the error message
		' and still hides the form.
		On Error GoTo ERROR_Renamed
		'NOTE: This function uses Late Binding and therefore if you run the code from the VB6 IDE a reference
		'will not be required to be set in the Project References. If you want to make use of Intellisense and
		'Early Binding you should go to the Project | References menu and tick the "eSellerate ActiveX DLL" box.
		'eSellerate returns RefNum and PCertificate, you should save this for any eSellerate Commands in future.
		'RefNum is the formal name used to identify what you have purchased, and again you should save this for later use.
		Dim eSell As Object
		GeteSellTransmissionInfo()
		' Late-bound by ProgID, so the methods below are resolved at run time and a missing
		' registration surfaces as an error.
		eSell = CreateObject("eSellerateControl.365")
		Dim Result, Value As Integer
		Dim SN As String
		Dim LicenseKey As String
        With eSell
            ' Result 0 takes the success path, -3 does nothing, and any other value goes to
            ' HandleeSellError; the form hides in every case.
            Result = .Purchase("YOUR_PUBLISHER_ID", RefNum, PCertificate, BuyLink, gstrAppTitle, CustomPageText, 0, "", "", "", Activation, "")
        End With
		Select Case Result
			Case -3
				
			Case 0             '*** Purchase Success
                ' The serial number is fetched at the index equal to GetSerialNumberCount.
                Value = eSell.GetSerialNumberCount
                SN = eSell.GetSerialNumber(Value)
                ' The license key written locally is generated here rather than taken from the
                ' purchase, and the purchased serial is stored separately via SetSerialNumber; if
                ' CheckLicenseKey rejects the generated key, no message appears and the form
                ' simply hides.
                LicenseKey = GetRandomLicenseKey()
                If CheckLicenseKey(LicenseKey) Then
                    SetSerialNumber(SN)
                    txtUser.Text = My.User.Name
                    txtOrganization.Text = ""
                    MsgBox("Congratulations, " & gstrAppProductName & " is now activated! Thank you for choosing " & gstrAppProductName & "!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, gstrAppProductName)
                    Licensed = True
                    gblnLicensed = True
                    Expired = False
                    WriteLicenseKeyFile(LicenseKey, Trim(txtUser.Text), Trim(txtOrganization.Text))
                    SaveUserInfo()
                End If
				
			Case Else                    ' unlikly
				'Bad Return Values found during prerelease testing indicating problems with code base.  If these return on your Beta Tests then developer should notify eSellerate staff.
				HandleeSellError(Result)
		End Select
		
		Me.Hide()
		Exit Sub
ERROR_Renamed: 
		MsgBox("Error Initialising the eSellerate Purchase Engine!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gstrAppProductName)
		
        Me.Hide()
    End Sub
	
	'This Function connects to eSellerate and Gets a Seller Custom
	'Product ReInstall if the User wants to change paths or something.
	'User cant ReInstall If No Valid 64-Bit Activation Exists.
	'-------------------------------------------------------------
    Private Sub eSellerateReInstall()
        On Error GoTo ERROR_Renamed
        GeteSellTransmissionInfo()
        Dim eSell As Object
        eSell = CreateObject("eSellerateControl.365")
        Dim Result, Value As Integer
        Dim SN As String
        Dim LicenseKey As String
        With eSell
            ' Mirrors eSellerateBuyIt but calls ReInstall, passing gstrAppProductName where the
            ' purchase passes gstrAppTitle; success, -3 and error handling are the same.
            Result = .ReInstall("YOUR_PUBLISHER_ID", RefNum, PCertificate, BuyLink, gstrAppProductName, CustomPageText, 0, "", Activation)
        End With
        Select Case Result
            Case -3

            Case 0             '*** Purchase Success
                Value = eSell.GetSerialNumberCount
                SN = eSell.GetSerialNumber(Value)
                LicenseKey = GetRandomLicenseKey()
                If CheckLicenseKey(LicenseKey) Then
                    SetSerialNumber(SN)
                    txtUser.Text = My.User.Name
                    txtOrganization.Text = ""
                    MsgBox("Congratulations, " & gstrAppProductName & " is now activated! Thank you for choosing " & gstrAppProductName & "!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, gstrAppProductName)
                    Licensed = True
                    gblnLicensed = True
                    Expired = False
                    WriteLicenseKeyFile(LicenseKey, Trim(txtUser.Text), Trim(txtOrganization.Text))
                    SaveUserInfo()
                End If

            Case Else                    ' unlikly
                'Bad Return Values found during prerelease testing indicating problems with code base.  If these return on your Beta Tests then developer should notify eSellerate staff.
                HandleeSellError(Result)
        End Select
		
        Me.Hide()
        Exit Sub
ERROR_Renamed: 
        MsgBox("Error Initialising the eSellerate Purchase Engine!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gstrAppProductName)

        Me.Hide()
    End Sub
	
	'This Function connects to eSellerate and Gets a Seller Validation
	'of Serial Number, then validates or activates it for this program.
	'-----------------------------------------------------------------
    Private Sub eSellerateActivateIt(Optional ByRef SerialNumber As String = "")
        On Error GoTo ERROR_Renamed
        ' An empty serial returns at once, without hiding the form or touching the cursor.
        If SerialNumber = "" Then Exit Sub
        Dim SN As String
        Dim Result, Value As Integer
        GeteSellTransmissionInfo()
        Dim eSell As Object = CreateObject("eSellerateControl.365")
        Cursor = Cursors.AppStarting
        With eSell
            Value = .ValidateSerialNumber(SerialNumber, "", "", PublisherKey)
        End With
        ' Value stays above 0 only if validation passed and the prefix matched; for example,
        ' Prefix ABC1234 accepts abc1234-XYZ, but a serial starting ABD1234 drops to 0 and goes to
        ' HandleeSellError(0).
        If Value > 0 Then
            'due to prefix weirdness and Right$ errors in eSelDll.ValidateSerialNumber
            'we do a check here to ensure the Prefix matchs the Serial Number
            'if it fails we force an error.
            If UCase(Trim(Prefix)) <> UCase(Trim(Strings.Left(SerialNumber, 7))) Then
                Value = 0
            End If
        Else
            Value = 0
        End If
        If Value > 0 Then
            ' An existing activation is checked first; only a non-zero answer leads to a fresh
            ' ActivateSerialNumber call, whose result replaces the first.
            Result = eSell.ValidateActivation("YOUR_PUBLISHER_ID", Activation, SerialNumber)
            If Result <> 0 Then
                Result = eSell.ActivateSerialNumber("YOUR_PUBLISHER_ID", Activation, SerialNumber, 0)
            End If
            Select Case Result
                Case 0
                    '--SUCCESS
                    SN = GetRandomLicenseKey()
                    Cursor = Cursors.Default
                    If CheckLicenseKey(SN) Then
                        SetSerialNumber(SerialNumber)
                        ' This path takes the name from GetUserName rather than My.User.Name.
                        txtUser.Text = GetUserName()
                        txtOrganization.Text = ""
                        MsgBox("Congratulations, " & gstrAppProductName & " is now activated! Thank you for choosing " & gstrAppProductName & "!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, gstrAppProductName)
                        Licensed = True
                        gblnLicensed = True
                        Expired = False
                        WriteLicenseKeyFile(SN, Trim(txtUser.Text), Trim(txtOrganization.Text))
                        SaveUserInfo()
                    End If
                Case Else
                    HandleeSellError(Result)
            End Select
        Else
            'Value Function returned an invalid Serial Number.
            'Most common cause is user didn't put in correct info in Serial box
            HandleeSellError(Value)
        End If
        ' The cursor is restored and the form hidden on both success and failure.
        Cursor = Cursors.Default
        Me.Hide()
        Exit Sub
ERROR_Renamed: 
        MsgBox("Error Initialising the eSellerate Purchase Engine!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gstrAppProductName)
        'Clean up
        Me.Hide()
        ' The error path also restores the default cursor after hiding.
        Cursor = Cursors.Default
    End Sub
	
	'This Function connects to eSellerate and Gets a Seller Custom Product Update
	'---------------------------------------------------------------------------
	Private Sub eSellerateUpdateIt()
		' Any error shows the engine message; unlike the other routines, this one does not hide
		' the form.
		On Error GoTo ERROR_Renamed
		Dim cnt As Integer
		Dim Result, Value As Integer
		Dim lstrPath As String
        ' Fixed-length 255-character buffer that GetModuleFileName fills with the path of the
        ' running module.
        Dim x As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
		GeteSellTransmissionInfo()
		Dim eSell As Object
		eSell = CreateObject("eSellerateControl.365")
		With eSell
			Result = .CheckForUpdate("YOUR_PUBLISHER_ID", RefNum, PCertificate, BuyLink, gstrAppProductName, CustomPageText, 0, "", "", "", "", "")
		End With
		Select Case Result
			Case -3
				
			Case 0             '*** Update Success
				' Takes the file location at the index equal to GetFileLocationCount.
				cnt = eSell.GetFileLocationCount
				lstrPath = eSell.GetFileLocation(cnt)
				' The module path is read before the form closes, and LaunchUpdate then receives
				' the update file location together with that path.
				GetModuleFileName(GetHInstance().ToInt32, x.Value, Len(x.Value))
				' The form is closed, not hidden, before the update is launched.
				Me.Close()
                Value = eSell.LaunchUpdate(lstrPath, x.Value)
				
			Case Else                    ' unlikly
				'Bad Return Values found during prerelease testing indicating problems with code base.  If these return on your Beta Tests then developer should notify eSellerate staff.
				HandleeSellError(Result)
		End Select
		
		Exit Sub
ERROR_Renamed: 
		MsgBox("Error Initialising the eSellerate Purchase Engine!!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, gstrAppProductName)
    End Sub
End Class
