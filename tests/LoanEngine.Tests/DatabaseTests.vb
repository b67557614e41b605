' Checks the data layer against a new Access database from TestEnvironment.NewDatabase. It covers
' adding, finding, updating and deleting through recordsets, records-affected counts and Jet
' versus SQL Server spellings on the global connection gdbMain, and failures without a connection.
' It then covers IDBServer's open and close states and the IADOUtils helpers, and finally the
' Database dialog choosing SQL Server or a connection string. Recordsets are prepared with
' InitialiseRS before Open; the one case that skips it expects Open to throw.
Option Strict Off

''' <summary>IDBServer, IADOUtils and the ADO behaviours the entities rest on, on a new Access database.</summary>
Public Class DatabaseTests
    <Fact>
    Public Sub AddNewUpdateGivesTheNewIDAndFindLeavesEOFOnNoMatch()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim rs As New ADODB.Recordset
                                InitialiseRS(rs)
                                ' A bare table name opens the whole table.
                                rs.Open("Fees")
                                rs.AddNew()
                                rs.Fields("name").Value = "Admin"
                                rs.Fields("Charge").Value = 25D
                                rs.Update()
                                ' FeeID is read after Update, by which point the new row has its
                                ' number; the first row of a new table is expected to get a
                                ' positive ID.
                                Dim lngID As Integer = rs.Fields("FeeID").Value
                                Assert.True(lngID > 0)
                                ' Requery reloads the rows and MoveFirst returns to the start,
                                ' because Find searches forward from the current row; the 0 is the
                                ' number of rows skipped before searching.
                                rs.Requery()
                                rs.MoveFirst()
                                rs.Find("FeeID = " & lngID, 0, ADODB.SearchDirectionEnum.adSearchForward)
                                Assert.False(rs.EOF)
                                Assert.Equal(25D, rs.Fields("Charge").Value)
                                rs.MoveFirst()
                                ' lngID + 1 is one past the newest row, so nothing matches and
                                ' Find leaves the recordset at EOF rather than raising an error.
                                rs.Find("FeeID = " & (lngID + 1), 0, ADODB.SearchDirectionEnum.adSearchForward)
                                Assert.True(rs.EOF)
                            End Sub)
    End Sub

    <Fact>
    Public Sub UpdateAndDeleteOfTheCurrentRowAndRecordsAffected()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim n As Object = Nothing
                                Dim rs As New ADODB.Recordset
                                InitialiseRS(rs)
                                ' Ordering by DefaultID puts F1 first, so MoveFirst lands on F1
                                ' and MoveNext on F2.
                                rs.Open("SELECT * FROM FeeDefaults ORDER BY DefaultID")
                                For i As Integer = 1 To 3
                                    rs.AddNew()
                                    rs.Fields("Name").Value = "F" & i
                                    rs.Update()
                                Next
                                rs.MoveFirst()
                                rs.Fields("Name").Value = "Changed"
                                rs.Update()
                                rs.MoveNext()
                                rs.Delete(ADODB.AffectEnum.adAffectCurrent)
                                ' Left are Changed and F3: one row named Changed, and two rows for
                                ' each statement below to affect.
                                Dim check As ADODB.Recordset = LoanEngineNET.Globals.gdbMain.Execute("SELECT Count(*) As RecNum FROM FeeDefaults WHERE Name = 'Changed'")
                                Assert.Equal(1, CInt(check.Fields("RecNum").Value))
                                ' The second argument of Execute receives the number of records
                                ' affected.
                                LoanEngineNET.Globals.gdbMain.Execute("UPDATE FeeDefaults SET Charge = 1", n)
                                Assert.Equal(2, CInt(n))
                                LoanEngineNET.Globals.gdbMain.Execute("DELETE FROM FeeDefaults", n)
                                Assert.Equal(2, CInt(n))
                            End Sub)
    End Sub

    <Fact>
    Public Sub BooleansAndNullsReadBackAndJetAndSqlServerTextBothWork()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim rs As New ADODB.Recordset
                                InitialiseRS(rs)
                                rs.Open("Loans")
                                rs.AddNew()
                                rs.Fields("Name").Value = "L"
                                rs.Update()
                                ' A new row's Recycled reads back False, and Amount, never set,
                                ' reads back as DBNull.
                                Assert.Equal(False, rs.Fields("Recycled").Value)
                                Assert.True(IsDBNull(rs.Fields("Amount").Value))
                                Dim id As Integer = rs.Fields("LoanID").Value
                                ' -1 and Now() are the Jet spellings of true and the current time;
                                ' the row is then found with Recycled = 1, the SQL Server
                                ' spelling.
                                LoanEngineNET.Globals.gdbMain.Execute("UPDATE Loans SET Recycled = -1, RecycledDate = Now() WHERE LoanID = " & id)
                                Assert.False(LoanEngineNET.Globals.gdbMain.Execute("SELECT * FROM Loans WHERE Recycled = 1").EOF)
                                ' The reverse: 1 and CURRENT_TIMESTAMP, found with Recycled = -1,
                                ' and the date reads back as a Date.
                                LoanEngineNET.Globals.gdbMain.Execute("UPDATE Loans SET Recycled = 1, RecycledDate = CURRENT_TIMESTAMP WHERE LoanID = " & id)
                                Dim back As ADODB.Recordset = LoanEngineNET.Globals.gdbMain.Execute("SELECT * FROM Loans WHERE Recycled = -1")
                                Assert.False(back.EOF)
                                Assert.IsType(Of Date)(back.Fields("RecycledDate").Value)
                            End Sub)
    End Sub

    <Fact>
    Public Sub OpeningWithoutAConnectionFails()
        TestEnvironment.Run(Sub()
                                Dim rs As New ADODB.Recordset
                                ' There is no InitialiseRS here, so the recordset has no
                                ' connection and Open throws.
                                Assert.ThrowsAny(Of Exception)(Sub() rs.Open("SELECT * FROM Loans"))
                                Dim cn As New ADODB.Connection
                                ' A file in a folder that does not exist cannot be opened either.
                                Assert.ThrowsAny(Of Exception)(Sub() cn.Open("/nonexistent/folder/x.mdb"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub SqlServerDatabaseIsBuiltByServerAndName()
        TestEnvironment.Run(Sub()
                                ' The folder is named by a new GUID in N format, 32 hex digits, so
                                ' each run uses a folder no earlier run has used.
                                Environment.SetEnvironmentVariable("LOANENGINE_SQLSERVER_DIR", IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N")))
                                Dim server As New IDBServer
                                ' SQLConnect takes a server name and a database name;
                                ' BuildMDBTables then creates the tables checked below.
                                server.SQLConnect("SERVER1", "Loans")
                                Call New IDBStructures().BuildMDBTables()
                                ' State is 1 when connected and 0 when closed, as the next case
                                ' checks too.
                                Assert.Equal(1, server.State)
                                Dim utils As New IADOUtils
                                Assert.True(utils.TableExists("AccountActivities"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub IDBServerAndIADOUtilsServeACaller()
        TestEnvironment.Run(Sub()
                                Dim strFile As String = TestEnvironment.NewDatabase()
                                Dim server As New IDBServer
                                ' The connection NewDatabase opened is closed first, so State
                                ' reads 0 and the reconnect below starts from closed.
                                server.CloseConnection()
                                Assert.Equal(0, server.State)
                                server.Initialise(strFile)
                                server.Connect()
                                Assert.Equal(1, server.State)
                                ' ConnectionObject is the global gdbMain itself, not a second
                                ' connection.
                                Assert.Same(LoanEngineNET.Globals.gdbMain, server.ConnectionObject)
                                Assert.NotEqual("", server.DBVersion)
                                Dim utils As New IADOUtils
                                Assert.True(utils.Execute("INSERT INTO FeeDefaults (Name, Charge) VALUES ('A', 10)"))
                                ' ExecuteID returns the ID of the row it inserted: B is the second
                                ' row of a new table, so 2.
                                Assert.Equal(2, utils.ExecuteID("INSERT INTO FeeDefaults (Name, Charge) VALUES ('B', 20)"))
                                Dim rs As ADODB.Recordset = utils.GetRS("SELECT * FROM FeeDefaults ORDER BY DefaultID")
                                Assert.Equal(2, rs.RecordCount)
                                ' The clone is taken before the edit and still reads A afterwards,
                                ' so it holds its own copy of the rows.
                                Dim rsCopy As ADODB.Recordset = utils.Clone(rs)
                                Assert.Equal(2, rsCopy.RecordCount)
                                rs.MoveFirst()
                                rs.Fields("Name").Value = "Admin"
                                rs.Update()
                                ' PutRS takes the edited recordset and reports True; the count of
                                ' Admin rows then confirms the change was written.
                                Assert.True(utils.PutRS(rs))
                                Assert.Equal(1, utils.GetRecordCount("FeeDefaults", "Name = 'Admin'"))
                                Assert.Equal("A", rsCopy.Fields("Name").Value)
                                ' A failing statement makes Execute return False rather than
                                ' throw.
                                Assert.False(utils.Execute("INSERT INTO NoSuchTable VALUES (1)"))
                                server.Terminate()
                                ' Terminate clears the global connection string as well as
                                ' closing, so State is 0.
                                Assert.Equal("", LoanEngineNET.Globals.gstrConnectionString)
                                Assert.Equal(0, server.State)
                            End Sub)
    End Sub

    ''' <summary>
    ''' The Database dialog from the program's start in SQL Server mode (server and database name),
    ''' then in connection-string mode: the calculator saves its loan into each.
    ''' </summary>
    <Fact>
    Public Sub DatabaseDialogConnectsToSqlServerAndByConnectionString()
        TestEnvironment.Retry(Sub()
            Dim strFile As String = Nothing
            Dim intSql, intAccess As Integer
            TestEnvironment.Run(Sub()
                                    strFile = TestEnvironment.NewDatabase()
                                    ' One save script serves both starts; it enters no deposit,
                                    ' and Save ends the program, so Main returns after it.
                                    Dim save As Action(Of Windows.Forms.Form) = Sub(f)
                                                                                     Dim frm As Sample.frmCalculator = f
                                                                                     frm.txtAmount.Text = "10000"
                                                                                     frm.txtPeriods.Value = 12
                                                                                     frm.txtInterest.Text = "9.5"
                                                                                     frm.txtLoanName.Text = "Van"
                                                                                     frm.cmdCalc.PerformClick()
                                                                                     frm.cmdSave.PerformClick()
                                                                                 End Sub
                                    TestEnvironment.Drive("frmDatabase", Sub(f)
                                                                             Dim dlg As Sample.frmDatabase = f
                                                                             ' In SQL Server mode the dialog takes a server and a
                                                                             ' database name rather than a file.
                                                                             dlg.chkSQLServer.CheckState = Windows.Forms.CheckState.Checked
                                                                             dlg.txtServer.Text = "DIALOGSRV"
                                                                             dlg.txtDatabase.Text = "Loans"
                                                                             dlg.cmdOK.PerformClick()
                                                                         End Sub)
                                    TestEnvironment.Drive("frmCalculator", save)
                                    Sample.Startup.Main()
                                    Sample.My.MyProject.Forms.frmCalculator = Nothing
                                    ' Counted directly on gdbMain, which still holds this start's
                                    ' SQL Server connection.
                                    intSql = LoanEngineNET.Globals.gdbMain.Execute("SELECT COUNT(*) FROM Loans WHERE Name = 'Van'").Fields(0).Value
                                    TestEnvironment.Drive("frmDatabase", Sub(f)
                                                                             Dim dlg As Sample.frmDatabase = f
                                                                             ' The SQL Server box is unticked first so the
                                                                             ' connection-string mode applies; the string is a
                                                                             ' Jet OLE DB one naming the Access file.
                                                                             dlg.chkSQLServer.CheckState = Windows.Forms.CheckState.Unchecked
                                                                             dlg.chkConnectionString.CheckState = Windows.Forms.CheckState.Checked
                                                                             dlg.txtConnectionString.Text = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strFile
                                                                             dlg.cmdOK.PerformClick()
                                                                         End Sub)
                                    TestEnvironment.Drive("frmCalculator", save)
                                    Sample.Startup.Main()
                                    Sample.My.MyProject.Forms.frmCalculator = Nothing
                                    ' Had both saves gone to one database, one of the counts would
                                    ' be 2; 1 in each shows that the two modes wrote to separate
                                    ' databases.
                                    intAccess = New IADOUtils().GetRecordCount("Loans", "Name = 'Van'")
                                End Sub)
            ' One loan in each: the SQL Server database is not the Access file.
            Assert.Equal(1, intSql)
            Assert.Equal(1, intAccess)
        End Sub)
    End Sub
End Class
