Option Strict Off
Option Explicit On
Imports LoanEngineNET
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Moves loan terms between the form's controls and a Loan object and shows the results. Load
''' creates the Loan and sets its rounding, then the first Activated event loads the loan for LoanID
''' and fills the schedule list and result fields. SetData copies the controls into TheLoan;
''' Calculate then works out charges and installments, and LoadProfile redraws the list and calls
''' PopulateData, which recalculates and writes every field back. The fees, insurances, amortization
''' and custom installments windows are all handed this same TheLoan object. Save stores the loan,
''' keeps the ID it returns and hides the form; Cancel sets Cancelled and hides it.
''' </summary>
Friend Class frmCalculator
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set in Load and cleared on the first Activated, so LoadData runs once, after the form is
    ''' first shown, not on every reactivation.
    ''' </summary>
    Dim mblnFormLoad As Boolean
    ''' <summary>
    ''' Set to True only by Cancel and never reset here, so a caller reading it after the form hides
    ''' can tell Cancel from Save.
    ''' </summary>
    Public Cancelled As Boolean
    Public TheLoan As Loan
    ''' <summary>
    ''' Zero until SaveData copies back TheLoan.LoanID; the same value is passed to LoadLoan and
    ''' SaveLoan.
    ''' </summary>
    Public LoanID As Integer = 0

    ''' <summary>
    ''' Refresh calls this too, so the fields are rebuilt from what LoadLoan returns rather than
    ''' from the controls.
    ''' </summary>
    Private Sub LoadData()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        TheLoan.LoadLoan(LoanID)
        LoadProfile()
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub
    ''' <summary>
    ''' Val reads only the leading number and gives 0 for blank or non-numeric text, e.g. "1,500"
    ''' gives 1 because Val stops at the comma. Interest method, monthly collection and two decimal
    ''' places are fixed here on every call, replacing whatever a loaded loan held.
    ''' </summary>
    Private Sub SetData()

        'FROM UI TO OBJECT

        TheLoan.Name = Trim(txtLoanName.Text)
        TheLoan.LoanDate = dteLoanDate.Value
        ' The first installment is dated on the loan date itself.
        TheLoan.FirstInstallmentDate = dteLoanDate.Value
        TheLoan.Amount = Val(txtAmount.Text)
        TheLoan.Deposit = Val(txtDeposit.Text)
        TheLoan.UpFrontTotal = Val(txtUpFrontTotal.Text)
        ' Only a ticked box sets Balloon.
        TheLoan.Balloon = IIf(chkBalloonPayment.CheckState = CheckState.Checked, True, False)
        TheLoan.BalloonPeriod = Val(txtBalloonPeriod.Text)
        TheLoan.BalloonAmount = Val(txtBalloonPayment.Text)
        TheLoan.InterestOnly = IIf(chkInterestOnly.CheckState = CheckState.Checked, True, False)
        TheLoan.InterestRate = Val(txtInterest.Text)
        TheLoan.InterestMethod = Loan.InterestMethodEnum.Yearly_Interest
        TheLoan.Periods = Val(txtPeriods.Text)
        TheLoan.Collection = Loan.PeriodEnum.Monthly_Period
        TheLoan.DecimalPlaces = 2


    End Sub
    ''' <summary>
    ''' When Amount is 0 it is replaced by the sum of the installments, and Calculate runs again
    ''' before any field is read, so the fields always show freshly calculated values.
    ''' </summary>
    Private Sub PopulateData()

        'FROM OBJECT TO UI

        If TheLoan.Amount = 0 Then TheLoan.Amount = (TheLoan.CalcTotalInstallments(Nothing))
        TheLoan.DecimalPlaces = 2
        TheLoan.Calculate()
        txtLoanName.Text = TheLoan.Name
        txtPeriods.Value = TheLoan.Periods
        txtAmount.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.Amount), True)
        txtDeposit.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.Deposit), True)
        txtUpFrontTotal.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.UpFrontTotal), True)
        chkInterestOnly.CheckState = IIf(TheLoan.InterestOnly = True, CheckState.Checked, CheckState.Unchecked)
        txtInterest.Text = TheLoan.InterestRate
        chkBalloonPayment.CheckState = IIf(TheLoan.Balloon = True, CheckState.Checked, CheckState.Unchecked)
        txtBalloonPayment.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.BalloonAmount), True)
        txtBalloonPeriod.Text = TheLoan.BalloonPeriod
        txtCharges.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.InterestCharges), True)
        txtBalance.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.BalancePayable), True)
        txtTotalChargeForCredit.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.TotalChargeForCredit), True)
        txtAmountOfCredit.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.AmountOfCredit), True)
        txtTotalAmountPayable.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.TotalAmountPayable), True)
        txtProfileTotal.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.CalcTotalInstallments(Nothing)), True)
        ' "00.0" pads to two whole digits and one decimal, e.g. 7.456 shows as "07.5".
        txtAPR.Text = VB6.Format(TheLoan.CalcAPR(), "00.0")
        txtFirstInstallment.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.FirstInstallment), True)
        txtFinalInstallment.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.FinalInstallment), True)
        txtNormalInstallment.Text = TheLoan.FormatCurrencyOutput(CDec(TheLoan.NormalInstallment), True)

    End Sub
    ''' <summary>
    ''' Rebuilds the list from BuildTotalInstallments, one row per installment with period, amount,
    ''' due date and name, then ends with PopulateData so the totals match the list.
    ''' </summary>
    Public Sub LoadProfile()

        Dim coll As Installments = New Installments
        Dim item As Installment
        Dim Limit As Short
        Dim lst As ListViewItem

        lsvInstallments.Items.Clear()
        Limit = 1
        coll = TheLoan.BuildTotalInstallments()
        For Each item In coll
            ' An item created from text has exactly one subitem, so the Insert branches below are
            ' the ones that run for new rows.
            lst = lsvInstallments.Items.Add(item.Period)
            lst.Tag = CStr(item.Period)
            If lst.SubItems.Count > 1 Then
                lst.SubItems(1).Text = TheLoan.FormatCurrencyOutput(CDec(item.Amount), False)
            Else
                lst.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, TheLoan.FormatCurrencyOutput(CDec(item.Amount), False)))
            End If
            If lst.SubItems.Count > 2 Then
                lst.SubItems(2).Text = VB6.Format(item.DueDate, "Short Date")
            Else
                lst.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, VB6.Format(item.DueDate, "Short Date")))
            End If
            If lst.SubItems.Count > 3 Then
                lst.SubItems(3).Text = item.Name
            Else
                lst.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, item.Name))
            End If
        Next
        PopulateData()

    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cancelled = True
        Me.Hide()
    End Sub
    Private Sub frmCalculator_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If mblnFormLoad = True Then
            mblnFormLoad = False
            LoadData()
        End If

    End Sub
    Private Sub frmCalculator_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' TheLoan must exist before Activated calls LoadData, which is why it is created here and
        ' not there.
        mblnFormLoad = True
        TheLoan = New Loan
        Initialise()

    End Sub
    Private Sub Initialise()

        TheLoan.DecimalPlaces = 2
        TheLoan.APRRounding = 2
        TheLoan.InstallmentRounding = Loan.InstallmentRoundingMethodEnum.Round_To_Last
        'end loading object
    End Sub
    Private Sub frmCalculator_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub
    Private Sub cmdCalc_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalc.Click

        Dim Fee As Fee = New Fee
        Dim Insurance As Insurance = New Insurance

        ' A blank or zero amount or period count stops the calculation silently, leaving the old
        ' results on screen.
        If Val(txtAmount.Text) = 0 Then
            Exit Sub
        End If

        If Val(txtPeriods.Text) = 0 Then
            Exit Sub
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' This must come first so the interest charges and Calculate below use the values now in
        ' the controls.
        SetData() 'first save the parameters to the object

        TheLoan.InterestCharges = TheLoan.CalcTotalInterestCharges

        TheLoan.Calculate() 'perform the sum

        ' Installments are built only after Calculate, and LoadProfile then reads them back into
        ' the list.
        TheLoan.CalculateInstallments()
        'fill up his list of installments and display the fields
        'which are bound to this object
        LoadProfile()
        Windows.Forms.Cursor.Current = Cursors.Default

    End Sub
    Private Sub cmdClear_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ' Any error is skipped and the next line runs, so clearing always reaches the focus call.
        On Error Resume Next
        TheLoan.Reset()
        txtAmount.Text = ""
        txtDeposit.Text = ""
        txtUpFrontTotal.Text = ""
        txtDeposit.Text = ""
        txtBalloonPeriod.Text = ""
        txtBalloonPayment.Text = ""
        chkBalloonPayment.CheckState = CheckState.Unchecked
        txtPeriods.Text = ""
        txtInterest.Text = ""
        txtCharges.Text = ""
        txtBalance.Text = ""
        txtTotalChargeForCredit.Text = ""
        txtAmountOfCredit.Text = ""
        txtTotalAmountPayable.Text = ""
        txtProfileTotal.Text = ""
        txtAPR.Text = ""
        txtFirstInstallment.Text = ""
        txtFinalInstallment.Text = ""
        txtNormalInstallment.Text = ""
        lsvInstallments.Items.Clear()
        txtAmount.Focus()
    End Sub
    Private Sub cmdAmortization_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAmortization.Click

        ' SetData is not called first, so the window sees TheLoan as of the last calculation or
        ' load.
        frmAmortization.Loan = TheLoan
        frmAmortization.Show()

    End Sub
    Private Sub cmdInstallments_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstallments.Click
        ' Pushes the current inputs first so the custom installments window works from what is on
        ' screen.
        SetData() 'first save the parameters to the object
        frmCustomInstallments.Loan = TheLoan
        frmCustomInstallments.Show()

    End Sub
    Private Sub cmdAPR_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAPR.Click
        Dim APR As Single
        ' Uses the stored loan values, not the controls; a result of 0 shows no message.
        APR = TheLoan.CalcAPR
        If APR = 0 Then
            Exit Sub
        End If
        MsgBox("The APR is " & APR, MsgBoxStyle.Information, My.Application.Info.ProductName)
    End Sub
    Private Sub cmdCalcUpFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalcUpFront.Click

        Dim Installments As Double
        On Error Resume Next
        ' A cancelled or empty input box gives an empty string, which Val turns into 0.
        Installments = Val(InputBox("Please Enter the Number of Installments you wish to Calculate the Up Front Amount from?", "Up Front Installments"))
        txtUpFrontTotal.Text = TheLoan.CalcUpFrontTotal(Installments)
        ' Runs the full calculation so the new up-front total flows into every field and the
        ' schedule.
        cmdCalc_Click_1(cmdCalc, New System.EventArgs())

    End Sub
    Private Sub cmdCalcBalloon_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalcBalloon.Click

        ' Uses the period shown in the box; no recalculation follows, so Calculate must be pressed
        ' to apply it.
        txtBalloonPayment.Text = TheLoan.CalcBalloonAmount(Val(txtBalloonPeriod.Text))

    End Sub
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        LoadData()

    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        SaveData()
        Me.Hide()

    End Sub
    Private Sub cmdInsurances_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsurances.Click

        frmInsurances.Loan = TheLoan
        ' Modal, so any changes made in that window are in TheLoan before the next line runs;
        ' nothing is recalculated here.
        frmInsurances.ShowDialog()
        frmInsurances.Close()

    End Sub
    Private Sub cmdFees_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFees.Click

        frmFees.Loan = TheLoan
        ' Same pattern as insurances: fees are edited on the shared TheLoan and the results wait
        ' for the next Calculate.
        frmFees.ShowDialog()
        frmFees.Close()

    End Sub
    Private Sub SaveData()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        SetData()
        TheLoan.SaveLoan(LoanID, False)
        ' Keeps the ID from the save, so later saves and Refresh use the stored loan.
        LoanID = TheLoan.LoanID
        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub
End Class
