<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDatabase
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
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents chkConnectionString As System.Windows.Forms.CheckBox
	Public WithEvents txtConnectionString As System.Windows.Forms.TextBox
	Public WithEvents cmdPath As System.Windows.Forms.Button
	Public WithEvents txtDatabase As System.Windows.Forms.TextBox
	Public WithEvents txtServer As System.Windows.Forms.TextBox
	Public WithEvents chkSQLServer As System.Windows.Forms.CheckBox
	Public WithEvents lblConnectionString As System.Windows.Forms.Label
	Public WithEvents lblConnection As System.Windows.Forms.Label
	Public WithEvents lblProvider As System.Windows.Forms.Label
	Public WithEvents fraDatabase As System.Windows.Forms.GroupBox
	Public CommonDialogOpen As System.Windows.Forms.OpenFileDialog
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDatabase))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.cmdOK = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.fraDatabase = New System.Windows.Forms.GroupBox
		Me.chkConnectionString = New System.Windows.Forms.CheckBox
		Me.txtConnectionString = New System.Windows.Forms.TextBox
		Me.cmdPath = New System.Windows.Forms.Button
		Me.txtDatabase = New System.Windows.Forms.TextBox
		Me.txtServer = New System.Windows.Forms.TextBox
		Me.chkSQLServer = New System.Windows.Forms.CheckBox
		Me.lblConnectionString = New System.Windows.Forms.Label
		Me.lblConnection = New System.Windows.Forms.Label
		Me.lblProvider = New System.Windows.Forms.Label
		Me.CommonDialogOpen = New System.Windows.Forms.OpenFileDialog
		Me.fraDatabase.SuspendLayout()
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Text = "Database Settings"
		Me.ClientSize = New System.Drawing.Size(269, 180)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.Icon = CType(resources.GetObject("frmDatabase.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmDatabase"
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdOK.Text = "OK"
		Me.cmdOK.Size = New System.Drawing.Size(77, 23)
		Me.cmdOK.Location = New System.Drawing.Point(104, 150)
		Me.cmdOK.TabIndex = 7
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.CausesValidation = True
		Me.cmdOK.Enabled = True
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.TabStop = True
		Me.cmdOK.Name = "cmdOK"
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.Size = New System.Drawing.Size(77, 23)
		Me.cmdCancel.Location = New System.Drawing.Point(187, 150)
		Me.cmdCancel.TabIndex = 8
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.CausesValidation = True
		Me.cmdCancel.Enabled = True
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.TabStop = True
		Me.cmdCancel.Name = "cmdCancel"
		Me.fraDatabase.Text = "Database Connection Parameters"
		Me.fraDatabase.Size = New System.Drawing.Size(257, 134)
		Me.fraDatabase.Location = New System.Drawing.Point(6, 10)
		Me.fraDatabase.TabIndex = 0
		Me.fraDatabase.BackColor = System.Drawing.SystemColors.Control
		Me.fraDatabase.Enabled = True
		Me.fraDatabase.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraDatabase.Visible = True
		Me.fraDatabase.Name = "fraDatabase"
		Me.chkConnectionString.Text = "Use Connection String"
		Me.chkConnectionString.Size = New System.Drawing.Size(153, 15)
		Me.chkConnectionString.Location = New System.Drawing.Point(80, 88)
		Me.chkConnectionString.TabIndex = 5
		Me.chkConnectionString.CheckAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.chkConnectionString.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkConnectionString.BackColor = System.Drawing.SystemColors.Control
		Me.chkConnectionString.CausesValidation = True
		Me.chkConnectionString.Enabled = True
		Me.chkConnectionString.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkConnectionString.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkConnectionString.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkConnectionString.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkConnectionString.TabStop = True
		Me.chkConnectionString.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkConnectionString.Visible = True
		Me.chkConnectionString.Name = "chkConnectionString"
		Me.txtConnectionString.AutoSize = False
		Me.txtConnectionString.Size = New System.Drawing.Size(149, 19)
		Me.txtConnectionString.Location = New System.Drawing.Point(80, 106)
		Me.txtConnectionString.TabIndex = 6
		Me.txtConnectionString.TabStop = False
		Me.txtConnectionString.AcceptsReturn = True
		Me.txtConnectionString.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtConnectionString.BackColor = System.Drawing.SystemColors.Window
		Me.txtConnectionString.CausesValidation = True
		Me.txtConnectionString.Enabled = True
		Me.txtConnectionString.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtConnectionString.HideSelection = True
		Me.txtConnectionString.ReadOnly = False
		Me.txtConnectionString.MaxLength = 0
		Me.txtConnectionString.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtConnectionString.MultiLine = False
		Me.txtConnectionString.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtConnectionString.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtConnectionString.Visible = True
		Me.txtConnectionString.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtConnectionString.Name = "txtConnectionString"
		Me.cmdPath.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdPath.Text = "..."
		Me.cmdPath.Size = New System.Drawing.Size(18, 17)
		Me.cmdPath.Location = New System.Drawing.Point(232, 46)
		Me.cmdPath.TabIndex = 3
		Me.cmdPath.TabStop = False
		Me.cmdPath.Visible = False
		Me.cmdPath.BackColor = System.Drawing.SystemColors.Control
		Me.cmdPath.CausesValidation = True
		Me.cmdPath.Enabled = True
		Me.cmdPath.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdPath.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdPath.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdPath.Name = "cmdPath"
		Me.txtDatabase.AutoSize = False
		Me.txtDatabase.Size = New System.Drawing.Size(149, 19)
		Me.txtDatabase.Location = New System.Drawing.Point(80, 66)
		Me.txtDatabase.TabIndex = 4
		Me.txtDatabase.TabStop = False
		Me.txtDatabase.AcceptsReturn = True
		Me.txtDatabase.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtDatabase.BackColor = System.Drawing.SystemColors.Window
		Me.txtDatabase.CausesValidation = True
		Me.txtDatabase.Enabled = True
		Me.txtDatabase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtDatabase.HideSelection = True
		Me.txtDatabase.ReadOnly = False
		Me.txtDatabase.MaxLength = 0
		Me.txtDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtDatabase.MultiLine = False
		Me.txtDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtDatabase.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtDatabase.Visible = True
		Me.txtDatabase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtDatabase.Name = "txtDatabase"
		Me.txtServer.AutoSize = False
		Me.txtServer.Size = New System.Drawing.Size(149, 19)
		Me.txtServer.Location = New System.Drawing.Point(80, 44)
		Me.txtServer.TabIndex = 2
		Me.txtServer.TabStop = False
		Me.txtServer.AcceptsReturn = True
		Me.txtServer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
		Me.txtServer.BackColor = System.Drawing.SystemColors.Window
		Me.txtServer.CausesValidation = True
		Me.txtServer.Enabled = True
		Me.txtServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtServer.HideSelection = True
		Me.txtServer.ReadOnly = False
		Me.txtServer.MaxLength = 0
		Me.txtServer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtServer.MultiLine = False
		Me.txtServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtServer.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtServer.Visible = True
		Me.txtServer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtServer.Name = "txtServer"
		Me.chkSQLServer.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.chkSQLServer.Text = "Database is SQL Server"
		Me.chkSQLServer.Size = New System.Drawing.Size(169, 17)
		Me.chkSQLServer.Location = New System.Drawing.Point(6, 24)
		Me.chkSQLServer.TabIndex = 1
		Me.chkSQLServer.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.chkSQLServer.BackColor = System.Drawing.SystemColors.Control
		Me.chkSQLServer.CausesValidation = True
		Me.chkSQLServer.Enabled = True
		Me.chkSQLServer.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkSQLServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkSQLServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkSQLServer.Appearance = System.Windows.Forms.Appearance.Normal
		Me.chkSQLServer.TabStop = True
		Me.chkSQLServer.CheckState = System.Windows.Forms.CheckState.Unchecked
		Me.chkSQLServer.Visible = True
		Me.chkSQLServer.Name = "chkSQLServer"
		Me.lblConnectionString.Text = "Connection"
		Me.lblConnectionString.Size = New System.Drawing.Size(129, 17)
		Me.lblConnectionString.Location = New System.Drawing.Point(8, 107)
		Me.lblConnectionString.TabIndex = 11
		Me.lblConnectionString.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblConnectionString.BackColor = System.Drawing.SystemColors.Control
		Me.lblConnectionString.Enabled = True
		Me.lblConnectionString.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConnectionString.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConnectionString.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConnectionString.UseMnemonic = True
		Me.lblConnectionString.Visible = True
		Me.lblConnectionString.AutoSize = False
		Me.lblConnectionString.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblConnectionString.Name = "lblConnectionString"
		Me.lblConnection.Text = "DB Name"
		Me.lblConnection.Size = New System.Drawing.Size(129, 17)
		Me.lblConnection.Location = New System.Drawing.Point(8, 67)
		Me.lblConnection.TabIndex = 10
		Me.lblConnection.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblConnection.BackColor = System.Drawing.SystemColors.Control
		Me.lblConnection.Enabled = True
		Me.lblConnection.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblConnection.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblConnection.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblConnection.UseMnemonic = True
		Me.lblConnection.Visible = True
		Me.lblConnection.AutoSize = False
		Me.lblConnection.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblConnection.Name = "lblConnection"
		Me.lblProvider.Text = "SQL Server"
		Me.lblProvider.Size = New System.Drawing.Size(65, 17)
		Me.lblProvider.Location = New System.Drawing.Point(8, 46)
		Me.lblProvider.TabIndex = 9
		Me.lblProvider.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblProvider.BackColor = System.Drawing.SystemColors.Control
		Me.lblProvider.Enabled = True
		Me.lblProvider.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblProvider.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblProvider.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblProvider.UseMnemonic = True
		Me.lblProvider.Visible = True
		Me.lblProvider.AutoSize = False
		Me.lblProvider.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblProvider.Name = "lblProvider"
		Me.Controls.Add(cmdOK)
		Me.Controls.Add(cmdCancel)
		Me.Controls.Add(fraDatabase)
		Me.fraDatabase.Controls.Add(chkConnectionString)
		Me.fraDatabase.Controls.Add(txtConnectionString)
		Me.fraDatabase.Controls.Add(cmdPath)
		Me.fraDatabase.Controls.Add(txtDatabase)
		Me.fraDatabase.Controls.Add(txtServer)
		Me.fraDatabase.Controls.Add(chkSQLServer)
		Me.fraDatabase.Controls.Add(lblConnectionString)
		Me.fraDatabase.Controls.Add(lblConnection)
		Me.fraDatabase.Controls.Add(lblProvider)
		Me.fraDatabase.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
