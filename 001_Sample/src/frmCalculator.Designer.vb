<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculator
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
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalculator))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmdSave = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.txtLoanName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPeriods = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.dteLoanDate = New System.Windows.Forms.DateTimePicker
        Me.cmdInsurances = New System.Windows.Forms.Button
        Me.cmdFees = New System.Windows.Forms.Button
        Me.txtBalloonPeriod = New System.Windows.Forms.NumericUpDown
        Me.cmdCalcBalloon = New System.Windows.Forms.Button
        Me.chkInterestOnly = New System.Windows.Forms.CheckBox
        Me.txtBalloonPayment = New System.Windows.Forms.TextBox
        Me.chkBalloonPayment = New System.Windows.Forms.CheckBox
        Me.txtUpFrontTotal = New System.Windows.Forms.TextBox
        Me.cmdCalcUpFront = New System.Windows.Forms.Button
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.cmdClear = New System.Windows.Forms.Button
        Me.cmdInstallments = New System.Windows.Forms.Button
        Me.txtInterest = New System.Windows.Forms.TextBox
        Me.cmdAmortization = New System.Windows.Forms.Button
        Me.lsvInstallments = New System.Windows.Forms.ListView
        Me._lsvInstallments_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me._lsvInstallments_ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me._lsvInstallments_ColumnHeader_3 = New System.Windows.Forms.ColumnHeader
        Me._lsvInstallments_ColumnHeader_4 = New System.Windows.Forms.ColumnHeader
        Me.txtFinalInstallment = New System.Windows.Forms.TextBox
        Me.txtNormalInstallment = New System.Windows.Forms.TextBox
        Me.txtFirstInstallment = New System.Windows.Forms.TextBox
        Me.txtProfileTotal = New System.Windows.Forms.TextBox
        Me.txtAmountOfCredit = New System.Windows.Forms.TextBox
        Me.txtTotalChargeForCredit = New System.Windows.Forms.TextBox
        Me.txtAPR = New System.Windows.Forms.TextBox
        Me.cmdAPR = New System.Windows.Forms.Button
        Me.txtTotalAmountPayable = New System.Windows.Forms.TextBox
        Me.txtBalance = New System.Windows.Forms.TextBox
        Me.cmdCalc = New System.Windows.Forms.Button
        Me.txtCharges = New System.Windows.Forms.TextBox
        Me.txtDeposit = New System.Windows.Forms.TextBox
        Me.txtAmount = New System.Windows.Forms.TextBox
        Me._Label1_5 = New System.Windows.Forms.Label
        Me.lblBalloonPeriod = New System.Windows.Forms.Label
        Me._Label1_4 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label1_15 = New System.Windows.Forms.Label
        Me._Label1_14 = New System.Windows.Forms.Label
        Me._Label1_13 = New System.Windows.Forms.Label
        Me._Label1_12 = New System.Windows.Forms.Label
        Me.Line1 = New System.Windows.Forms.Label
        Me._Label1_11 = New System.Windows.Forms.Label
        Me._Label1_10 = New System.Windows.Forms.Label
        Me._Label1_9 = New System.Windows.Forms.Label
        Me._Label1_8 = New System.Windows.Forms.Label
        Me._Label1_7 = New System.Windows.Forms.Label
        Me._Label1_6 = New System.Windows.Forms.Label
        Me._Label1_3 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label1_0 = New System.Windows.Forms.Label
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.txtPeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBalloonPeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(596, 534)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(77, 23)
        Me.cmdCancel.TabIndex = 28
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdSave
        '
        Me.cmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.Location = New System.Drawing.Point(513, 534)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSave.Size = New System.Drawing.Size(77, 23)
        Me.cmdSave.TabIndex = 51
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(4, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(669, 526)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.txtLoanName)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtPeriods)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.dteLoanDate)
        Me.TabPage1.Controls.Add(Me.cmdInsurances)
        Me.TabPage1.Controls.Add(Me.cmdFees)
        Me.TabPage1.Controls.Add(Me.txtBalloonPeriod)
        Me.TabPage1.Controls.Add(Me.cmdCalcBalloon)
        Me.TabPage1.Controls.Add(Me.chkInterestOnly)
        Me.TabPage1.Controls.Add(Me.txtBalloonPayment)
        Me.TabPage1.Controls.Add(Me.chkBalloonPayment)
        Me.TabPage1.Controls.Add(Me.txtUpFrontTotal)
        Me.TabPage1.Controls.Add(Me.cmdCalcUpFront)
        Me.TabPage1.Controls.Add(Me.cmdRefresh)
        Me.TabPage1.Controls.Add(Me.cmdClear)
        Me.TabPage1.Controls.Add(Me.cmdInstallments)
        Me.TabPage1.Controls.Add(Me.txtInterest)
        Me.TabPage1.Controls.Add(Me.cmdAmortization)
        Me.TabPage1.Controls.Add(Me.lsvInstallments)
        Me.TabPage1.Controls.Add(Me.txtFinalInstallment)
        Me.TabPage1.Controls.Add(Me.txtNormalInstallment)
        Me.TabPage1.Controls.Add(Me.txtFirstInstallment)
        Me.TabPage1.Controls.Add(Me.txtProfileTotal)
        Me.TabPage1.Controls.Add(Me.txtAmountOfCredit)
        Me.TabPage1.Controls.Add(Me.txtTotalChargeForCredit)
        Me.TabPage1.Controls.Add(Me.txtAPR)
        Me.TabPage1.Controls.Add(Me.cmdAPR)
        Me.TabPage1.Controls.Add(Me.txtTotalAmountPayable)
        Me.TabPage1.Controls.Add(Me.txtBalance)
        Me.TabPage1.Controls.Add(Me.cmdCalc)
        Me.TabPage1.Controls.Add(Me.txtCharges)
        Me.TabPage1.Controls.Add(Me.txtDeposit)
        Me.TabPage1.Controls.Add(Me.txtAmount)
        Me.TabPage1.Controls.Add(Me._Label1_5)
        Me.TabPage1.Controls.Add(Me.lblBalloonPeriod)
        Me.TabPage1.Controls.Add(Me._Label1_4)
        Me.TabPage1.Controls.Add(Me._Label1_1)
        Me.TabPage1.Controls.Add(Me._Label1_15)
        Me.TabPage1.Controls.Add(Me._Label1_14)
        Me.TabPage1.Controls.Add(Me._Label1_13)
        Me.TabPage1.Controls.Add(Me._Label1_12)
        Me.TabPage1.Controls.Add(Me.Line1)
        Me.TabPage1.Controls.Add(Me._Label1_11)
        Me.TabPage1.Controls.Add(Me._Label1_10)
        Me.TabPage1.Controls.Add(Me._Label1_9)
        Me.TabPage1.Controls.Add(Me._Label1_8)
        Me.TabPage1.Controls.Add(Me._Label1_7)
        Me.TabPage1.Controls.Add(Me._Label1_6)
        Me.TabPage1.Controls.Add(Me._Label1_3)
        Me.TabPage1.Controls.Add(Me._Label1_2)
        Me.TabPage1.Controls.Add(Me._Label1_0)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(661, 500)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Loan Details"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtLoanName
        '
        Me.txtLoanName.AcceptsReturn = True
        Me.txtLoanName.BackColor = System.Drawing.SystemColors.Window
        Me.txtLoanName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLoanName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLoanName.Location = New System.Drawing.Point(319, 13)
        Me.txtLoanName.MaxLength = 0
        Me.txtLoanName.Name = "txtLoanName"
        Me.txtLoanName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLoanName.Size = New System.Drawing.Size(144, 20)
        Me.txtLoanName.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(231, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(83, 17)
        Me.Label3.TabIndex = 106
        Me.Label3.Text = "Loan Name:"
        '
        'txtPeriods
        '
        Me.txtPeriods.Location = New System.Drawing.Point(122, 167)
        Me.txtPeriods.Name = "txtPeriods"
        Me.txtPeriods.Size = New System.Drawing.Size(103, 20)
        Me.txtPeriods.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(6, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(107, 17)
        Me.Label2.TabIndex = 103
        Me.Label2.Text = "Loan Date"
        '
        'dteLoanDate
        '
        Me.dteLoanDate.Location = New System.Drawing.Point(121, 12)
        Me.dteLoanDate.Name = "dteLoanDate"
        Me.dteLoanDate.Size = New System.Drawing.Size(104, 20)
        Me.dteLoanDate.TabIndex = 1
        '
        'cmdInsurances
        '
        Me.cmdInsurances.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInsurances.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInsurances.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInsurances.Location = New System.Drawing.Point(373, 366)
        Me.cmdInsurances.Name = "cmdInsurances"
        Me.cmdInsurances.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInsurances.Size = New System.Drawing.Size(134, 23)
        Me.cmdInsurances.TabIndex = 101
        Me.cmdInsurances.Text = "Insurances"
        Me.cmdInsurances.UseVisualStyleBackColor = False
        '
        'cmdFees
        '
        Me.cmdFees.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFees.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFees.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFees.Location = New System.Drawing.Point(233, 366)
        Me.cmdFees.Name = "cmdFees"
        Me.cmdFees.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFees.Size = New System.Drawing.Size(134, 23)
        Me.cmdFees.TabIndex = 100
        Me.cmdFees.Text = "Fees"
        Me.cmdFees.UseVisualStyleBackColor = False
        '
        'txtBalloonPeriod
        '
        Me.txtBalloonPeriod.Location = New System.Drawing.Point(122, 192)
        Me.txtBalloonPeriod.Name = "txtBalloonPeriod"
        Me.txtBalloonPeriod.Size = New System.Drawing.Size(103, 20)
        Me.txtBalloonPeriod.TabIndex = 10
        '
        'cmdCalcBalloon
        '
        Me.cmdCalcBalloon.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalcBalloon.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalcBalloon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalcBalloon.Image = CType(resources.GetObject("cmdCalcBalloon.Image"), System.Drawing.Image)
        Me.cmdCalcBalloon.Location = New System.Drawing.Point(197, 217)
        Me.cmdCalcBalloon.Name = "cmdCalcBalloon"
        Me.cmdCalcBalloon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalcBalloon.Size = New System.Drawing.Size(28, 21)
        Me.cmdCalcBalloon.TabIndex = 12
        Me.cmdCalcBalloon.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalcBalloon.UseVisualStyleBackColor = False
        '
        'chkInterestOnly
        '
        Me.chkInterestOnly.BackColor = System.Drawing.SystemColors.Control
        Me.chkInterestOnly.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkInterestOnly.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkInterestOnly.Location = New System.Drawing.Point(233, 422)
        Me.chkInterestOnly.Name = "chkInterestOnly"
        Me.chkInterestOnly.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkInterestOnly.Size = New System.Drawing.Size(200, 17)
        Me.chkInterestOnly.TabIndex = 72
        Me.chkInterestOnly.Text = "Interest Only Installments"
        Me.chkInterestOnly.UseVisualStyleBackColor = False
        '
        'txtBalloonPayment
        '
        Me.txtBalloonPayment.AcceptsReturn = True
        Me.txtBalloonPayment.BackColor = System.Drawing.SystemColors.Window
        Me.txtBalloonPayment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBalloonPayment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBalloonPayment.Location = New System.Drawing.Point(121, 217)
        Me.txtBalloonPayment.MaxLength = 0
        Me.txtBalloonPayment.Name = "txtBalloonPayment"
        Me.txtBalloonPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBalloonPayment.Size = New System.Drawing.Size(74, 20)
        Me.txtBalloonPayment.TabIndex = 11
        '
        'chkBalloonPayment
        '
        Me.chkBalloonPayment.BackColor = System.Drawing.SystemColors.Control
        Me.chkBalloonPayment.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkBalloonPayment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkBalloonPayment.Location = New System.Drawing.Point(9, 192)
        Me.chkBalloonPayment.Name = "chkBalloonPayment"
        Me.chkBalloonPayment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkBalloonPayment.Size = New System.Drawing.Size(14, 14)
        Me.chkBalloonPayment.TabIndex = 61
        Me.chkBalloonPayment.UseVisualStyleBackColor = False
        '
        'txtUpFrontTotal
        '
        Me.txtUpFrontTotal.AcceptsReturn = True
        Me.txtUpFrontTotal.BackColor = System.Drawing.SystemColors.Window
        Me.txtUpFrontTotal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUpFrontTotal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUpFrontTotal.Location = New System.Drawing.Point(121, 91)
        Me.txtUpFrontTotal.MaxLength = 0
        Me.txtUpFrontTotal.Name = "txtUpFrontTotal"
        Me.txtUpFrontTotal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUpFrontTotal.Size = New System.Drawing.Size(74, 20)
        Me.txtUpFrontTotal.TabIndex = 5
        '
        'cmdCalcUpFront
        '
        Me.cmdCalcUpFront.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalcUpFront.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalcUpFront.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalcUpFront.Image = CType(resources.GetObject("cmdCalcUpFront.Image"), System.Drawing.Image)
        Me.cmdCalcUpFront.Location = New System.Drawing.Point(197, 91)
        Me.cmdCalcUpFront.Name = "cmdCalcUpFront"
        Me.cmdCalcUpFront.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalcUpFront.Size = New System.Drawing.Size(28, 21)
        Me.cmdCalcUpFront.TabIndex = 6
        Me.cmdCalcUpFront.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdCalcUpFront.UseVisualStyleBackColor = False
        '
        'cmdRefresh
        '
        Me.cmdRefresh.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRefresh.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRefresh.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRefresh.Location = New System.Drawing.Point(575, 337)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRefresh.Size = New System.Drawing.Size(77, 23)
        Me.cmdRefresh.TabIndex = 79
        Me.cmdRefresh.Text = "Refresh"
        Me.cmdRefresh.UseVisualStyleBackColor = False
        '
        'cmdClear
        '
        Me.cmdClear.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClear.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClear.Location = New System.Drawing.Point(5, 337)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClear.Size = New System.Drawing.Size(219, 23)
        Me.cmdClear.TabIndex = 16
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = False
        '
        'cmdInstallments
        '
        Me.cmdInstallments.BackColor = System.Drawing.SystemColors.Control
        Me.cmdInstallments.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdInstallments.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdInstallments.Location = New System.Drawing.Point(374, 337)
        Me.cmdInstallments.Name = "cmdInstallments"
        Me.cmdInstallments.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdInstallments.Size = New System.Drawing.Size(134, 23)
        Me.cmdInstallments.TabIndex = 78
        Me.cmdInstallments.Text = "Installments"
        Me.cmdInstallments.UseVisualStyleBackColor = False
        '
        'txtInterest
        '
        Me.txtInterest.AcceptsReturn = True
        Me.txtInterest.BackColor = System.Drawing.SystemColors.Window
        Me.txtInterest.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInterest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInterest.Location = New System.Drawing.Point(121, 117)
        Me.txtInterest.MaxLength = 0
        Me.txtInterest.Name = "txtInterest"
        Me.txtInterest.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtInterest.Size = New System.Drawing.Size(103, 20)
        Me.txtInterest.TabIndex = 7
        '
        'cmdAmortization
        '
        Me.cmdAmortization.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAmortization.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAmortization.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAmortization.Location = New System.Drawing.Point(234, 337)
        Me.cmdAmortization.Name = "cmdAmortization"
        Me.cmdAmortization.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAmortization.Size = New System.Drawing.Size(134, 23)
        Me.cmdAmortization.TabIndex = 77
        Me.cmdAmortization.Text = "Amortization"
        Me.cmdAmortization.UseVisualStyleBackColor = False
        '
        'lsvInstallments
        '
        Me.lsvInstallments.BackColor = System.Drawing.SystemColors.Window
        Me.lsvInstallments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lsvInstallments_ColumnHeader_1, Me._lsvInstallments_ColumnHeader_2, Me._lsvInstallments_ColumnHeader_3, Me._lsvInstallments_ColumnHeader_4})
        Me.lsvInstallments.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lsvInstallments.FullRowSelect = True
        Me.lsvInstallments.HideSelection = False
        Me.lsvInstallments.Location = New System.Drawing.Point(234, 39)
        Me.lsvInstallments.Name = "lsvInstallments"
        Me.lsvInstallments.Size = New System.Drawing.Size(418, 293)
        Me.lsvInstallments.TabIndex = 93
        Me.lsvInstallments.UseCompatibleStateImageBehavior = False
        Me.lsvInstallments.View = System.Windows.Forms.View.Details
        '
        '_lsvInstallments_ColumnHeader_1
        '
        Me._lsvInstallments_ColumnHeader_1.Text = "Period"
        Me._lsvInstallments_ColumnHeader_1.Width = 100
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
        'txtFinalInstallment
        '
        Me.txtFinalInstallment.AcceptsReturn = True
        Me.txtFinalInstallment.BackColor = System.Drawing.SystemColors.Control
        Me.txtFinalInstallment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFinalInstallment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFinalInstallment.Location = New System.Drawing.Point(549, 450)
        Me.txtFinalInstallment.MaxLength = 0
        Me.txtFinalInstallment.Name = "txtFinalInstallment"
        Me.txtFinalInstallment.ReadOnly = True
        Me.txtFinalInstallment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFinalInstallment.Size = New System.Drawing.Size(103, 20)
        Me.txtFinalInstallment.TabIndex = 76
        '
        'txtNormalInstallment
        '
        Me.txtNormalInstallment.AcceptsReturn = True
        Me.txtNormalInstallment.BackColor = System.Drawing.SystemColors.Control
        Me.txtNormalInstallment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtNormalInstallment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtNormalInstallment.Location = New System.Drawing.Point(342, 450)
        Me.txtNormalInstallment.MaxLength = 0
        Me.txtNormalInstallment.Name = "txtNormalInstallment"
        Me.txtNormalInstallment.ReadOnly = True
        Me.txtNormalInstallment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtNormalInstallment.Size = New System.Drawing.Size(103, 20)
        Me.txtNormalInstallment.TabIndex = 75
        '
        'txtFirstInstallment
        '
        Me.txtFirstInstallment.AcceptsReturn = True
        Me.txtFirstInstallment.BackColor = System.Drawing.SystemColors.Control
        Me.txtFirstInstallment.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFirstInstallment.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirstInstallment.Location = New System.Drawing.Point(119, 450)
        Me.txtFirstInstallment.MaxLength = 0
        Me.txtFirstInstallment.Name = "txtFirstInstallment"
        Me.txtFirstInstallment.ReadOnly = True
        Me.txtFirstInstallment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFirstInstallment.Size = New System.Drawing.Size(103, 20)
        Me.txtFirstInstallment.TabIndex = 74
        '
        'txtProfileTotal
        '
        Me.txtProfileTotal.AcceptsReturn = True
        Me.txtProfileTotal.BackColor = System.Drawing.SystemColors.Control
        Me.txtProfileTotal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtProfileTotal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProfileTotal.Location = New System.Drawing.Point(549, 422)
        Me.txtProfileTotal.MaxLength = 0
        Me.txtProfileTotal.Name = "txtProfileTotal"
        Me.txtProfileTotal.ReadOnly = True
        Me.txtProfileTotal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProfileTotal.Size = New System.Drawing.Size(103, 20)
        Me.txtProfileTotal.TabIndex = 73
        '
        'txtAmountOfCredit
        '
        Me.txtAmountOfCredit.AcceptsReturn = True
        Me.txtAmountOfCredit.BackColor = System.Drawing.SystemColors.Control
        Me.txtAmountOfCredit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAmountOfCredit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAmountOfCredit.Location = New System.Drawing.Point(121, 255)
        Me.txtAmountOfCredit.MaxLength = 0
        Me.txtAmountOfCredit.Name = "txtAmountOfCredit"
        Me.txtAmountOfCredit.ReadOnly = True
        Me.txtAmountOfCredit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAmountOfCredit.Size = New System.Drawing.Size(103, 20)
        Me.txtAmountOfCredit.TabIndex = 13
        Me.txtAmountOfCredit.TabStop = False
        '
        'txtTotalChargeForCredit
        '
        Me.txtTotalChargeForCredit.AcceptsReturn = True
        Me.txtTotalChargeForCredit.BackColor = System.Drawing.SystemColors.Control
        Me.txtTotalChargeForCredit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTotalChargeForCredit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTotalChargeForCredit.Location = New System.Drawing.Point(121, 283)
        Me.txtTotalChargeForCredit.MaxLength = 0
        Me.txtTotalChargeForCredit.Name = "txtTotalChargeForCredit"
        Me.txtTotalChargeForCredit.ReadOnly = True
        Me.txtTotalChargeForCredit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTotalChargeForCredit.Size = New System.Drawing.Size(103, 20)
        Me.txtTotalChargeForCredit.TabIndex = 14
        Me.txtTotalChargeForCredit.TabStop = False
        '
        'txtAPR
        '
        Me.txtAPR.AcceptsReturn = True
        Me.txtAPR.BackColor = System.Drawing.SystemColors.Control
        Me.txtAPR.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAPR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAPR.Location = New System.Drawing.Point(177, 423)
        Me.txtAPR.MaxLength = 0
        Me.txtAPR.Name = "txtAPR"
        Me.txtAPR.ReadOnly = True
        Me.txtAPR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAPR.Size = New System.Drawing.Size(45, 20)
        Me.txtAPR.TabIndex = 20
        '
        'cmdAPR
        '
        Me.cmdAPR.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAPR.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAPR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAPR.Location = New System.Drawing.Point(5, 421)
        Me.cmdAPR.Name = "cmdAPR"
        Me.cmdAPR.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAPR.Size = New System.Drawing.Size(69, 21)
        Me.cmdAPR.TabIndex = 19
        Me.cmdAPR.Text = "APR"
        Me.cmdAPR.UseVisualStyleBackColor = False
        '
        'txtTotalAmountPayable
        '
        Me.txtTotalAmountPayable.AcceptsReturn = True
        Me.txtTotalAmountPayable.BackColor = System.Drawing.SystemColors.Control
        Me.txtTotalAmountPayable.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTotalAmountPayable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTotalAmountPayable.Location = New System.Drawing.Point(119, 393)
        Me.txtTotalAmountPayable.MaxLength = 0
        Me.txtTotalAmountPayable.Name = "txtTotalAmountPayable"
        Me.txtTotalAmountPayable.ReadOnly = True
        Me.txtTotalAmountPayable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTotalAmountPayable.Size = New System.Drawing.Size(103, 20)
        Me.txtTotalAmountPayable.TabIndex = 18
        '
        'txtBalance
        '
        Me.txtBalance.AcceptsReturn = True
        Me.txtBalance.BackColor = System.Drawing.SystemColors.Control
        Me.txtBalance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtBalance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtBalance.Location = New System.Drawing.Point(119, 363)
        Me.txtBalance.MaxLength = 0
        Me.txtBalance.Name = "txtBalance"
        Me.txtBalance.ReadOnly = True
        Me.txtBalance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtBalance.Size = New System.Drawing.Size(103, 20)
        Me.txtBalance.TabIndex = 17
        '
        'cmdCalc
        '
        Me.cmdCalc.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCalc.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCalc.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCalc.Location = New System.Drawing.Point(5, 309)
        Me.cmdCalc.Name = "cmdCalc"
        Me.cmdCalc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCalc.Size = New System.Drawing.Size(219, 23)
        Me.cmdCalc.TabIndex = 15
        Me.cmdCalc.Text = "Calculate"
        Me.cmdCalc.UseVisualStyleBackColor = False
        '
        'txtCharges
        '
        Me.txtCharges.AcceptsReturn = True
        Me.txtCharges.BackColor = System.Drawing.SystemColors.Window
        Me.txtCharges.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCharges.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCharges.Location = New System.Drawing.Point(121, 141)
        Me.txtCharges.MaxLength = 0
        Me.txtCharges.Name = "txtCharges"
        Me.txtCharges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCharges.Size = New System.Drawing.Size(103, 20)
        Me.txtCharges.TabIndex = 8
        '
        'txtDeposit
        '
        Me.txtDeposit.AcceptsReturn = True
        Me.txtDeposit.BackColor = System.Drawing.SystemColors.Window
        Me.txtDeposit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDeposit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDeposit.Location = New System.Drawing.Point(121, 65)
        Me.txtDeposit.MaxLength = 0
        Me.txtDeposit.Name = "txtDeposit"
        Me.txtDeposit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDeposit.Size = New System.Drawing.Size(103, 20)
        Me.txtDeposit.TabIndex = 4
        '
        'txtAmount
        '
        Me.txtAmount.AcceptsReturn = True
        Me.txtAmount.BackColor = System.Drawing.SystemColors.Window
        Me.txtAmount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAmount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAmount.Location = New System.Drawing.Point(121, 39)
        Me.txtAmount.MaxLength = 0
        Me.txtAmount.Name = "txtAmount"
        Me.txtAmount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAmount.Size = New System.Drawing.Size(103, 20)
        Me.txtAmount.TabIndex = 3
        '
        '_Label1_5
        '
        Me._Label1_5.BackColor = System.Drawing.Color.Transparent
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_5.Location = New System.Drawing.Point(5, 221)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(117, 25)
        Me._Label1_5.TabIndex = 97
        Me._Label1_5.Text = "Balloon Amount"
        '
        'lblBalloonPeriod
        '
        Me.lblBalloonPeriod.BackColor = System.Drawing.Color.Transparent
        Me.lblBalloonPeriod.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblBalloonPeriod.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBalloonPeriod.Location = New System.Drawing.Point(23, 189)
        Me.lblBalloonPeriod.Name = "lblBalloonPeriod"
        Me.lblBalloonPeriod.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblBalloonPeriod.Size = New System.Drawing.Size(91, 27)
        Me.lblBalloonPeriod.TabIndex = 96
        Me.lblBalloonPeriod.Text = "Balloon After Period"
        '
        '_Label1_4
        '
        Me._Label1_4.BackColor = System.Drawing.Color.Transparent
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_4.Location = New System.Drawing.Point(5, 93)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(110, 17)
        Me._Label1_4.TabIndex = 95
        Me._Label1_4.Text = "Up Front Payment"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.Color.Transparent
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(5, 119)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(116, 17)
        Me._Label1_1.TabIndex = 94
        Me._Label1_1.Text = "Annual Interest %"
        '
        '_Label1_15
        '
        Me._Label1_15.BackColor = System.Drawing.Color.Transparent
        Me._Label1_15.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_15.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_15.Location = New System.Drawing.Point(451, 452)
        Me._Label1_15.Name = "_Label1_15"
        Me._Label1_15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_15.Size = New System.Drawing.Size(93, 17)
        Me._Label1_15.TabIndex = 92
        Me._Label1_15.Text = "Final Installment"
        Me._Label1_15.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        '_Label1_14
        '
        Me._Label1_14.BackColor = System.Drawing.Color.Transparent
        Me._Label1_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_14.Location = New System.Drawing.Point(230, 452)
        Me._Label1_14.Name = "_Label1_14"
        Me._Label1_14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_14.Size = New System.Drawing.Size(115, 17)
        Me._Label1_14.TabIndex = 91
        Me._Label1_14.Text = "Normal Installment"
        '
        '_Label1_13
        '
        Me._Label1_13.BackColor = System.Drawing.Color.Transparent
        Me._Label1_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_13.Location = New System.Drawing.Point(5, 452)
        Me._Label1_13.Name = "_Label1_13"
        Me._Label1_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_13.Size = New System.Drawing.Size(90, 17)
        Me._Label1_13.TabIndex = 90
        Me._Label1_13.Text = "First Installment"
        '
        '_Label1_12
        '
        Me._Label1_12.BackColor = System.Drawing.Color.Transparent
        Me._Label1_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_12.Location = New System.Drawing.Point(441, 424)
        Me._Label1_12.Name = "_Label1_12"
        Me._Label1_12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_12.Size = New System.Drawing.Size(103, 17)
        Me._Label1_12.TabIndex = 89
        Me._Label1_12.Text = "Total Installments"
        Me._Label1_12.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Line1
        '
        Me.Line1.BackColor = System.Drawing.SystemColors.WindowText
        Me.Line1.Location = New System.Drawing.Point(4, 247)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(220, 1)
        Me.Line1.TabIndex = 98
        '
        '_Label1_11
        '
        Me._Label1_11.BackColor = System.Drawing.Color.Transparent
        Me._Label1_11.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_11.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_11.Location = New System.Drawing.Point(5, 257)
        Me._Label1_11.Name = "_Label1_11"
        Me._Label1_11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_11.Size = New System.Drawing.Size(117, 17)
        Me._Label1_11.TabIndex = 88
        Me._Label1_11.Text = "Amount Of Credit"
        '
        '_Label1_10
        '
        Me._Label1_10.BackColor = System.Drawing.Color.Transparent
        Me._Label1_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_10.Location = New System.Drawing.Point(5, 281)
        Me._Label1_10.Name = "_Label1_10"
        Me._Label1_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_10.Size = New System.Drawing.Size(91, 25)
        Me._Label1_10.TabIndex = 87
        Me._Label1_10.Text = "Total Charge For Credit"
        '
        '_Label1_9
        '
        Me._Label1_9.BackColor = System.Drawing.Color.Transparent
        Me._Label1_9.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_9.Location = New System.Drawing.Point(102, 423)
        Me._Label1_9.Name = "_Label1_9"
        Me._Label1_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_9.Size = New System.Drawing.Size(51, 17)
        Me._Label1_9.TabIndex = 86
        Me._Label1_9.Text = "APR %"
        '
        '_Label1_8
        '
        Me._Label1_8.BackColor = System.Drawing.Color.Transparent
        Me._Label1_8.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_8.Location = New System.Drawing.Point(5, 365)
        Me._Label1_8.Name = "_Label1_8"
        Me._Label1_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_8.Size = New System.Drawing.Size(83, 17)
        Me._Label1_8.TabIndex = 85
        Me._Label1_8.Text = "Balance"
        '
        '_Label1_7
        '
        Me._Label1_7.BackColor = System.Drawing.Color.Transparent
        Me._Label1_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_7.Location = New System.Drawing.Point(5, 389)
        Me._Label1_7.Name = "_Label1_7"
        Me._Label1_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_7.Size = New System.Drawing.Size(89, 27)
        Me._Label1_7.TabIndex = 84
        Me._Label1_7.Text = "Total Amount Payable"
        '
        '_Label1_6
        '
        Me._Label1_6.BackColor = System.Drawing.Color.Transparent
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_6.Location = New System.Drawing.Point(5, 165)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(107, 25)
        Me._Label1_6.TabIndex = 83
        Me._Label1_6.Text = "Period [Months]"
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.Color.Transparent
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_3.Location = New System.Drawing.Point(5, 143)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(107, 17)
        Me._Label1_3.TabIndex = 82
        Me._Label1_3.Text = "Charges"
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.Color.Transparent
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(5, 67)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(107, 17)
        Me._Label1_2.TabIndex = 81
        Me._Label1_2.Text = "Deposit"
        '
        '_Label1_0
        '
        Me._Label1_0.BackColor = System.Drawing.Color.Transparent
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_0.Location = New System.Drawing.Point(5, 41)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(107, 17)
        Me._Label1_0.TabIndex = 80
        Me._Label1_0.Text = "Loan Amount"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'frmCalculator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(679, 569)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalculator"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Loan Calculator"
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.txtPeriods, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBalloonPeriod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents cmdSave As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents txtPeriods As System.Windows.Forms.NumericUpDown
	Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dteLoanDate As System.Windows.Forms.DateTimePicker
	Public WithEvents cmdInsurances As System.Windows.Forms.Button
	Public WithEvents cmdFees As System.Windows.Forms.Button
	Friend WithEvents txtBalloonPeriod As System.Windows.Forms.NumericUpDown
	Public WithEvents cmdCalcBalloon As System.Windows.Forms.Button
	Public WithEvents chkInterestOnly As System.Windows.Forms.CheckBox
	Public WithEvents txtBalloonPayment As System.Windows.Forms.TextBox
	Public WithEvents chkBalloonPayment As System.Windows.Forms.CheckBox
	Public WithEvents txtUpFrontTotal As System.Windows.Forms.TextBox
	Public WithEvents cmdCalcUpFront As System.Windows.Forms.Button
	Public WithEvents cmdRefresh As System.Windows.Forms.Button
	Public WithEvents cmdClear As System.Windows.Forms.Button
	Public WithEvents cmdInstallments As System.Windows.Forms.Button
	Public WithEvents txtInterest As System.Windows.Forms.TextBox
	Public WithEvents cmdAmortization As System.Windows.Forms.Button
	Public WithEvents lsvInstallments As System.Windows.Forms.ListView
    Public WithEvents _lsvInstallments_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lsvInstallments_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lsvInstallments_ColumnHeader_3 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lsvInstallments_ColumnHeader_4 As System.Windows.Forms.ColumnHeader
    Public WithEvents txtFinalInstallment As System.Windows.Forms.TextBox
    Public WithEvents txtNormalInstallment As System.Windows.Forms.TextBox
    Public WithEvents txtFirstInstallment As System.Windows.Forms.TextBox
    Public WithEvents txtProfileTotal As System.Windows.Forms.TextBox
	Public WithEvents txtAmountOfCredit As System.Windows.Forms.TextBox
	Public WithEvents txtTotalChargeForCredit As System.Windows.Forms.TextBox
	Public WithEvents txtAPR As System.Windows.Forms.TextBox
	Public WithEvents cmdAPR As System.Windows.Forms.Button
	Public WithEvents txtTotalAmountPayable As System.Windows.Forms.TextBox
	Public WithEvents txtBalance As System.Windows.Forms.TextBox
    Public WithEvents cmdCalc As System.Windows.Forms.Button
    Public WithEvents txtCharges As System.Windows.Forms.TextBox
    Public WithEvents txtDeposit As System.Windows.Forms.TextBox
    Public WithEvents txtAmount As System.Windows.Forms.TextBox
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents lblBalloonPeriod As System.Windows.Forms.Label
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _Label1_15 As System.Windows.Forms.Label
    Public WithEvents _Label1_14 As System.Windows.Forms.Label
    Public WithEvents _Label1_13 As System.Windows.Forms.Label
    Public WithEvents _Label1_12 As System.Windows.Forms.Label
    Public WithEvents Line1 As System.Windows.Forms.Label
    Public WithEvents _Label1_11 As System.Windows.Forms.Label
    Public WithEvents _Label1_10 As System.Windows.Forms.Label
    Public WithEvents _Label1_9 As System.Windows.Forms.Label
    Public WithEvents _Label1_8 As System.Windows.Forms.Label
    Public WithEvents _Label1_7 As System.Windows.Forms.Label
    Public WithEvents _Label1_6 As System.Windows.Forms.Label
    Public WithEvents _Label1_3 As System.Windows.Forms.Label
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
	Public WithEvents txtLoanName As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
#End Region
End Class
