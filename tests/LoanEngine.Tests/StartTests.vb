' These tests build a new Access database and check its tables, create a first Loan once the
' licence state is reset, and drive the program's whole start. Each test hands its work to
' TestEnvironment.Run, which runs it on one shared UI thread. Parallel runs are turned off because
' the tests share that thread, the registry settings and the licensing globals that NewStart
' resets. The start test sets up its windows' answers with timers before it calls Startup.Main,
' which blocks. It keeps what it sees in locals and asserts on them only after Run returns.
Option Strict Off

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The build and the start: a new database, and the first data object behind the licence check.</summary>
Public Class StartTests
    <Fact>
    Public Sub CreateMDBMakesTheFileWithAllSixteenTables()
        TestEnvironment.Run(Sub()
                                Dim file As String = TestEnvironment.NewDatabase()
                                Assert.True(IO.File.Exists(file))
                                Dim utils As New IADOUtils
                                ' The list holds all sixteen tables, and each name is passed as
                                ' the message so a failure shows which table is missing.
                                For Each table As String In New String() {"Loans", "LoanDefaults", "Installments", "Insurances", "InsuranceDefaults", "Fees", "FeeDefaults", "InterestProfiles", "Interests", "Payments", "Transactions", "StatusCodes", "LoanActivities", "Accounts", "AccountItems", "AccountActivities"}
                                    Assert.True(utils.TableExists(table), table)
                                Next
                            End Sub)
    End Sub

    <Fact>
    Public Sub FirstLoanPassesTheLicenceCheckThroughTryIt()
        TestEnvironment.Run(Sub()
                                ' Clearing the validated and evaluation flags makes the Loan
                                ' constructor run the licence check again. Run's answerer then
                                ' presses cmdTryIt, the default in LicenseButtons.
                                TestEnvironment.NewStart()
                                TestEnvironment.NewDatabase()
                                Dim objLoan As New Loan
                                Assert.NotNull(objLoan)
                            End Sub)
    End Sub

    ''' <summary>
    ''' The program's start as a new user goes through it: the Database dialog with a new file, Yes to
    ''' create it, the licence dialog again on a later start (Try It), then a calculator that takes
    ''' input (it is not left disabled behind the licence dialog), Calculate and Cancel, which ends
    ''' the program.
    ''' </summary>
    <Fact>
    Public Sub StartCreatesTheDatabaseAndOpensAWorkingCalculator()
        TestEnvironment.Retry(Sub()
            Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
            Dim blnEnabled As Boolean
            Dim intRows As Integer
            Dim intTicks As Integer
            TestEnvironment.Run(Sub()
                                    IO.Directory.CreateDirectory(folder)
                                    ' Removing saved settings makes this start behave as a first
                                    ' run, so the Provider value checked later can only come from
                                    ' this run.
                                    If GetAllSettings("Sample", "Settings") IsNot Nothing Then DeleteSetting("Sample")
                                    TestEnvironment.NewStart()
                                    ' Drive only queues the click. It happens once Main's message
                                    ' loop shows the Database dialog and it is ready.
                                    TestEnvironment.Drive("frmDatabase", Sub(f)
                                                                             Dim dlg As Sample.frmDatabase = f
                                                                             dlg.txtServer.Text = folder
                                                                             dlg.txtDatabase.Text = "loans.mdb"
                                                                             dlg.cmdOK.PerformClick()
                                                                         End Sub)
                                    ' A second timer watches for the calculator, which appears
                                    ' only after the Database dialog and licence dialog are
                                    ' answered.
                                    Dim tmr As New Windows.Forms.Timer With {.Interval = 300}
                                    AddHandler tmr.Tick, Sub()
                                                             intTicks += 1
                                                             Dim f As Windows.Forms.Form = Nothing
                                                             For Each shown As Windows.Forms.Form In Windows.Forms.Application.OpenForms
                                                                 If shown.Visible Then f = shown
                                                             Next
                                                             If f Is Nothing Then Exit Sub
                                                             ' After 200 ticks, about a minute, the timer hides
                                                             ' whatever window is in front instead of driving it.
                                                             If intTicks > 200 Then f.Hide() : Exit Sub
                                                             ' A calculator still disabled after 60 ticks, about
                                                             ' 18 seconds, is accepted anyway. That records the
                                                             ' disabled state so the "enabled" assertion fails.
                                                             If TypeOf f Is Sample.frmCalculator AndAlso (f.Enabled OrElse intTicks > 60) Then
                                                                 tmr.Stop()
                                                                 Dim calc As Sample.frmCalculator = f
                                                                 blnEnabled = calc.Enabled
                                                                 If Not blnEnabled Then calc.Hide() : Exit Sub
                                                                 calc.txtAmount.Text = "10000"
                                                                 calc.txtDeposit.Text = "1000"
                                                                 ' Twenty-four periods should give the 24 installment
                                                                 ' rows asserted at the end.
                                                                 calc.txtPeriods.Value = 24
                                                                 calc.txtInterest.Text = "9.5"
                                                                 calc.cmdCalc.PerformClick()
                                                                 ' The row count is read before Cancel, because
                                                                 ' Cancel ends the program.
                                                                 intRows = calc.lsvInstallments.Items.Count
                                                                 calc.cmdCancel.PerformClick()
                                                             End If
                                                         End Sub
                                    tmr.Start()
                                    Sample.Startup.Main()
                                    tmr.Stop()
                                    ' Clearing the default calculator instance gives a retry or a
                                    ' later test a fresh window.
                                    Sample.My.MyProject.Forms.frmCalculator = Nothing
                                End Sub)
            Assert.True(IO.File.Exists(folder & "loans.mdb"), "file")
            Assert.Equal(folder, GetSetting("Sample", "Settings", "Provider", ""))
            Assert.True(blnEnabled, "enabled")
            Assert.Equal(24, intRows)
        End Sub)
    End Sub
End Class
