<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomInstallments
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblPaidWhen As System.Windows.Forms.Label
    Public WithEvents lblAmount As System.Windows.Forms.Label
    Public WithEvents lblName As System.Windows.Forms.Label
    Public WithEvents _lblCurrencySymbol_1 As System.Windows.Forms.Label
    Public WithEvents lblPeriods As System.Windows.Forms.Label
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents txtAmount As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents _lsvInstallments_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lsvInstallments_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lsvInstallments_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lsvInstallments_ColumnHeader_4 As System.Windows.Forms.ColumnHeader
    Public WithEvents lsvInstallments As System.Windows.Forms.ListView
    Public WithEvents lblCurrencySymbol As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomInstallments))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SSTab1 = New System.Windows.Forms.TabControl
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
        Me.lblPaidWhen = New System.Windows.Forms.Label
        Me.lblAmount = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me._lblCurrencySymbol_1 = New System.Windows.Forms.Label
        Me.lblPeriods = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtAmount = New System.Windows.Forms.TextBox
        Me.lsvInstallments = New System.Windows.Forms.ListView
        Me._lsvInstallments_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._lsvInstallments_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me._lsvInstallments_ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
        Me._lsvInstallments_ColumnHeader_4 = New System.Windows.Forms.ColumnHeader
        Me.lblCurrencySymbol = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.txtStart = New System.Windows.Forms.NumericUpDown
        Me.txtNumberOfInstallment = New System.Windows.Forms.NumericUpDown
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        CType(Me.lblCurrencySymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNumberOfInstallment, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(380, 408)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(77, 23)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(296, 408)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(77, 23)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(2, 242)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(455, 161)
        Me.SSTab1.TabIndex = 9
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.txtNumberOfInstallment)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtStart)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblPaidWhen)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblAmount)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblName)
        Me._SSTab1_TabPage0.Controls.Add(Me._lblCurrencySymbol_1)
        Me._SSTab1_TabPage0.Controls.Add(Me.lblPeriods)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtName)
        Me._SSTab1_TabPage0.Controls.Add(Me.txtAmount)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(447, 135)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Details"
        '
        'lblPaidWhen
        '
        Me.lblPaidWhen.BackColor = System.Drawing.Color.Transparent
        Me.lblPaidWhen.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPaidWhen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPaidWhen.Location = New System.Drawing.Point(10, 86)
        Me.lblPaidWhen.Name = "lblPaidWhen"
        Me.lblPaidWhen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPaidWhen.Size = New System.Drawing.Size(117, 17)
        Me.lblPaidWhen.TabIndex = 10
        Me.lblPaidWhen.Text = "Start Period?"
        '
        'lblAmount
        '
        Me.lblAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblAmount.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAmount.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAmount.Location = New System.Drawing.Point(10, 60)
        Me.lblAmount.Name = "lblAmount"
        Me.lblAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAmount.Size = New System.Drawing.Size(107, 17)
        Me.lblAmount.TabIndex = 11
        Me.lblAmount.Text = "Amount"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblName.Location = New System.Drawing.Point(10, 34)
        Me.lblName.Name = "lblName"
        Me.lblName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblName.Size = New System.Drawing.Size(117, 17)
        Me.lblName.TabIndex = 12
        Me.lblName.Text = "Name"
        '
        '_lblCurrencySymbol_1
        '
        Me._lblCurrencySymbol_1.BackColor = System.Drawing.Color.Transparent
        Me._lblCurrencySymbol_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblCurrencySymbol_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCurrencySymbol.SetIndex(Me._lblCurrencySymbol_1, CType(1, Short))
        Me._lblCurrencySymbol_1.Location = New System.Drawing.Point(120, 60)
        Me._lblCurrencySymbol_1.Name = "_lblCurrencySymbol_1"
        Me._lblCurrencySymbol_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblCurrencySymbol_1.Size = New System.Drawing.Size(17, 17)
        Me._lblCurrencySymbol_1.TabIndex = 13
        Me._lblCurrencySymbol_1.Text = "$"
        Me._lblCurrencySymbol_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPeriods
        '
        Me.lblPeriods.BackColor = System.Drawing.Color.Transparent
        Me.lblPeriods.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPeriods.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPeriods.Location = New System.Drawing.Point(10, 114)
        Me.lblPeriods.Name = "lblPeriods"
        Me.lblPeriods.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPeriods.Size = New System.Drawing.Size(117, 27)
        Me.lblPeriods.TabIndex = 14
        Me.lblPeriods.Text = "Number of Periods:"
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Location = New System.Drawing.Point(136, 30)
        Me.txtName.MaxLength = 0
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(167, 21)
        Me.txtName.TabIndex = 1
        '
        'txtAmount
        '
        Me.txtAmount.AcceptsReturn = True
        Me.txtAmount.BackColor = System.Drawing.SystemColors.Window
        Me.txtAmount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAmount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAmount.Location = New System.Drawing.Point(136, 56)
        Me.txtAmount.MaxLength = 0
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAmount.Size = New System.Drawing.Size(167, 21)
        Me.txtAmount.TabIndex = 2
        '
        'lsvInstallments
        '
        Me.lsvInstallments.BackColor = System.Drawing.SystemColors.Window
        Me.lsvInstallments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lsvInstallments_ColumnHeader_1, Me._lsvInstallments_ColumnHeader_2, Me._lsvInstallments_ColumnHeader_3, Me._lsvInstallments_ColumnHeader_4})
        Me.lsvInstallments.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsvInstallments.FullRowSelect = True
        Me.lsvInstallments.HideSelection = False
        Me.lsvInstallments.Location = New System.Drawing.Point(4, 4)
        Me.lsvInstallments.Name = "lsvInstallments"
        Me.lsvInstallments.Size = New System.Drawing.Size(453, 235)
        Me.lsvInstallments.TabIndex = 0
        Me.lsvInstallments.UseCompatibleStateImageBehavior = False
        Me.lsvInstallments.View = System.Windows.Forms.View.Details
        '
        '_lsvInstallments_ColumnHeader_1
        '
        Me._lsvInstallments_ColumnHeader_1.Text = "Installment Number"
        Me._lsvInstallments_ColumnHeader_1.Width = 170
        '
        '_lsvInstallments_ColumnHeader_2
        '
        Me._lsvInstallments_ColumnHeader_2.Text = "Amount"
        Me._lsvInstallments_ColumnHeader_2.Width = 170
        '
        '_lsvInstallments_ColumnHeader_3
        '
        Me._lsvInstallments_ColumnHeader_3.Text = "Date"
        Me._lsvInstallments_ColumnHeader_3.Width = 170
        '
        '_lsvInstallments_ColumnHeader_4
        '
        Me._lsvInstallments_ColumnHeader_4.Text = "Name"
        Me._lsvInstallments_ColumnHeader_4.Width = 170
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(136, 84)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(97, 20)
        Me.txtStart.TabIndex = 15
        '
        'txtNumberOfInstallment
        '
        Me.txtNumberOfInstallment.Location = New System.Drawing.Point(136, 110)
        Me.txtNumberOfInstallment.Name = "txtNumberOfInstallment"
        Me.txtNumberOfInstallment.Size = New System.Drawing.Size(97, 20)
        Me.txtNumberOfInstallment.TabIndex = 16
        '
        'frmCustomInstallments
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(461, 435)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.lsvInstallments)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCustomInstallments"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Custom Installments"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        CType(Me.lblCurrencySymbol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNumberOfInstallment, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtNumberOfInstallment As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtStart As System.Windows.Forms.NumericUpDown
End Class
