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
                                For Each table As String In New String() {"Loans", "LoanDefaults", "Installments", "Insurances", "InsuranceDefaults", "Fees", "FeeDefaults", "InterestProfiles", "Interests", "Payments", "Transactions", "StatusCodes", "LoanActivities", "Accounts", "AccountItems", "AccountActivities"}
                                    Assert.True(utils.TableExists(table), table)
                                Next
                            End Sub)
    End Sub

    <Fact>
    Public Sub FirstLoanPassesTheLicenceCheckThroughTryIt()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim objLoan As New Loan
                                Assert.NotNull(objLoan)
                            End Sub)
    End Sub
End Class
