Option Strict Off

''' <summary>
''' The library's stored records for a caller: connect through IDBServer (a new Access database),
''' then the entities and collections.
''' </summary>
Public Class PersistenceTests
    Private Shared Function Count(ByVal Table As String, ByVal Where As String) As Integer
        Return New IADOUtils().GetRecordCount(Table, Where)
    End Function

    ''' <summary>A step-one status code, and a calculated loan with a fee, a premium, custom installments, payments and a transaction.</summary>
    Private Shared Function NewLoan() As Loan
        If Count("StatusCodes", "") = 0 Then Call New StatusCode With {.StatusName = "Open", .StepNumber = 1}.Update()
        Dim objLoan As New Loan
        objLoan.DecimalPlaces = 2
        objLoan.InstallmentRounding = Loan.InstallmentRoundingMethodEnum.Round_To_Last
        objLoan.LoanDate = #1/15/2026#
        objLoan.FirstInstallmentDate = #1/15/2026#
        objLoan.Name = "Car"
        objLoan.Amount = 10000
        objLoan.Deposit = 1000
        objLoan.Periods = 24
        objLoan.InterestRate = 9.5
        objLoan.InterestMethod = Loan.InterestMethodEnum.Yearly_Interest
        objLoan.Collection = Loan.PeriodEnum.Monthly_Period
        objLoan.AddFee(240, Loan.PaidWhenEnum.First_Installment, 0, 0, "Admin")
        objLoan.AddInsurance(120, Loan.PaidWhenEnum.Last_Installment, 0, 0, "Cover")
        objLoan.InterestCharges = objLoan.CalcTotalInterestCharges
        objLoan.Calculate()
        objLoan.CalculateInstallments()
        objLoan.AddFixedInstallments(500, 6, 2, , "Bonus")
        objLoan.AddFixedPayments(413.23D, 1, 2)
        objLoan.Transactions.Add(New Transaction With {.Name = "Top-up", .Period = 3, .Amount = 500, .InterestRate = 9.5}, "top-up")
        Return objLoan
    End Function

    <Fact>
    Public Sub SavedLoanLoadsBackWithItsChildrenAndDeletesWithThem()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim objLoan As Loan = NewLoan()
                                Dim intID As Integer = 0
                                Assert.True(objLoan.SaveLoan(intID))
                                Assert.Equal(1, objLoan.StatusID)
                                Dim objLoaded As New Loan
                                Assert.True(objLoaded.LoadLoan(intID))
                                Assert.Equal("Car|10000|1000|24|9.5", String.Join("|", objLoaded.Name, objLoaded.Amount, objLoaded.Deposit, objLoaded.Periods, objLoaded.InterestRate))
                                Assert.Equal("1|1|2|1", objLoaded.Fees.Count & "|" & objLoaded.Insurances.Count & "|" & objLoaded.Payments.Count & "|" & objLoaded.Transactions.Count)
                                Assert.Equal(28, Count("Installments", "LoanID = " & intID))
                                ' Saving again updates the same row; a fee removed in memory goes from the table.
                                objLoaded.Fees.Remove(objLoaded.Fees(0).ItemKey)
                                Assert.False(objLoaded.SaveLoan(intID))
                                Assert.Equal(1, Count("Loans", ""))
                                Assert.Equal(0, Count("Fees", "LoanID = " & intID))
                                Assert.True(objLoaded.DeleteLoan(intID))
                                Assert.Equal("0|0|0|0|0", Count("Loans", "") & "|" & Count("Installments", "") & "|" & Count("Insurances", "") & "|" & Count("Payments", "") & "|" & Count("Transactions", ""))
                                ' A missing loan neither loads nor deletes.
                                Assert.False(New Loan().LoadLoan(intID))
                                Assert.False(objLoaded.DeleteLoan(intID))
                            End Sub)
    End Sub

    ''' <summary>
    ''' Locks on Jet and on SQL Server (each with its own true value), none on a row never locked,
    ''' released by UnLockRecord, by UnLockAllRecords, and by the next Connect after a lock was left behind.
    ''' </summary>
    <Fact>
    Public Sub RecordLocksAreTakenAndReleased()
        TestEnvironment.Run(Sub()
                                Dim strFile As String = TestEnvironment.NewDatabase()
                                Dim intID As Integer = 0
                                NewLoan().SaveLoan(intID)
                                Dim objLoan As New Loan
                                Assert.False(objLoan.IsRecordLocked(intID))
                                Assert.True(objLoan.LockRecord(intID))
                                Assert.True(objLoan.IsRecordLocked(intID))
                                Assert.True(objLoan.UnLockRecord(intID))
                                Assert.False(objLoan.IsRecordLocked(intID))
                                Assert.False(objLoan.UnLockRecord(intID + 1))
                                objLoan.LockRecord(intID)
                                Dim server As New IDBServer
                                server.Connect(strFile)
                                Assert.False(New Loan().IsRecordLocked(intID))

                                server.SQLConnect("locks", "loans")
                                Call New IDBStructures().BuildMDBTables()
                                LoanEngineNET.Globals.gstrProvider = "SQLOLEDB"
                                Try
                                    NewLoan().SaveLoan(intID)
                                    objLoan = New Loan
                                    Assert.True(objLoan.LockRecord(intID))
                                    Assert.True(objLoan.IsRecordLocked(intID))
                                    Assert.True(objLoan.UnLockAllRecords())
                                    Assert.False(objLoan.IsRecordLocked(intID))
                                Finally
                                    LoanEngineNET.Globals.gstrProvider = "Microsoft.Jet.OLEDB.4.0"
                                End Try
                            End Sub)
    End Sub

    <Fact>
    Public Sub LoansAreRecycledRestoredSelectedAndListed()
        Dim strDump As String = IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N") & ".csv")
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim intID As Integer = 0
                                Dim intOther As Integer = 0
                                NewLoan().SaveLoan(intID)
                                NewLoan().SaveLoan(intOther)
                                Dim objLoan As New Loan
                                Assert.True(objLoan.Recycle(intID))
                                Dim colLoans As New Loans
                                colLoans.LoadRecycled()
                                Assert.Equal(1, colLoans.Count)
                                colLoans = New Loans
                                colLoans.LoadAll()
                                Assert.Equal(1, colLoans.Count)
                                Assert.True(objLoan.Restore(intID))
                                Assert.True(objLoan.SelectByStatus(1))
                                colLoans = New Loans
                                colLoans.LoadByStatus(1)
                                Assert.Equal(2, colLoans.Count)
                                colLoans = New Loans
                                colLoans.Load("SELECT * FROM Loans WHERE LoanID = " & intOther)
                                colLoans.Save()
                                colLoans.Dump(strDump)
                                Assert.Equal(2, Count("Loans", ""))
                                objLoan.Recycle(intOther)
                                Assert.True(objLoan.DeleteRecycled())
                                Assert.Equal(1, Count("Loans", ""))
                            End Sub)
        Dim lines() As String = IO.File.ReadAllLines(strDump)
        Assert.Equal(2, lines.Length)
        Assert.Contains(",Car,", lines(1))
    End Sub

    <Fact>
    Public Sub SaveLoanWritesAnActivityAndExportsTheLoan()
        Dim strXML As String = IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N") & ".xml")
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim objLoan As Loan = NewLoan()
                                Dim intID As Integer = 0
                                objLoan.SaveLoan(intID)
                                objLoan.SaveLoan(intID)
                                Dim colActivities As New LoanActivities
                                Assert.True(colActivities.LoadActivities(intID))
                                Assert.Equal(2, colActivities.Count)
                                objLoan.SaveXML(strXML)
                            End Sub)
        Dim doc As New Xml.XmlDocument
        doc.Load(strXML)
        Assert.Contains("Car", doc.OuterXml)
        Assert.True(doc.GetElementsByTagName("Installment").Count >= 24, doc.OuterXml.Substring(0, Math.Min(400, doc.OuterXml.Length)))
    End Sub

    <Fact>
    Public Sub AccountsKeepTheirItemsActivityLocksAndRecycling()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Call New StatusCode With {.StatusName = "Open", .StepNumber = 1}.Update()
                                Dim objAccount As New Account With {.Name = "Smith"}
                                objAccount.AccountItems.Add(New AccountItem With {.LoanID = 5}, "loan")
                                objAccount.AccountItems.Add(New AccountItem With {.CustomerID = 7}, "customer")
                                Dim intID As Integer = 0
                                Assert.True(objAccount.SaveAccount(intID))
                                Assert.NotEqual(0, intID)
                                Dim objLoaded As New Account
                                Assert.True(objLoaded.LoadAccount(intID))
                                Assert.Equal("Smith", objLoaded.Name)
                                Assert.Equal(2, objLoaded.AccountItems.Count)
                                Assert.DoesNotContain(objLoaded.AccountItems.Cast(Of AccountItem)(), Function(x) x.ItemID = 0)
                                Dim colActivities As New AccountActivities
                                Assert.True(colActivities.LoadActivities(intID))
                                Assert.False(objLoaded.IsRecordLocked(intID))
                                Assert.True(objLoaded.LockRecord(intID) AndAlso objLoaded.IsRecordLocked(intID))
                                Assert.True(objLoaded.UnLockRecord(intID) AndAlso Not objLoaded.IsRecordLocked(intID))
                                Assert.True(objLoaded.Recycle(intID))
                                Dim colAccounts As New Accounts
                                colAccounts.LoadRecycled()
                                Assert.Equal(1, colAccounts.Count)
                                Assert.True(objLoaded.Restore(intID))
                                Assert.True(objLoaded.SelectByStatus(objAccount.StatusID))
                                objLoaded.AccountItems.Remove(objLoaded.AccountItems(0).ItemKey)
                                objLoaded.SaveAccount(intID)
                                Assert.Equal(1, Count("AccountItems", "AccountID = " & intID))
                                Assert.True(objLoaded.DeleteAccount(intID))
                                Assert.Equal("0|0", Count("Accounts", "") & "|" & Count("AccountItems", ""))
                            End Sub)
    End Sub

    <Fact>
    Public Sub DefaultsAndStatusCodesAreStoredAndFound()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim colDefaults As New LoanDefaults
                                colDefaults.Add(New LoanDefault With {.Periods = 36}, "a")
                                colDefaults.Add(New LoanDefault With {.Periods = 48, .FirstDefault = True}, "b")
                                ' Each item keeps its own row whatever ID Save is given.
                                colDefaults.Save(1)
                                Assert.Equal(2, Count("LoanDefaults", ""))
                                Dim objDefault As New LoanDefault
                                Assert.True(objDefault.SelectDefault())
                                Assert.True(objDefault.ClearDefaults())
                                Assert.False(objDefault.SelectDefault())
                                Call New FeeDefault With {.Name = "Admin", .Charge = 100}.Update()
                                Call New InsuranceDefault With {.Name = "Cover", .Premium = 50}.Update()
                                Dim colFees As New FeeDefaults
                                colFees.Load()
                                Dim colInsurances As New InsuranceDefaults
                                colInsurances.Load()
                                Assert.Equal("Admin 100", colFees(0).Name & " " & colFees(0).Charge)
                                Assert.Equal("Cover 50", colInsurances(0).Name & " " & colInsurances(0).Premium)
                                ' Rewriting a stored row answers True, and amending a member with no key keeps it.
                                Assert.True(colFees(0).Update())
                                colFees.Amend(colFees(0))
                                Assert.Equal(1, colFees.Count)

                                Call New StatusCode With {.StatusName = "Paid", .StepNumber = 2}.Update()
                                Call New StatusCode With {.StatusName = "Open", .StepNumber = 1}.Update()
                                Dim objStatus As New StatusCode
                                Assert.True(objStatus.SelectFirstStatusCode())
                                ' A text filter is counted through the query, a count that fails answers -1, and an
                                ' empty table raises no Enumerated.
                                objStatus.SQL = "SELECT * FROM StatusCodes WHERE StepNumber = 2"
                                objStatus.Filter = "StepNumber = 2"
                                Assert.Equal(1, objStatus.RecordCount)
                                objStatus.SQL = "SELECT * FROM StatusCodes"
                                objStatus.Filter = "StepNumber = 2"
                                Assert.Equal(-1, objStatus.RecordCount)
                                Dim intEnumerated As Integer = 0
                                AddHandler objStatus.Enumerated, Sub() intEnumerated += 1
                                objStatus.SQL = "SELECT * FROM StatusCodes WHERE StepNumber = 9"
                                objStatus.Enumerate()
                                Assert.Equal(0, intEnumerated)
                                Dim intID As Integer = 0
                                NewLoan().SaveLoan(intID)
                                Dim colStatus As New StatusCodes
                                Assert.True(colStatus.LoadStatusCodes(intID))
                                Assert.Equal("Open", colStatus(0).StatusName)
                            End Sub)
    End Sub

    ''' <summary>
    ''' A profile of 9.5 for the first year and 12 for the second: a Variable_Interest loan charges
    ''' 9000 x 9.5% / 12 = 71.25 in period 1, and in period 13 the interest of a 1%-a-month annuity
    ''' on 9000 (47.68).
    ''' </summary>
    <Fact>
    Public Sub InterestProfilesDriveVariableInterest()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim objProfile As New InterestProfile With {.Name = "Step up"}
                                objProfile.Update()
                                Dim objStored As New InterestProfile
                                objStored.Load(objProfile.ProfileID)
                                Assert.Equal("Step up", objStored.Name)
                                Dim colProfiles As New InterestProfiles
                                colProfiles.Add(New InterestProfile With {.Name = "A"}, "a")
                                colProfiles.Add(New InterestProfile With {.Name = "B"}, "b")
                                colProfiles.Save(objProfile.ProfileID)
                                Assert.Equal(3, Count("InterestProfiles", ""))
                                Dim colInterests As New Interests
                                For intPeriod As Integer = 1 To 24
                                    colInterests.Add(New Interest With {.Period = intPeriod, .InterestRate = If(intPeriod <= 12, 9.5, 12), .InterestType = Interest.InterestTypeEnum.Fixed_Interest}, "P" & intPeriod)
                                Next
                                colInterests.Save(objProfile.ProfileID)
                                Dim objLoan As Loan = NewLoan()
                                objLoan.InterestMethod = Loan.InterestMethodEnum.Variable_Interest
                                objLoan.InterestProfileID = objProfile.ProfileID
                                objLoan.Calculate()
                                Assert.Equal(24, objLoan.Interests.Count)
                                ' The first Calculate already totals from the profile's rates.
                                Dim curCharges As Decimal = objLoan.InterestCharges
                                objLoan.Calculate()
                                Assert.Equal(objLoan.InterestCharges, curCharges)
                                Assert.Equal(71.25D, Math.Round(objLoan.CalcVariableInterestPeriodCharges(1), 2))
                                Assert.Equal(47.68D, Math.Round(objLoan.CalcVariableInterestPeriodCharges(13), 2))
                                Dim intID As Integer = 0
                                objLoan.SaveLoan(intID)
                                Dim objInProfile As New InterestProfile
                                Assert.True(objInProfile.SelectInterestProfiles(intID))
                                Assert.True(objLoan.DeleteLoan(intID))
                                Assert.Equal(0, Count("Interests", "ProfileID = " & objProfile.ProfileID))
                            End Sub)
    End Sub

    ''' <summary>Each collection's Dump writes its header and one delimited line per item.</summary>
    <Fact>
    Public Sub EachCollectionDumpsItsItems()
        Dim dicLines As New Dictionary(Of String, Integer)
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim intID As Integer = 0
                                NewLoan().SaveLoan(intID)
                                Dim objLoan As New Loan
                                objLoan.LoadLoan(intID)
                                Dim objAccount As New Account With {.Name = "Smith"}
                                objAccount.AccountItems.Add(New AccountItem With {.LoanID = intID}, "loan")
                                Dim intAccount As Integer = 0
                                objAccount.SaveAccount(intAccount)
                                Call New LoanDefault With {.Periods = 12}.Update()
                                Call New FeeDefault With {.Name = "Admin"}.Update()
                                Call New InsuranceDefault With {.Name = "Cover"}.Update()
                                Dim objProfile As New InterestProfile With {.Name = "Steps"}
                                objProfile.Update()
                                Call New Interest With {.ProfileID = objProfile.ProfileID, .Period = 1, .InterestRate = 9.5}.Update()
                                Dim colLoans As New Loans : colLoans.LoadAll()
                                Dim colAccounts As New Accounts : colAccounts.LoadAll()
                                Dim colItems As New AccountItems : colItems.LoadAccount(intAccount)
                                Dim colLoanActivities As New LoanActivities : colLoanActivities.LoadActivities(intID)
                                Dim colAccountActivities As New AccountActivities : colAccountActivities.LoadActivities(intAccount)
                                Dim colStatus As New StatusCodes : colStatus.Load()
                                Dim colLoanDefaults As New LoanDefaults : colLoanDefaults.Load()
                                Dim colFeeDefaults As New FeeDefaults : colFeeDefaults.Load()
                                Dim colInsuranceDefaults As New InsuranceDefaults : colInsuranceDefaults.Load()
                                Dim colProfiles As New InterestProfiles : colProfiles.Load()
                                Dim colInterests As New Interests : colInterests.LoadInterests(objProfile.ProfileID)
                                For Each kv As KeyValuePair(Of String, Object) In New Dictionary(Of String, Object) From {
                                    {"Loans", colLoans}, {"Accounts", colAccounts}, {"AccountItems", colItems}, {"LoanActivities", colLoanActivities},
                                    {"AccountActivities", colAccountActivities}, {"StatusCodes", colStatus}, {"LoanDefaults", colLoanDefaults},
                                    {"FeeDefaults", colFeeDefaults}, {"InsuranceDefaults", colInsuranceDefaults}, {"InterestProfiles", colProfiles},
                                    {"Interests", colInterests}, {"Fees", objLoan.Fees}, {"Insurances", objLoan.Insurances},
                                    {"Installments", objLoan.Installments}, {"Payments", objLoan.Payments}, {"Transactions", objLoan.Transactions}}
                                    Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N") & ".csv")
                                    kv.Value.Dump(strFile)
                                    dicLines(kv.Key) = IO.File.ReadAllLines(strFile).Length - kv.Value.Count
                                Next
                            End Sub)
        For Each kv As KeyValuePair(Of String, Integer) In dicLines
            Assert.True(kv.Value = 1, kv.Key & ": " & kv.Value)
        Next
    End Sub
End Class
