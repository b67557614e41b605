' Drives the Loan Calculator end to end through its own controls. RunCalculator writes the
' registry settings the Database dialog reads, queues actions by window name with
' TestEnvironment.Drive, and starts the program with Startup.Main, which returns once the last
' calculator step has ended the program. Steps copy what they see into locals, and the assertions
' run on those copies after Main returns. Most cases enter the same loan, 10000 with 1000 down
' over 24 months at 9.5%, so its 413.23 normal installment is a fixed point the other cases
' compare against. ItemsWindowChangesTheLoan runs one script for both the Fees and the Insurances
' windows.
Option Strict Off
Imports System.Windows.Forms
Imports Sample

''' <summary>
''' The Loan Calculator's buttons, each from the program's start (Sub Main) on a new database,
''' driven through the windows' own controls.
''' </summary>
Public Class CalculatorTests
    ''' <summary>
    ''' Starts the program on a new Access database (OK in the Database dialog) and runs Steps on
    ''' the calculator; the last step ends the program (Cancel or Save). The next start gets a new
    ''' calculator window, as a new run of the program would.
    ''' </summary>
    Private Sub RunCalculator(ByVal ParamArray Steps() As Action(Of frmCalculator))
        ' Each call makes a new database, so no loan, fee or default left by another case is seen.
        RunCalculator(TestEnvironment.NewDatabase(), Steps)
    End Sub

    ''' <summary>The same on the Access database strFile, as a later start of the program.</summary>
    Private Sub RunCalculator(ByVal strFile As String, ByVal ParamArray Steps() As Action(Of frmCalculator))
        ' These four settings are what the Database dialog starts with: Access mode, no connection
        ' string, the folder of strFile with a trailing separator as Provider (/tmp/x/a.mdb gives
        ' /tmp/x/) and the file name as DatabaseName, so clicking OK opens strFile.
        SaveSetting("Sample", "Settings", "SQL Database", "0")
        SaveSetting("Sample", "Settings", "Use Connection String", "0")
        SaveSetting("Sample", "Settings", "Provider", IO.Path.GetDirectoryName(strFile) & IO.Path.DirectorySeparatorChar)
        SaveSetting("Sample", "Settings", "DatabaseName", IO.Path.GetFileName(strFile))
        ' Actions are queued before Main is called, because Main only returns when the program has
        ' ended.
        TestEnvironment.Drive("frmDatabase", Sub(f) CType(f, frmDatabase).cmdOK.PerformClick())
        ' Each calculator step is wrapped as an Action(Of Form); handing the Form on to an
        ' Action(Of frmCalculator) relies on Option Strict Off for the narrowing conversion.
        TestEnvironment.Drive("frmCalculator", Steps.Select(Function(stp) New Action(Of Form)(Sub(f) stp(f))).ToArray())
        Startup.Main()
        ' Setting the default instance to Nothing drops the form used by this run, so the next
        ' Startup.Main builds its calculator anew.
        Sample.My.MyProject.Forms.frmCalculator = Nothing
    End Sub

    ''' <summary>
    ''' Fills the four inputs Calculate reads; Periods goes into a NumericUpDown, so it is a number,
    ''' while the others are text as typed.
    ''' </summary>
    Private Shared Sub Enter(ByVal frm As frmCalculator, ByVal Amount As String, ByVal Deposit As String, ByVal Periods As Integer, ByVal Rate As String)
        frm.txtAmount.Text = Amount
        frm.txtDeposit.Text = Deposit
        frm.txtPeriods.Value = Periods
        frm.txtInterest.Text = Rate
    End Sub

    ''' <summary>
    ''' Searches child controls at every depth and takes the first one with that Name; a name that
    ''' matches nothing throws on the (0) index rather than giving Nothing.
    ''' </summary>
    Private Shared Function Find(ByVal f As Form, ByVal Name As String) As Control
        Return f.Controls.Find(Name, True)(0)
    End Function

    <Fact>
    Public Sub CalculateFillsTheScheduleAndEveryResult()
        TestEnvironment.Retry(Sub()
            Dim intRows As Integer
            Dim strResults As String = ""
            TestEnvironment.Run(Sub() RunCalculator(Sub(frm)
                                                        Enter(frm, "10000", "1000", 24, "9.5")
                                                        frm.cmdCalc.PerformClick()
                                                        intRows = frm.lsvInstallments.Items.Count
                                                        ' The ten results are joined in this order so one
                                                        ' assertion checks them all: charges, balance,
                                                        ' charge for credit, amount of credit, total
                                                        ' payable, profile total, APR, then first, normal
                                                        ' and final installment.
                                                        strResults = String.Join("|", frm.txtCharges.Text, frm.txtBalance.Text, frm.txtTotalChargeForCredit.Text, frm.txtAmountOfCredit.Text, frm.txtTotalAmountPayable.Text, frm.txtProfileTotal.Text, frm.txtAPR.Text, frm.txtFirstInstallment.Text, frm.txtNormalInstallment.Text, frm.txtFinalInstallment.Text)
                                                        frm.cmdCancel.PerformClick()
                                                    End Sub))
            ' The figures agree with each other: 23 × 413.23 + 413.24 = 9917.53, the balance,
            ' which is the 9000 credit plus the 917.53 charge; 24 × 413.23 would give 9917.52, one
            ' cent short.
            Assert.Equal(24, intRows)
            ' 9000 over 24 months at 9.5% a year: 413.23 a month, the last one taking the rounding. The
            ' total payable is the credit, the 1000 deposit and the charge for credit: 10917.53.
            Assert.Equal("917.53|9917.53|917.53|9000.00|10917.53|9917.53|09.9|413.23|413.23|413.24", strResults)
        End Sub)
    End Sub

    <Fact>
    Public Sub BlankAmountLeavesTheOldResultsAndClearEmptiesThem()
        TestEnvironment.Retry(Sub()
            Dim strNormal As String = ""
            Dim strAfterBlank As String = Nothing
            Dim intRows As Integer = -1
            TestEnvironment.Run(Sub() RunCalculator(Sub(frm)
                                                        ' With a zero deposit the whole 10000 is the credit.
                                                        Enter(frm, "10000", "0", 12, "10")
                                                        frm.cmdCalc.PerformClick()
                                                        strNormal = frm.txtNormalInstallment.Text
                                                        ' Blanking the amount and calculating again leaves
                                                        ' every result as it was, which strAfterBlank shows;
                                                        ' it does not clear the form.
                                                        frm.txtAmount.Text = ""
                                                        frm.cmdCalc.PerformClick()
                                                        strAfterBlank = frm.txtNormalInstallment.Text
                                                        frm.cmdClear.PerformClick()
                                                        ' The row count and the installment text length are
                                                        ' summed, so the single check for 0 holds only when
                                                        ' Clear has emptied both the schedule and the
                                                        ' installment box.
                                                        intRows = frm.lsvInstallments.Items.Count + frm.txtNormalInstallment.Text.Length
                                                        frm.cmdCancel.PerformClick()
                                                    End Sub))
            Assert.NotEqual("", strNormal)
            Assert.Equal(strNormal, strAfterBlank)
            Assert.Equal(0, intRows)
        End Sub)
    End Sub

    <Fact>
    Public Sub AprShowsItsMessage()
        TestEnvironment.Retry(Sub()
            TestEnvironment.Run(Sub() RunCalculator(Sub(frm)
                                                        Enter(frm, "10000", "1000", 24, "9.5")
                                                        frm.cmdCalc.PerformClick()
                                                        frm.cmdAPR.PerformClick()
                                                    End Sub,
                                                    Sub(frm) frm.cmdCancel.PerformClick()))
            ' The message is looked for in TestEnvironment.Messages; 9.9 matches the 09.9 the APR
            ' box shows for the same loan in CalculateFillsTheScheduleAndEveryResult.
            Assert.Contains(TestEnvironment.Messages, Function(m) m.StartsWith("The APR is 9.9"))
        End Sub)
    End Sub

    <Fact>
    Public Sub UpFrontTotalFromTheInputBoxIsCalculatedIn()
        TestEnvironment.Retry(Sub()
            Dim strUpFront As String = ""
            Dim strNormal As String = ""
            ' Typed is set before the run so that the up-front input box receives 2, the number of
            ' installments paid up front.
            TestEnvironment.Typed = "2"
            TestEnvironment.Run(Sub() RunCalculator(Sub(frm)
                                                        Enter(frm, "10000", "1000", 24, "9.5")
                                                        frm.cmdCalc.PerformClick()
                                                        frm.cmdCalcUpFront.PerformClick()
                                                        strUpFront = frm.txtUpFrontTotal.Text
                                                        strNormal = frm.txtNormalInstallment.Text
                                                        frm.cmdCancel.PerformClick()
                                                    End Sub))
            ' Two of the new normal installments are paid up front.
            Assert.InRange(Val(strUpFront) - 2 * Val(strNormal), -0.05, 0.05)
            ' 413.23 is this loan's normal installment with nothing paid up front, so after two
            ' are paid in advance the remaining ones are expected to be lower.
            Assert.True(Val(strNormal) < 413.23, strNormal)
        End Sub)
    End Sub

    <Fact>
    Public Sub BalloonAmountIsGivenForThePeriodShown()
        TestEnvironment.Retry(Sub()
            Dim strBalloon As String = ""
            Dim intRows As Integer
            TestEnvironment.Run(Sub() RunCalculator(Sub(frm)
                                                        Enter(frm, "10000", "1000", 24, "9.5")
                                                        frm.cmdCalc.PerformClick()
                                                        ' The balloon needs the box ticked and a period
                                                        ' before cmdCalcBalloon; the second Calculate then
                                                        ' rebuilds the schedule with the balloon in it.
                                                        frm.chkBalloonPayment.CheckState = CheckState.Checked
                                                        frm.txtBalloonPeriod.Text = "12"
                                                        frm.cmdCalcBalloon.PerformClick()
                                                        strBalloon = frm.txtBalloonPayment.Text
                                                        frm.cmdCalc.PerformClick()
                                                        intRows = frm.lsvInstallments.Items.Count
                                                        frm.cmdCancel.PerformClick()
                                                    End Sub))
            Assert.True(Val(strBalloon) > 4000 AndAlso Val(strBalloon) < 5000, strBalloon)
            ' With the balloon at period 12 the schedule shows 13 rows, one more than the 12
            ' periods.
            Assert.Equal(13, intRows)
        End Sub)
    End Sub

    <Fact>
    Public Sub AmortizationWindowHasOneRowAPeriod()
        TestEnvironment.Retry(Sub()
            Dim lstRows As New List(Of String)
            Dim blnInFront As Boolean
            TestEnvironment.Run(Sub()
                                    ' The amortization window's script is queued before
                                    ' RunCalculator, because the window opens from inside the
                                    ' calculator's first step and must already have its actions
                                    ' waiting.
                                    TestEnvironment.Drive("frmAmortization", Sub(f)
                                                                                 ' ActiveForm is read first, before anything else can
                                                                                 ' take the focus, to check the window came up in
                                                                                 ' front of the calculator.
                                                                                 blnInFront = Form.ActiveForm Is f
                                                                                 Dim lsv As ListView = Find(f, "lsvItems")
                                                                                 ' Mono may not raise the first Activated, which fills the window.
                                                                                 If lsv.Items.Count = 0 Then CType(f, frmAmortization).LoadInstallments()
                                                                                 For Each itm As ListViewItem In lsv.Items
                                                                                     ' Each row becomes its subitem texts joined by |,
                                                                                     ' the period number first, so the checks below can
                                                                                     ' match plain text.
                                                                                     lstRows.Add(String.Join("|", itm.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
                                                                                 Next
                                                                                 ' Closing the window hands control back to the
                                                                                 ' calculator, whose second step then cancels.
                                                                                 f.Close()
                                                                             End Sub)
                                    RunCalculator(Sub(frm)
                                                      Enter(frm, "10000", "1000", 24, "9.5")
                                                      frm.cmdCalc.PerformClick()
                                                      frm.cmdAmortization.PerformClick()
                                                  End Sub,
                                                  Sub(frm) frm.cmdCancel.PerformClick())
                                End Sub)
            Assert.True(blnInFront, "in front")
            Assert.Equal(24, lstRows.Count)
            ' Row one starts with period number 1 and carries the 413.23 normal installment.
            Assert.StartsWith("1|", lstRows(0))
            Assert.Contains("413.23", lstRows(0))
        End Sub)
    End Sub

    <Fact>
    Public Sub CustomInstallmentsAreAddedToTheCalculatorsList()
        TestEnvironment.Retry(Sub()
            Dim strBefore As String = ""
            Dim strAfter As String = ""
            Dim blnInFront As Boolean
            TestEnvironment.Run(Sub()
                                    ' As with the amortization window, this script is queued
                                    ' before the calculator opens it: a 500 named Bonus from
                                    ' period 6 for 2 installments.
                                    TestEnvironment.Drive("frmCustomInstallments", Sub(f)
                                                                       blnInFront = Form.ActiveForm Is f
                                                                       Find(f, "txtName").Text = "Bonus"
                                                                       Find(f, "txtAmount").Text = "500"
                                                                       CType(Find(f, "txtStart"), NumericUpDown).Value = 6
                                                                       CType(Find(f, "txtNumberOfInstallment"), NumericUpDown).Value = 2
                                                                       CType(Find(f, "cmdOK"), Button).PerformClick()
                                                                   End Sub)
                                    RunCalculator(Sub(frm)
                                                      Enter(frm, "10000", "1000", 24, "9.5")
                                                      frm.cmdCalc.PerformClick()
                                                      ' Items(5) is the sixth row, period 6, the first one
                                                      ' the Bonus reaches; before it is added the row
                                                      ' holds the plain 413.23.
                                                      strBefore = frm.lsvInstallments.Items(5).SubItems(1).Text
                                                      frm.cmdInstallments.PerformClick()
                                                  End Sub,
                                                  Sub(frm)
                                                      ' This second step runs with the calculator back
                                                      ' after OK and reads the same row again.
                                                      strAfter = frm.lsvInstallments.Items(5).SubItems(1).Text
                                                      frm.cmdCancel.PerformClick()
                                                  End Sub)
                                End Sub)
            ' Periods 6 and 7 each take the 500 on top of the normal installment.
            Assert.True(blnInFront, "in front")
            Assert.Equal("413.23", strBefore)
            ' 413.23 + 500 = 913.23, compared to 2 decimal places.
            Assert.Equal(Val(strBefore) + 500, Val(strAfter), 2)
        End Sub)
    End Sub

    ''' <summary>
    ''' The Fees or Insurances window from the calculator's button: a stored default (SaveDefault)
    ''' picked and added, a zero amount not added, the list reloaded, an edit; the next Calculate
    ''' includes it; then it is deleted.
    ''' </summary>
    Private Sub ItemsWindowChangesTheLoan(ByVal WindowName As String, ByVal AmountBox As String, ByVal Button As String, ByVal SaveDefault As Action)
        Dim intRows As Integer
        Dim strPicked As String = ""
        Dim intRowsAfterDelete As Integer = -1
        Dim strCharge As String = ""
        Dim curBefore, curWith, curAfter, curItems As Decimal
        ' The window's actions are given to Drive in order: the first clicks Add; the second
        ' picks, adds, turns away a zero amount, edits and closes; the third deletes the row; the
        ' fourth counts what is left and closes.
        Dim lstWindow As New List(Of Action(Of Form))
        lstWindow.Add(Sub(f) CType(Find(f, "cmdAdd"), Button).PerformClick())
        lstWindow.Add(Sub(f)
                          ' Index 0 is the default SaveDefault stored, the only one in a new
                          ' database, so confirming with _cmdTick_1 adds Admin at 100, paid with
                          ' the last installment.
                          CType(Find(f, "cboItem"), ComboBox).SelectedIndex = 0
                          CType(Find(f, "_cmdTick_1"), Button).PerformClick()
                          With CType(Find(f, "lsvItems"), ListView).Items(0)
                              strPicked = .Text & "|" & .SubItems(1).Text & "|" & .SubItems(2).Text
                          End With
                          CType(Find(f, "cmdAdd"), Button).PerformClick()
                          ' A second entry with amount 0 is confirmed and then dismissed with
                          ' _cmdTick_0; intRows of 1 below shows it was not added.
                          CType(Find(f, AmountBox), NumericUpDown).Value = 0
                          CType(Find(f, "_cmdTick_1"), Button).PerformClick()
                          CType(Find(f, "_cmdTick_0"), Button).PerformClick()
                          Dim lsv As ListView = Find(f, "lsvItems")
                          intRows = lsv.Items.Count
                          ' Row 0 is both selected and focused before Edit, as a click on it would
                          ' leave it.
                          lsv.Items(0).Selected = True
                          lsv.FocusedItem = lsv.Items(0)
                          CType(Find(f, "cmdEdit"), Button).PerformClick()
                          CType(Find(f, AmountBox), NumericUpDown).Value = 150
                          ' Tabbing through the default's name while editing keeps the new amount.
                          Find(f, "cboItem").Focus()
                          Find(f, AmountBox).Focus()
                          CType(Find(f, "_cmdTick_1"), Button).PerformClick()
                          ' The row is read after the edit, so the expected 150.00 shows the new
                          ' amount was kept.
                          strCharge = lsv.Items(0).SubItems(1).Text
                          CType(Find(f, "cmdClose"), Button).PerformClick()
                      End Sub)
        lstWindow.Add(Sub(f)
                          Dim lsv As ListView = Find(f, "lsvItems")
                          lsv.Items(0).Selected = True
                          lsv.FocusedItem = lsv.Items(0)
                          ' The window is open again from the calculator's second step; cmdMinus
                          ' removes its single row.
                          CType(Find(f, "cmdMinus"), Button).PerformClick()
                      End Sub)
        lstWindow.Add(Sub(f)
                          ' This fourth action runs after the delete, so the list is expected to
                          ' be empty.
                          intRowsAfterDelete = CType(Find(f, "lsvItems"), ListView).Items.Count
                          CType(Find(f, "cmdClose"), Button).PerformClick()
                      End Sub)
        TestEnvironment.Drive(WindowName, lstWindow.ToArray())
        RunCalculator(Sub(frm)
                          Enter(frm, "10000", "1000", 24, "9.5")
                          frm.cmdCalc.PerformClick()
                          ' curBefore is the charge for credit with no fees or insurances, the
                          ' base the later totals are compared to.
                          curBefore = frm.TheLoan.TotalChargeForCredit
                          ' The default is stored only now, after the Database dialog has opened
                          ' the new database, and before the window opens, so its name list
                          ' includes it.
                          SaveDefault()
                          CType(Find(frm, Button), Button).PerformClick()
                      End Sub,
                      Sub(frm)
                          frm.cmdCalc.PerformClick()
                          curWith = frm.TheLoan.TotalChargeForCredit
                          ' Each run adds only one kind of item, so fees plus insurances is just
                          ' the edited 150.
                          curItems = frm.TheLoan.TotalFees + frm.TheLoan.TotalInsurances
                          ' Clicking the same button again reopens the window for the delete step.
                          CType(Find(frm, Button), Button).PerformClick()
                      End Sub,
                      Sub(frm)
                          frm.cmdCalc.PerformClick()
                          curAfter = frm.TheLoan.TotalChargeForCredit
                          frm.cmdCancel.PerformClick()
                      End Sub)
        Assert.Equal("Admin|100.00|Last Installment", strPicked)
        Assert.Equal(1, intRows)
        Assert.Equal("150.00", strCharge)
        Assert.Equal(150D, curItems)
        Assert.True(curWith >= curBefore + 150D, curWith.ToString())
        Assert.Equal(0, intRowsAfterDelete)
        ' With the item deleted, the third Calculate is expected to give back exactly the charge
        ' from before it was added.
        Assert.Equal(curBefore, curAfter)
    End Sub

    <Fact>
    Public Sub FeesWindowPicksAddsEditsAndDeletesFees()
        TestEnvironment.Retry(Sub()
            TestEnvironment.Run(Sub() ItemsWindowChangesTheLoan("frmFees", "txtFee", "cmdFees", Sub()
                                                                                                   ' Name, charge and PaidWhen are the values strPicked
                                                                                                   ' must show: Admin, 100.00, Last Installment.
                                                                                                   Dim objDefault As New FeeDefault With {.Name = "Admin", .Charge = 100, .PaidWhen = Loan.PaidWhenEnum.Last_Installment}
                                                                                                   objDefault.Update()
                                                                                               End Sub))
        End Sub)
    End Sub

    <Fact>
    Public Sub InsurancesWindowPicksAddsEditsAndDeletesPremiums()
        TestEnvironment.Retry(Sub()
            TestEnvironment.Run(Sub() ItemsWindowChangesTheLoan("frmInsurances", "txtInsurance", "cmdInsurances", Sub()
                                                                                                                 ' Premium takes the place of the fee's Charge, and
                                                                                                                 ' the same Admin|100.00|Last Installment row is
                                                                                                                 ' expected.
                                                                                                                 Dim objDefault As New InsuranceDefault With {.Name = "Admin", .Premium = 100, .PaidWhen = Loan.PaidWhenEnum.Last_Installment}
                                                                                                                 objDefault.Update()
                                                                                                             End Sub))
        End Sub)
    End Sub

    <Fact>
    Public Sub SaveKeepsTheLoanIDAndRefreshReadsItBack()
        TestEnvironment.Retry(Sub()
            Dim intLoanID As Integer
            Dim strName As String = ""
            Dim intRows As Integer
            Dim strFile As String = ""
            ' The database is made once and its path kept, so both starts below open the same
            ' file.
            TestEnvironment.Run(Sub() strFile = TestEnvironment.NewDatabase())
            TestEnvironment.Run(Sub() RunCalculator(strFile, Sub(frm)
                                                        Enter(frm, "10000", "1000", 24, "9.5")
                                                        frm.txtLoanName.Text = "Car"
                                                        frm.cmdCalc.PerformClick()
                                                        frm.cmdSave.PerformClick()
                                                        ' LoanID is read after Save, by which point the
                                                        ' stored loan has its ID.
                                                        intLoanID = frm.LoanID
                                                    End Sub))
            Assert.NotEqual(0, intLoanID)
            ' The stored row is matched by ID and name together, so a count of 1 means that exact
            ' loan was written.
            TestEnvironment.Run(Sub() Assert.Equal(1, New IADOUtils().GetRecordCount("Loans", "LoanID = " & intLoanID & " AND Name = 'Car'")))
            ' Save ends the program; a caller that hands the calculator a stored loan's ID gets it back by Refresh.
            TestEnvironment.Run(Sub() RunCalculator(strFile, Sub(frm)
                                                        ' Setting LoanID before Refresh is how a caller
                                                        ' picks a stored loan; Refresh then loads its name
                                                        ' and its schedule.
                                                        frm.LoanID = intLoanID
                                                        frm.cmdRefresh.PerformClick()
                                                        strName = frm.txtLoanName.Text
                                                        intRows = frm.lsvInstallments.Items.Count
                                                        frm.cmdCancel.PerformClick()
                                                    End Sub))
            Assert.Equal("Car", strName)
            Assert.Equal(24, intRows)
        End Sub)
    End Sub

End Class
