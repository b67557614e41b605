<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFees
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
	Public WithEvents _cmdTick_2 As System.Windows.Forms.Button
	Public WithEvents _cmdTick_1 As System.Windows.Forms.Button
	Public WithEvents cmdMinus As System.Windows.Forms.Button
	Public WithEvents cmdAdd As System.Windows.Forms.Button
	Public WithEvents _cmdTick_0 As System.Windows.Forms.Button
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cboPaidWhen As System.Windows.Forms.ComboBox
	Public WithEvents cboItem As System.Windows.Forms.ComboBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents lblFee As System.Windows.Forms.Label
	Public WithEvents lblPaidWhen As System.Windows.Forms.Label
	Public WithEvents lblPeriods As System.Windows.Forms.Label
	Public WithEvents _lblCurrencySymbol_1 As System.Windows.Forms.Label
	Public WithEvents lblName As System.Windows.Forms.Label
	Public WithEvents lblSpread As System.Windows.Forms.Label
	Public WithEvents fraFee As System.Windows.Forms.GroupBox
	Public WithEvents lsvItems As System.Windows.Forms.ListView
	Public WithEvents cmdTick As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents lblCurrencySymbol As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFees))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.fraFee = New System.Windows.Forms.GroupBox
		Me.txtFee = New System.Windows.Forms.NumericUpDown
		Me.txtSpread = New System.Windows.Forms.NumericUpDown
		Me.txtPeriods = New System.Windows.Forms.NumericUpDown
		Me._cmdTick_2 = New System.Windows.Forms.Button
		Me._cmdTick_1 = New System.Windows.Forms.Button
		Me.cmdMinus = New System.Windows.Forms.Button
		Me.cmdAdd = New System.Windows.Forms.Button
		Me._cmdTick_0 = New System.Windows.Forms.Button
		Me.cmdEdit = New System.Windows.Forms.Button
		Me.cboPaidWhen = New System.Windows.Forms.ComboBox
		Me.cboItem = New System.Windows.Forms.ComboBox
		Me.cmdClose = New System.Windows.Forms.Button
		Me.lblFee = New System.Windows.Forms.Label
		Me.lblPaidWhen = New System.Windows.Forms.Label
		Me.lblPeriods = New System.Windows.Forms.Label
		Me._lblCurrencySymbol_1 = New System.Windows.Forms.Label
		Me.lblName = New System.Windows.Forms.Label
		Me.lblSpread = New System.Windows.Forms.Label
		Me.lsvItems = New System.Windows.Forms.ListView
		Me.cmdTick = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
		Me.lblCurrencySymbol = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
		Me.fraFee.SuspendLayout()
		CType(Me.txtFee, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtSpread, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.txtPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.cmdTick, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.lblCurrencySymbol, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'fraFee
		'
		Me.fraFee.BackColor = System.Drawing.SystemColors.Control
		Me.fraFee.Controls.Add(Me.txtFee)
		Me.fraFee.Controls.Add(Me.txtSpread)
		Me.fraFee.Controls.Add(Me.txtPeriods)
		Me.fraFee.Controls.Add(Me._cmdTick_2)
		Me.fraFee.Controls.Add(Me._cmdTick_1)
		Me.fraFee.Controls.Add(Me.cmdMinus)
		Me.fraFee.Controls.Add(Me.cmdAdd)
		Me.fraFee.Controls.Add(Me._cmdTick_0)
		Me.fraFee.Controls.Add(Me.cmdEdit)
		Me.fraFee.Controls.Add(Me.cboPaidWhen)
		Me.fraFee.Controls.Add(Me.cboItem)
		Me.fraFee.Controls.Add(Me.cmdClose)
		Me.fraFee.Controls.Add(Me.lblFee)
		Me.fraFee.Controls.Add(Me.lblPaidWhen)
		Me.fraFee.Controls.Add(Me.lblPeriods)
		Me.fraFee.Controls.Add(Me._lblCurrencySymbol_1)
		Me.fraFee.Controls.Add(Me.lblName)
		Me.fraFee.Controls.Add(Me.lblSpread)
		Me.fraFee.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraFee.Location = New System.Drawing.Point(2, 148)
		Me.fraFee.Name = "fraFee"
		Me.fraFee.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraFee.Size = New System.Drawing.Size(350, 150)
		Me.fraFee.TabIndex = 1
		Me.fraFee.TabStop = False
		'
		'txtFee
		'
		Me.txtFee.Location = New System.Drawing.Point(132, 69)
		Me.txtFee.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
		Me.txtFee.Name = "txtFee"
		Me.txtFee.Size = New System.Drawing.Size(134, 20)
		Me.txtFee.TabIndex = 3
		'
		'txtSpread
		'
		Me.txtSpread.Location = New System.Drawing.Point(132, 124)
		Me.txtSpread.Name = "txtSpread"
		Me.txtSpread.Size = New System.Drawing.Size(99, 20)
		Me.txtSpread.TabIndex = 5
		'
		'txtPeriods
		'
		Me.txtPeriods.Location = New System.Drawing.Point(132, 95)
		Me.txtPeriods.Name = "txtPeriods"
		Me.txtPeriods.Size = New System.Drawing.Size(99, 20)
		Me.txtPeriods.TabIndex = 4
		'
		'_cmdTick_2
		'
		Me._cmdTick_2.BackColor = System.Drawing.SystemColors.Control
		Me._cmdTick_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdTick_2.Font = New System.Drawing.Font("Wingdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._cmdTick_2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTick.SetIndex(Me._cmdTick_2, CType(2, Short))
		Me._cmdTick_2.Location = New System.Drawing.Point(296, 68)
		Me._cmdTick_2.Name = "_cmdTick_2"
		Me._cmdTick_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdTick_2.Size = New System.Drawing.Size(21, 21)
		Me._cmdTick_2.TabIndex = 10
		Me._cmdTick_2.Text = "û"
		Me._cmdTick_2.UseVisualStyleBackColor = False
		'
		'_cmdTick_1
		'
		Me._cmdTick_1.BackColor = System.Drawing.SystemColors.Control
		Me._cmdTick_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdTick_1.Font = New System.Drawing.Font("Wingdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._cmdTick_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdTick.SetIndex(Me._cmdTick_1, CType(1, Short))
		Me._cmdTick_1.Location = New System.Drawing.Point(272, 68)
		Me._cmdTick_1.Name = "_cmdTick_1"
		Me._cmdTick_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdTick_1.Size = New System.Drawing.Size(21, 21)
		Me._cmdTick_1.TabIndex = 9
		Me._cmdTick_1.Text = "ü"
		Me._cmdTick_1.UseVisualStyleBackColor = False
		'
		'cmdMinus
		'
		Me.cmdMinus.BackColor = System.Drawing.SystemColors.Control
		Me.cmdMinus.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdMinus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdMinus.Location = New System.Drawing.Point(320, 16)
		Me.cmdMinus.Name = "cmdMinus"
		Me.cmdMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdMinus.Size = New System.Drawing.Size(21, 21)
		Me.cmdMinus.TabIndex = 8
		Me.cmdMinus.Text = "-"
		Me.cmdMinus.UseVisualStyleBackColor = False
		'
		'cmdAdd
		'
		Me.cmdAdd.BackColor = System.Drawing.SystemColors.Control
		Me.cmdAdd.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdAdd.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdAdd.Location = New System.Drawing.Point(272, 16)
		Me.cmdAdd.Name = "cmdAdd"
		Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdAdd.Size = New System.Drawing.Size(21, 21)
		Me.cmdAdd.TabIndex = 6
		Me.cmdAdd.Text = "+"
		Me.cmdAdd.UseVisualStyleBackColor = False
		'
		'_cmdTick_0
		'
		Me._cmdTick_0.BackColor = System.Drawing.SystemColors.Control
		Me._cmdTick_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._cmdTick_0.Font = New System.Drawing.Font("Wingdings", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me._cmdTick_0.ForeColor = System.Drawing.SystemColors.ControlText
		Me._cmdTick_0.Image = CType(resources.GetObject("_cmdTick_0.Image"), System.Drawing.Image)
		Me.cmdTick.SetIndex(Me._cmdTick_0, CType(0, Short))
		Me._cmdTick_0.Location = New System.Drawing.Point(320, 68)
		Me._cmdTick_0.Name = "_cmdTick_0"
		Me._cmdTick_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._cmdTick_0.Size = New System.Drawing.Size(21, 21)
		Me._cmdTick_0.TabIndex = 11
		Me._cmdTick_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me._cmdTick_0.UseVisualStyleBackColor = False
		'
		'cmdEdit
		'
		Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
		Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdEdit.Image = CType(resources.GetObject("cmdEdit.Image"), System.Drawing.Image)
		Me.cmdEdit.Location = New System.Drawing.Point(296, 16)
		Me.cmdEdit.Name = "cmdEdit"
		Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdEdit.Size = New System.Drawing.Size(21, 21)
		Me.cmdEdit.TabIndex = 7
		Me.cmdEdit.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdEdit.UseVisualStyleBackColor = False
		'
		'cboPaidWhen
		'
		Me.cboPaidWhen.BackColor = System.Drawing.SystemColors.Window
		Me.cboPaidWhen.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboPaidWhen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cboPaidWhen.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboPaidWhen.Location = New System.Drawing.Point(132, 42)
		Me.cboPaidWhen.Name = "cboPaidWhen"
		Me.cboPaidWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboPaidWhen.Size = New System.Drawing.Size(134, 21)
		Me.cboPaidWhen.TabIndex = 2
		'
		'cboItem
		'
		Me.cboItem.BackColor = System.Drawing.SystemColors.Window
		Me.cboItem.Cursor = System.Windows.Forms.Cursors.Default
		Me.cboItem.ForeColor = System.Drawing.SystemColors.WindowText
		Me.cboItem.Location = New System.Drawing.Point(132, 16)
		Me.cboItem.Name = "cboItem"
		Me.cboItem.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cboItem.Size = New System.Drawing.Size(134, 21)
		Me.cboItem.TabIndex = 1
		'
		'cmdClose
		'
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Image = CType(resources.GetObject("cmdClose.Image"), System.Drawing.Image)
		Me.cmdClose.Location = New System.Drawing.Point(320, 94)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(21, 21)
		Me.cmdClose.TabIndex = 12
		Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'lblFee
		'
		Me.lblFee.BackColor = System.Drawing.Color.Transparent
		Me.lblFee.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblFee.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblFee.Location = New System.Drawing.Point(10, 70)
		Me.lblFee.Name = "lblFee"
		Me.lblFee.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblFee.Size = New System.Drawing.Size(97, 27)
		Me.lblFee.TabIndex = 23
		Me.lblFee.Text = "Fee:"
		'
		'lblPaidWhen
		'
		Me.lblPaidWhen.BackColor = System.Drawing.Color.Transparent
		Me.lblPaidWhen.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPaidWhen.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPaidWhen.Location = New System.Drawing.Point(10, 44)
		Me.lblPaidWhen.Name = "lblPaidWhen"
		Me.lblPaidWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPaidWhen.Size = New System.Drawing.Size(117, 27)
		Me.lblPaidWhen.TabIndex = 22
		Me.lblPaidWhen.Text = "Paid When:"
		'
		'lblPeriods
		'
		Me.lblPeriods.BackColor = System.Drawing.Color.Transparent
		Me.lblPeriods.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblPeriods.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblPeriods.Location = New System.Drawing.Point(10, 98)
		Me.lblPeriods.Name = "lblPeriods"
		Me.lblPeriods.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblPeriods.Size = New System.Drawing.Size(117, 27)
		Me.lblPeriods.TabIndex = 21
		Me.lblPeriods.Text = "Periods:"
		'
		'_lblCurrencySymbol_1
		'
		Me._lblCurrencySymbol_1.BackColor = System.Drawing.Color.Transparent
		Me._lblCurrencySymbol_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblCurrencySymbol_1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblCurrencySymbol.SetIndex(Me._lblCurrencySymbol_1, CType(1, Short))
		Me._lblCurrencySymbol_1.Location = New System.Drawing.Point(114, 72)
		Me._lblCurrencySymbol_1.Name = "_lblCurrencySymbol_1"
		Me._lblCurrencySymbol_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblCurrencySymbol_1.Size = New System.Drawing.Size(17, 17)
		Me._lblCurrencySymbol_1.TabIndex = 20
		Me._lblCurrencySymbol_1.Text = "$"
		Me._lblCurrencySymbol_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblName
		'
		Me.lblName.BackColor = System.Drawing.Color.Transparent
		Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblName.Location = New System.Drawing.Point(10, 18)
		Me.lblName.Name = "lblName"
		Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblName.Size = New System.Drawing.Size(117, 17)
		Me.lblName.TabIndex = 19
		Me.lblName.Text = "Name:"
		'
		'lblSpread
		'
		Me.lblSpread.BackColor = System.Drawing.Color.Transparent
		Me.lblSpread.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSpread.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSpread.Location = New System.Drawing.Point(10, 126)
		Me.lblSpread.Name = "lblSpread"
		Me.lblSpread.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSpread.Size = New System.Drawing.Size(117, 17)
		Me.lblSpread.TabIndex = 18
		Me.lblSpread.Text = "Spread Over:"
		'
		'lsvItems
		'
		Me.lsvItems.BackColor = System.Drawing.SystemColors.Window
		Me.lsvItems.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lsvItems.FullRowSelect = True
		Me.lsvItems.HideSelection = False
		Me.lsvItems.Location = New System.Drawing.Point(2, 0)
		Me.lsvItems.Name = "lsvItems"
		Me.lsvItems.Size = New System.Drawing.Size(350, 143)
		Me.lsvItems.TabIndex = 0
		Me.lsvItems.UseCompatibleStateImageBehavior = False
		'
		'frmFees
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(359, 302)
		Me.Controls.Add(Me.fraFee)
		Me.Controls.Add(Me.lsvItems)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmFees"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "Fees"
		Me.fraFee.ResumeLayout(False)
		CType(Me.txtFee, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtSpread, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.txtPeriods, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.cmdTick, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.lblCurrencySymbol, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents txtSpread As System.Windows.Forms.NumericUpDown
	Friend WithEvents txtPeriods As System.Windows.Forms.NumericUpDown
	Friend WithEvents txtFee As System.Windows.Forms.NumericUpDown
#End Region 
End Class
