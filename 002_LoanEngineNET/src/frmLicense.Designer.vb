<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicense
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents cmdHelp As System.Windows.Forms.Button
	Public WithEvents cmdReInstall As System.Windows.Forms.Button
	Public WithEvents cmdActivate As System.Windows.Forms.Button
	Public WithEvents ImageList As System.Windows.Forms.ImageList
	Public WithEvents cmdTryIt As System.Windows.Forms.Button
	Public WithEvents picSplash As System.Windows.Forms.PictureBox
	Public WithEvents _txtKey_0 As System.Windows.Forms.TextBox
	Public WithEvents _txtKey_1 As System.Windows.Forms.TextBox
	Public WithEvents _txtKey_2 As System.Windows.Forms.TextBox
	Public WithEvents _txtKey_3 As System.Windows.Forms.TextBox
	Public WithEvents txtUser As System.Windows.Forms.TextBox
	Public WithEvents txtOrganization As System.Windows.Forms.TextBox
	Public WithEvents _Line1_0 As System.Windows.Forms.Label
	Public WithEvents Line2 As System.Windows.Forms.Label
	Public WithEvents Line3 As System.Windows.Forms.Label
	Public WithEvents lblKey As System.Windows.Forms.Label
	Public WithEvents imgKey As System.Windows.Forms.PictureBox
	Public WithEvents lblUser As System.Windows.Forms.Label
	Public WithEvents lblOrganization As System.Windows.Forms.Label
	Public WithEvents picLicense As System.Windows.Forms.Panel
	Public WithEvents picLogo As System.Windows.Forms.PictureBox
	Public WithEvents picIcon As System.Windows.Forms.PictureBox
	Public WithEvents lblRalroLor As System.Windows.Forms.Label
	Public WithEvents lblCaption As System.Windows.Forms.Label
	Public WithEvents picBanner As System.Windows.Forms.Panel
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents Inet As AxInetCtlsObjects.AxInet
	Public WithEvents _Line1_1 As System.Windows.Forms.Label
	Public WithEvents _Line1_2 As System.Windows.Forms.Label
	Public WithEvents lblLicense As System.Windows.Forms.Label
	Public WithEvents lblDisclaimer As System.Windows.Forms.Label
	Public WithEvents Line1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents txtKey As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicense))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgKey = New System.Windows.Forms.PictureBox()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdReInstall = New System.Windows.Forms.Button()
        Me.cmdActivate = New System.Windows.Forms.Button()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdTryIt = New System.Windows.Forms.Button()
        Me.picSplash = New System.Windows.Forms.PictureBox()
        Me.picLicense = New System.Windows.Forms.Panel()
        Me._txtKey_0 = New System.Windows.Forms.TextBox()
        Me._txtKey_1 = New System.Windows.Forms.TextBox()
        Me._txtKey_2 = New System.Windows.Forms.TextBox()
        Me._txtKey_3 = New System.Windows.Forms.TextBox()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.txtOrganization = New System.Windows.Forms.TextBox()
        Me._Line1_0 = New System.Windows.Forms.Label()
        Me.Line2 = New System.Windows.Forms.Label()
        Me.Line3 = New System.Windows.Forms.Label()
        Me.lblKey = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.lblOrganization = New System.Windows.Forms.Label()
        Me.picBanner = New System.Windows.Forms.Panel()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.lblRalroLor = New System.Windows.Forms.Label()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.Inet = New AxInetCtlsObjects.AxInet()
        Me._Line1_1 = New System.Windows.Forms.Label()
        Me._Line1_2 = New System.Windows.Forms.Label()
        Me.lblLicense = New System.Windows.Forms.Label()
        Me.lblDisclaimer = New System.Windows.Forms.Label()
        Me.Line1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.txtKey = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        CType(Me.imgKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSplash, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picLicense.SuspendLayout()
        Me.picBanner.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Inet, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtKey, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgKey
        '
        Me.imgKey.Image = CType(resources.GetObject("imgKey.Image"), System.Drawing.Image)
        Me.imgKey.Location = New System.Drawing.Point(46, 6)
        Me.imgKey.Name = "imgKey"
        Me.imgKey.Size = New System.Drawing.Size(32, 32)
        Me.imgKey.TabIndex = 21
        Me.imgKey.TabStop = False
        Me.ToolTip1.SetToolTip(Me.imgKey, "Click here to buy a license key online")
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(358, 8)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(34, 34)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLogo.TabIndex = 0
        Me.picLogo.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picLogo, "Click here to buy a license key online")
        '
        'cmdHelp
        '
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(8, 292)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(187, 23)
        Me.cmdHelp.TabIndex = 10
        Me.cmdHelp.Text = "Help"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdReInstall
        '
        Me.cmdReInstall.BackColor = System.Drawing.SystemColors.Control
        Me.cmdReInstall.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReInstall.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReInstall.Location = New System.Drawing.Point(316, 262)
        Me.cmdReInstall.Name = "cmdReInstall"
        Me.cmdReInstall.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReInstall.Size = New System.Drawing.Size(77, 23)
        Me.cmdReInstall.TabIndex = 9
        Me.cmdReInstall.Text = "Reinstall"
        Me.cmdReInstall.UseVisualStyleBackColor = False
        '
        'cmdActivate
        '
        Me.cmdActivate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdActivate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActivate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdActivate.Location = New System.Drawing.Point(316, 232)
        Me.cmdActivate.Name = "cmdActivate"
        Me.cmdActivate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActivate.Size = New System.Drawing.Size(77, 23)
        Me.cmdActivate.TabIndex = 8
        Me.cmdActivate.Text = "Activate"
        Me.cmdActivate.UseVisualStyleBackColor = False
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList.Images.SetKeyName(0, "")
        Me.ImageList.Images.SetKeyName(1, "")
        '
        'cmdTryIt
        '
        Me.cmdTryIt.BackColor = System.Drawing.SystemColors.Control
        Me.cmdTryIt.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdTryIt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdTryIt.Location = New System.Drawing.Point(316, 202)
        Me.cmdTryIt.Name = "cmdTryIt"
        Me.cmdTryIt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdTryIt.Size = New System.Drawing.Size(77, 23)
        Me.cmdTryIt.TabIndex = 7
        Me.cmdTryIt.Text = "Try It"
        Me.cmdTryIt.UseVisualStyleBackColor = False
        '
        'picSplash
        '
        Me.picSplash.BackColor = System.Drawing.SystemColors.Control
        Me.picSplash.Cursor = System.Windows.Forms.Cursors.Default
        Me.picSplash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picSplash.Image = CType(resources.GetObject("picSplash.Image"), System.Drawing.Image)
        Me.picSplash.Location = New System.Drawing.Point(2, 170)
        Me.picSplash.Name = "picSplash"
        Me.picSplash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picSplash.Size = New System.Drawing.Size(79, 71)
        Me.picSplash.TabIndex = 21
        Me.picSplash.TabStop = False
        Me.picSplash.Visible = False
        '
        'picLicense
        '
        Me.picLicense.BackColor = System.Drawing.SystemColors.Control
        Me.picLicense.Controls.Add(Me._txtKey_0)
        Me.picLicense.Controls.Add(Me._txtKey_1)
        Me.picLicense.Controls.Add(Me._txtKey_2)
        Me.picLicense.Controls.Add(Me._txtKey_3)
        Me.picLicense.Controls.Add(Me.txtUser)
        Me.picLicense.Controls.Add(Me.txtOrganization)
        Me.picLicense.Controls.Add(Me._Line1_0)
        Me.picLicense.Controls.Add(Me.Line2)
        Me.picLicense.Controls.Add(Me.Line3)
        Me.picLicense.Controls.Add(Me.lblKey)
        Me.picLicense.Controls.Add(Me.imgKey)
        Me.picLicense.Controls.Add(Me.lblUser)
        Me.picLicense.Controls.Add(Me.lblOrganization)
        Me.picLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.picLicense.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picLicense.Location = New System.Drawing.Point(0, 66)
        Me.picLicense.Name = "picLicense"
        Me.picLicense.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picLicense.Size = New System.Drawing.Size(400, 100)
        Me.picLicense.TabIndex = 17
        Me.picLicense.TabStop = True
        '
        '_txtKey_0
        '
        Me._txtKey_0.AcceptsReturn = True
        Me._txtKey_0.BackColor = System.Drawing.SystemColors.Window
        Me._txtKey_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtKey_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKey.SetIndex(Me._txtKey_0, CType(0, Short))
        Me._txtKey_0.Location = New System.Drawing.Point(170, 12)
        Me._txtKey_0.MaxLength = 4
        Me._txtKey_0.Name = "_txtKey_0"
        Me._txtKey_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtKey_0.Size = New System.Drawing.Size(40, 20)
        Me._txtKey_0.TabIndex = 0
        '
        '_txtKey_1
        '
        Me._txtKey_1.AcceptsReturn = True
        Me._txtKey_1.BackColor = System.Drawing.SystemColors.Window
        Me._txtKey_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtKey_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKey.SetIndex(Me._txtKey_1, CType(1, Short))
        Me._txtKey_1.Location = New System.Drawing.Point(214, 12)
        Me._txtKey_1.MaxLength = 4
        Me._txtKey_1.Name = "_txtKey_1"
        Me._txtKey_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtKey_1.Size = New System.Drawing.Size(40, 20)
        Me._txtKey_1.TabIndex = 1
        '
        '_txtKey_2
        '
        Me._txtKey_2.AcceptsReturn = True
        Me._txtKey_2.BackColor = System.Drawing.SystemColors.Window
        Me._txtKey_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtKey_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKey.SetIndex(Me._txtKey_2, CType(2, Short))
        Me._txtKey_2.Location = New System.Drawing.Point(258, 12)
        Me._txtKey_2.MaxLength = 4
        Me._txtKey_2.Name = "_txtKey_2"
        Me._txtKey_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtKey_2.Size = New System.Drawing.Size(40, 20)
        Me._txtKey_2.TabIndex = 2
        '
        '_txtKey_3
        '
        Me._txtKey_3.AcceptsReturn = True
        Me._txtKey_3.BackColor = System.Drawing.SystemColors.Window
        Me._txtKey_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._txtKey_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKey.SetIndex(Me._txtKey_3, CType(3, Short))
        Me._txtKey_3.Location = New System.Drawing.Point(302, 12)
        Me._txtKey_3.MaxLength = 4
        Me._txtKey_3.Name = "_txtKey_3"
        Me._txtKey_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._txtKey_3.Size = New System.Drawing.Size(40, 20)
        Me._txtKey_3.TabIndex = 3
        '
        'txtUser
        '
        Me.txtUser.AcceptsReturn = True
        Me.txtUser.BackColor = System.Drawing.SystemColors.Window
        Me.txtUser.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUser.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUser.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtUser.Location = New System.Drawing.Point(170, 38)
        Me.txtUser.MaxLength = 50
        Me.txtUser.Name = "txtUser"
        Me.txtUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUser.Size = New System.Drawing.Size(172, 20)
        Me.txtUser.TabIndex = 4
        '
        'txtOrganization
        '
        Me.txtOrganization.AcceptsReturn = True
        Me.txtOrganization.BackColor = System.Drawing.SystemColors.Window
        Me.txtOrganization.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtOrganization.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtOrganization.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtOrganization.Location = New System.Drawing.Point(170, 64)
        Me.txtOrganization.MaxLength = 50
        Me.txtOrganization.Name = "txtOrganization"
        Me.txtOrganization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtOrganization.Size = New System.Drawing.Size(172, 20)
        Me.txtOrganization.TabIndex = 5
        '
        '_Line1_0
        '
        Me._Line1_0.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.SetIndex(Me._Line1_0, CType(0, Short))
        Me._Line1_0.Location = New System.Drawing.Point(206, 22)
        Me._Line1_0.Name = "_Line1_0"
        Me._Line1_0.Size = New System.Drawing.Size(8, 1)
        Me._Line1_0.TabIndex = 6
        '
        'Line2
        '
        Me.Line2.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line2.Location = New System.Drawing.Point(250, 22)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(8, 1)
        Me.Line2.TabIndex = 7
        '
        'Line3
        '
        Me.Line3.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line3.Location = New System.Drawing.Point(294, 22)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(12, 1)
        Me.Line3.TabIndex = 8
        '
        'lblKey
        '
        Me.lblKey.BackColor = System.Drawing.Color.Transparent
        Me.lblKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblKey.Location = New System.Drawing.Point(87, 16)
        Me.lblKey.Name = "lblKey"
        Me.lblKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblKey.Size = New System.Drawing.Size(80, 17)
        Me.lblKey.TabIndex = 20
        Me.lblKey.Text = "License Key:"
        '
        'lblUser
        '
        Me.lblUser.BackColor = System.Drawing.Color.Transparent
        Me.lblUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUser.Location = New System.Drawing.Point(87, 41)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUser.Size = New System.Drawing.Size(61, 17)
        Me.lblUser.TabIndex = 19
        Me.lblUser.Text = "User:"
        '
        'lblOrganization
        '
        Me.lblOrganization.BackColor = System.Drawing.Color.Transparent
        Me.lblOrganization.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOrganization.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOrganization.Location = New System.Drawing.Point(87, 66)
        Me.lblOrganization.Name = "lblOrganization"
        Me.lblOrganization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOrganization.Size = New System.Drawing.Size(73, 17)
        Me.lblOrganization.TabIndex = 18
        Me.lblOrganization.Text = "Organization:"
        '
        'picBanner
        '
        Me.picBanner.BackColor = System.Drawing.SystemColors.Window
        Me.picBanner.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picBanner.Controls.Add(Me.picLogo)
        Me.picBanner.Controls.Add(Me.picIcon)
        Me.picBanner.Controls.Add(Me.lblRalroLor)
        Me.picBanner.Controls.Add(Me.lblCaption)
        Me.picBanner.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.picBanner.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picBanner.Location = New System.Drawing.Point(0, 0)
        Me.picBanner.Name = "picBanner"
        Me.picBanner.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBanner.Size = New System.Drawing.Size(400, 65)
        Me.picBanner.TabIndex = 13
        Me.picBanner.TabStop = True
        '
        'picIcon
        '
        Me.picIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.picIcon.Image = CType(resources.GetObject("picIcon.Image"), System.Drawing.Image)
        Me.picIcon.Location = New System.Drawing.Point(6, 8)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(20, 20)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picIcon.TabIndex = 1
        Me.picIcon.TabStop = False
        '
        'lblRalroLor
        '
        Me.lblRalroLor.BackColor = System.Drawing.Color.Transparent
        Me.lblRalroLor.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRalroLor.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRalroLor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRalroLor.Location = New System.Drawing.Point(5, 36)
        Me.lblRalroLor.Name = "lblRalroLor"
        Me.lblRalroLor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRalroLor.Size = New System.Drawing.Size(152, 20)
        Me.lblRalroLor.TabIndex = 16
        Me.lblRalroLor.Text = "(c).2000-2008 Brightfield Labs"
        '
        'lblCaption
        '
        Me.lblCaption.AutoSize = True
        Me.lblCaption.BackColor = System.Drawing.Color.Transparent
        Me.lblCaption.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCaption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCaption.Location = New System.Drawing.Point(32, 12)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCaption.Size = New System.Drawing.Size(51, 13)
        Me.lblCaption.TabIndex = 14
        Me.lblCaption.Text = "Product"
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(206, 292)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(187, 23)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(316, 172)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(77, 23)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Inet
        '
        Me.Inet.Enabled = True
        Me.Inet.Location = New System.Drawing.Point(0, 0)
        Me.Inet.Name = "Inet"
        Me.Inet.OcxState = CType(resources.GetObject("Inet.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Inet.Size = New System.Drawing.Size(38, 38)
        Me.Inet.TabIndex = 22
        '
        '_Line1_1
        '
        Me._Line1_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Line1.SetIndex(Me._Line1_1, CType(1, Short))
        Me._Line1_1.Location = New System.Drawing.Point(8, 322)
        Me._Line1_1.Name = "_Line1_1"
        Me._Line1_1.Size = New System.Drawing.Size(379, 1)
        Me._Line1_1.TabIndex = 23
        '
        '_Line1_2
        '
        Me._Line1_2.BackColor = System.Drawing.Color.White
        Me.Line1.SetIndex(Me._Line1_2, CType(2, Short))
        Me._Line1_2.Location = New System.Drawing.Point(9, 323)
        Me._Line1_2.Name = "_Line1_2"
        Me._Line1_2.Size = New System.Drawing.Size(378, 1)
        Me._Line1_2.TabIndex = 24
        '
        'lblLicense
        '
        Me.lblLicense.BackColor = System.Drawing.SystemColors.Control
        Me.lblLicense.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLicense.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicense.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLicense.Location = New System.Drawing.Point(8, 172)
        Me.lblLicense.Name = "lblLicense"
        Me.lblLicense.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLicense.Size = New System.Drawing.Size(300, 112)
        Me.lblLicense.TabIndex = 15
        Me.lblLicense.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDisclaimer
        '
        Me.lblDisclaimer.BackColor = System.Drawing.Color.Transparent
        Me.lblDisclaimer.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDisclaimer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblDisclaimer.Location = New System.Drawing.Point(8, 334)
        Me.lblDisclaimer.Name = "lblDisclaimer"
        Me.lblDisclaimer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDisclaimer.Size = New System.Drawing.Size(380, 67)
        Me.lblDisclaimer.TabIndex = 12
        '
        'frmLicense
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(399, 411)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdReInstall)
        Me.Controls.Add(Me.cmdActivate)
        Me.Controls.Add(Me.cmdTryIt)
        Me.Controls.Add(Me.picSplash)
        Me.Controls.Add(Me.picLicense)
        Me.Controls.Add(Me.picBanner)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.Inet)
        Me.Controls.Add(Me._Line1_1)
        Me.Controls.Add(Me._Line1_2)
        Me.Controls.Add(Me.lblLicense)
        Me.Controls.Add(Me.lblDisclaimer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicense"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product Evaluation"
        CType(Me.imgKey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSplash, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picLicense.ResumeLayout(False)
        Me.picLicense.PerformLayout()
        Me.picBanner.ResumeLayout(False)
        Me.picBanner.PerformLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Inet, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Line1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtKey, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
