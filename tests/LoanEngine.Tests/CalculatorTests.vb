Option Strict Off
Imports System.Windows.Forms
Imports Sample

''' <summary>The Loan Calculator's buttons, driven through the form's own controls.</summary>
Public Class CalculatorTests
    ''' <summary>Shows a new calculator on a new database and lets its first Activated load it.</summary>
    Private Function OpenCalculator() As frmCalculator
        TestEnvironment.NewDatabase()
        Dim objFirst As New Loan
        Dim frm As New frmCalculator
        frm.Show()
        frm.Activate()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Next
        Return frm
    End Function

    Private Sub Enter(ByVal frm As frmCalculator, ByVal Amount As String, ByVal Deposit As String, ByVal Periods As Integer, ByVal Rate As String)
        frm.txtAmount.Text = Amount
        frm.txtDeposit.Text = Deposit
        frm.txtPeriods.Value = Periods
        frm.txtInterest.Text = Rate
    End Sub

    <Fact>
    Public Sub CalculateFillsTheScheduleAndEveryResult()
        TestEnvironment.Run(Sub()
                                Dim frm As frmCalculator = OpenCalculator()
                                Enter(frm, "10000", "1000", 24, "9.5")
                                frm.cmdCalc.PerformClick()
                                Assert.Equal(24, frm.lsvInstallments.Items.Count)
                                Assert.NotEqual("", frm.txtNormalInstallment.Text)
                                Assert.NotEqual("", frm.txtAPR.Text)
                                frm.Close()
                            End Sub)
    End Sub

    <Fact>
    Public Sub BlankAmountLeavesTheOldResultsAndClearEmptiesThem()
        TestEnvironment.Run(Sub()
                                Dim frm As frmCalculator = OpenCalculator()
                                Enter(frm, "10000", "0", 12, "10")
                                frm.cmdCalc.PerformClick()
                                Dim strNormal As String = frm.txtNormalInstallment.Text
                                frm.txtAmount.Text = ""
                                frm.cmdCalc.PerformClick()
                                Assert.Equal(strNormal, frm.txtNormalInstallment.Text)
                                frm.cmdClear.PerformClick()
                                Assert.Equal("", frm.txtNormalInstallment.Text)
                                Assert.Equal(0, frm.lsvInstallments.Items.Count)
                                frm.Close()
                            End Sub)
    End Sub

    <Fact>
    Public Sub SaveKeepsTheLoanIDAndRefreshReadsItBack()
        TestEnvironment.Run(Sub()
                                Dim frm As frmCalculator = OpenCalculator()
                                Enter(frm, "10000", "1000", 24, "9.5")
                                frm.txtLoanName.Text = "Car"
                                frm.cmdCalc.PerformClick()
                                frm.cmdSave.PerformClick()
                                Assert.NotEqual(0, frm.LoanID)
                                Assert.Equal(1, New IADOUtils().GetRecordCount("Loans", "LoanID = " & frm.LoanID))
                                frm.cmdClear.PerformClick()
                                frm.cmdRefresh.PerformClick()
                                Assert.Equal("Car", frm.txtLoanName.Text)
                                Assert.Equal(24, frm.lsvInstallments.Items.Count)
                                frm.Close()
                            End Sub)
    End Sub

End Class
