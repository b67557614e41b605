Option Strict Off

''' <summary>IDBServer, IADOUtils and the ADO behaviours the entities rest on, on a new Access database.</summary>
Public Class DatabaseTests
    <Fact>
    Public Sub AddNewUpdateGivesTheNewIDAndFindLeavesEOFOnNoMatch()
        TestEnvironment.Run(Sub()
                                TestEnvironment.NewDatabase()
                                Dim rs As New ADODB.Recordset
                                InitialiseRS(rs)
                                rs.Open("Fees")
                                rs.AddNew()
                                rs.Fields("name").Value = "Admin"
                                rs.Fields("Charge").Value = 25D
                                rs.Update()
                                Dim lngID As Integer = rs.Fields("FeeID").Value
                                Assert.True(lngID > 0)
                                rs.Requery()
                                rs.MoveFirst()
                                rs.Find("FeeID = " & lngID, 0, ADODB.SearchDirectionEnum.adSearchForward)
                                Assert.False(rs.EOF)
                                Assert.Equal(25D, rs.Fields("Charge").Value)
                                rs.MoveFirst()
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
                                Dim check As ADODB.Recordset = LoanEngineNET.Globals.gdbMain.Execute("SELECT Count(*) As RecNum FROM FeeDefaults WHERE Name = 'Changed'")
                                Assert.Equal(1, CInt(check.Fields("RecNum").Value))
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
                                Assert.Equal(False, rs.Fields("Recycled").Value)
                                Assert.True(IsDBNull(rs.Fields("Amount").Value))
                                Dim id As Integer = rs.Fields("LoanID").Value
                                LoanEngineNET.Globals.gdbMain.Execute("UPDATE Loans SET Recycled = -1, RecycledDate = Now() WHERE LoanID = " & id)
                                Assert.False(LoanEngineNET.Globals.gdbMain.Execute("SELECT * FROM Loans WHERE Recycled = 1").EOF)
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
                                Assert.ThrowsAny(Of Exception)(Sub() rs.Open("SELECT * FROM Loans"))
                                Dim cn As New ADODB.Connection
                                Assert.ThrowsAny(Of Exception)(Sub() cn.Open("/nonexistent/folder/x.mdb"))
                            End Sub)
    End Sub

    <Fact>
    Public Sub SqlServerDatabaseIsBuiltByServerAndName()
        TestEnvironment.Run(Sub()
                                Environment.SetEnvironmentVariable("LOANENGINE_SQLSERVER_DIR", IO.Path.Combine(IO.Path.GetTempPath(), "loanengine-tests", Guid.NewGuid().ToString("N")))
                                Dim server As New IDBServer
                                server.SQLConnect("SERVER1", "Loans")
                                Call New IDBStructures().BuildMDBTables()
                                Assert.Equal(1, server.State)
                                Dim utils As New IADOUtils
                                Assert.True(utils.TableExists("AccountActivities"))
                            End Sub)
    End Sub
End Class
