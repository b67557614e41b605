Option Explicit On
Imports ADODB

''' <summary>
''' Maps one AccountItems row onto four integer fields and moves it in and out of the base class's
''' cached recordset TableTemp or runs direct SQL through gdbMain. Most members first reopen
''' TableTemp if it is missing or closed. A zero ItemID marks a link that is not yet stored. Every
''' failure is re-raised as vbObjectError plus a small number that identifies the step.
''' </summary>
Public Class AccountItem
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Used by the constructor and in every DELETE statement, so the SQL deletes and the cached
    ''' recordset always work on the same table.
    ''' </summary>
    Private Const cstTableName As String = "AccountItems"
    Private Const cstDefaultQuery As String = "SELECT * FROM AccountItems WHERE "

    ''' <summary>
    ''' Zero means the row has not been stored; IsNew and Update depend on this.
    ''' </summary>
    Private mlngItemID As Integer
    Private mlngAccountID As Integer
    Private mlngLoanID As Integer
    Private mlngCustomerID As Integer


    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    Public Event Saved()
    Public Event Refresh()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()

    ''' <summary>
    ''' IsSynchronised starts False, so SaveChanges called before any Load, RefreshMembers or
    ''' SaveMembers raises NotSaved and writes nothing.
    ''' </summary>
    Sub New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        IsDirty = False
        IsSynchronised = False
    End Sub

    Public Property ItemID() As Integer
        Get
            ItemID = mlngItemID
        End Get
        Set(ByVal Value As Integer)

            mlngItemID = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property AccountID() As Integer
        Get
            AccountID = mlngAccountID
        End Get
        Set(ByVal Value As Integer)

            mlngAccountID = Value
            SetIsDirty(True)


        End Set
    End Property

    Public Property LoanID() As Integer
        Get
            LoanID = mlngLoanID
        End Get
        Set(ByVal Value As Integer)

            mlngLoanID = Value
            SetIsDirty(True)

        End Set
    End Property

    Public Property CustomerID() As Integer
        Get
            CustomerID = mlngCustomerID
        End Get
        Set(ByVal Value As Integer)

            mlngCustomerID = Value
            ' Unlike the other setters, this one assigns IsDirty directly rather than calling
            ' SetIsDirty.
            IsDirty = True

        End Set
    End Property


    Public ReadOnly Property IsNew() As Boolean
        Get
            ' For example, a fresh instance has ItemID 0, so Update will insert it rather than
            ' look for an existing row.
            IsNew = IIf(mlngItemID = 0, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Searches TableTemp from its first row, so the cursor is left on the found row, which
    ''' SaveChanges later writes to without searching again.
    ''' </summary>
    Public Function Load(Optional ByRef ItemID As Integer = Nothing) As Boolean

        On Error GoTo LoaderErr

        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable()

        ' Nothing is 0 for an Integer, so omitting the argument or passing 0 falls back to the
        ' loaded ItemID; because the parameter is ByRef, the caller's variable receives that ID.
        If ItemID = Nothing Then ItemID = Me.mlngItemID

        ' On an empty table it returns False at once and raises neither Loaded nor NotFound.
        If TableTemp.BOF And TableTemp.EOF Then Exit Function
        TableTemp.MoveFirst()

        TableTemp.Find("ItemID = " & ItemID, 0, SearchDirectionEnum.adSearchForward)

        NoMatch = EOF()

        If Not NoMatch Then

            RefreshMembers()
            Load = True
            IsSynchronised = True
            IsDirty = False

            RaiseEvent Loaded()

        Else
            RaiseEvent NotFound()
            Load = False
            IsSynchronised = False
        End If

LoaderExit:
        Exit Function

LoaderErr:
        ' Err.Raise inside the handler sends the error on to the caller, so the Resume after it is
        ' not reached.
        Err.Raise(vbObjectError + 8, "AccountItem.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume LoaderExit

    End Function

    ''' <summary>
    ''' Runs its own query through gdbMain rather than using TableTemp, so the cursor position that
    ''' Load set is left unchanged.
    ''' </summary>
    Public Function Exists(Optional ByRef ItemID As Integer = Nothing) As Boolean

        On Error GoTo ExistsErr

        If ItemID = Nothing Then ItemID = Me.mlngItemID

        Dim TempTable As Recordset
        TempTable = gdbMain.Execute("SELECT DISTINCT ItemID FROM AccountItems WHERE ItemID = " & ItemID)
        If TempTable.BOF And TempTable.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If
        Exists = (Not NoMatch)

ExistsExit:
        ' Resume Next here lets the close run even when the query failed and TempTable was never
        ' assigned.
        On Error Resume Next
        TempTable.Close()
        TempTable = Nothing
        Exit Function

ExistsErr:
        Err.Raise(vbObjectError + 18, "AccountItem.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExistsExit
    End Function

    ''' <summary>
    ''' Copies the row under TableTemp's current cursor into the fields; if the cursor is before the
    ''' first row or after the last, it exits and leaves the fields and IsSynchronised unchanged.
    ''' </summary>
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo RefreshErr
        If TableTemp.BOF Or TableTemp.EOF Then Exit Sub

        With TableTemp
            mlngItemID = ADOMOD.GetField(.Fields("ItemID"), 3)
            mlngAccountID = ADOMOD.GetField(.Fields("AccountID"), 3)
            mlngLoanID = ADOMOD.GetField(.Fields("LoanID"), 3)
            mlngCustomerID = ADOMOD.GetField(.Fields("CustomerID"), 3)
        End With

        IsSynchronised = True
        RaiseEvent Refresh()

RefreshExit:
        Exit Sub
RefreshErr:
        ' With gblnIgnoreSyncErrors set, a failing field is skipped, so the remaining fields are
        ' still read and the object is still marked synchronised.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, "AccountItem.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume RefreshExit
    End Sub


    Public Function Update() As Boolean

        On Error GoTo UpdateErr

        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable()

        ' A new item is inserted, and its nonzero ItemID converts to True as the result.
        If IsNew Then
            Update = AddNew()
        Else
            ' Setting IsSynchronised first stops SaveChanges from refusing with NotSaved;
            ' ForceUpdate makes it find the row by ItemID instead of trusting the cursor.
            IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If

LoanExit:
        Exit Function

UpdateErr:
        Err.Raise(vbObjectError + 10, "AccountItem.Update", "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume LoanExit

    End Function


    Public Function Delete(Optional ByRef ItemID As Integer = Nothing) As Boolean

        Dim Ans As Integer

        On Error GoTo DeleterErr

        If ItemID = Nothing Then ItemID = Me.mlngItemID
        ' Ans receives the number of rows affected; the delete goes straight to the database, not
        ' through TableTemp.
        gdbMain.Execute("DELETE FROM " & cstTableName & " WHERE ItemID = " & ItemID, Ans)

        ' Requery reloads the cached recordset so later Find calls no longer see the deleted row.
        If Not TableTemp Is Nothing Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()

        ' Only exactly one affected row counts as success; zero rows return False and raise no
        ' Deleted event.
        If Ans = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If

DeleterExit:
        Exit Function

DeleterErr:
        Err.Raise(vbObjectError + 10, "AccountItem.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume DeleterExit

    End Function

    Public Function DeleteAll() As Boolean
        Dim Ans As Integer
        On Error GoTo DeleteErr

        ' Removes every row in the table with no condition.
        gdbMain.Execute("DELETE FROM " & cstTableName, Ans)

        If Not TableTemp Is Nothing Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()

        If Ans > 0 Then DeleteAll = True

DeleteExit:
        Exit Function

DeleteErr:
        Err.Raise(vbObjectError + 10, "AccountItem.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume DeleteExit
    End Function


    ''' <summary>
    ''' Unlike Delete, this removes the row through the TableTemp cursor after a Find, so the
    ''' deletion goes through the cached recordset.
    ''' </summary>
    Public Function Kill(Optional ByRef ItemID As Integer = Nothing) As Boolean

        On Error GoTo KillErr

        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable()

        If ItemID = Nothing Then ItemID = Me.mlngItemID

        If TableTemp.BOF And TableTemp.EOF Then Exit Function

        TableTemp.MoveFirst()
        TableTemp.Find("ItemID = " & ItemID, 0, SearchDirectionEnum.adSearchForward)

        If Not EOF() Then
            TableTemp.Delete((AffectEnum.adAffectCurrent))
            Kill = True
            RaiseEvent Deleted()
        End If

KillExit:
        Exit Function

KillErr:
        Err.Raise(vbObjectError + 10, "AccountItem.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume KillExit
    End Function

    Public Function AddNew() As Integer
        On Error GoTo AddErr

        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable()

        TableTemp.AddNew()

        ' SaveMembers never writes ItemID, so the ItemID read back after Update is the value the
        ' table holds for the new row. Saved is raised before Added.
        SaveMembers()

        TableTemp.Update()

        mlngItemID = ADOMOD.GetField(TableTemp.Fields("ItemID"), 3)
        AddNew = mlngItemID

        IsDirty = False

        RaiseEvent Saved()
        RaiseEvent Added()

AddExit:
        Exit Function

AddErr:
        Err.Raise(vbObjectError + 3, "AccountItem.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume AddExit
    End Function


    ''' <summary>
    ''' Without ForceUpdate, it writes to whatever row TableTemp's cursor is on, so Load or another
    ''' Find must have placed the cursor on this item first.
    ''' </summary>
    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)

        On Error GoTo SaveErr

        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable()


        If Not IsSynchronised Then

            RaiseEvent NotSaved()

        ElseIf IsDirty Or ForceUpdate Then

            ' A forced save searches again by mlngItemID, because Update may be called after the
            ' cursor has moved.
            If ForceUpdate Then
                TableTemp.MoveFirst()
                TableTemp.Find("ItemID = " & mlngItemID, 0, SearchDirectionEnum.adSearchForward)
            End If

            ' If the cursor is past the last row, the save is skipped silently and IsDirty stays
            ' True.
            NoMatch = EOF()

            If Not NoMatch Then
                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                RaiseEvent Saved()
            End If

        End If

SaveExit:
        Exit Sub

SaveErr:
        Err.Raise(vbObjectError + 4, "AccountItem.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume SaveExit
    End Sub


    ''' <summary>
    ''' Writes only AccountID, LoanID and CustomerID into the current row; the caller must then call
    ''' TableTemp.Update to store the change.
    ''' </summary>
    Private Sub SaveMembers()

        On Error GoTo SaveMembersErr

        With TableTemp
            ADOMOD.PutField(.Fields("AccountID"), mlngAccountID)
            ADOMOD.PutField(.Fields("LoanID"), mlngLoanID)
            ADOMOD.PutField(.Fields("CustomerID"), mlngCustomerID)
        End With
        IsSynchronised = True
SaveMembersExit:
        Exit Sub
SaveMembersErr:
        ' With gblnIgnoreSyncErrors set, a field that fails is skipped and the remaining fields
        ' are still written.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "AccountItem.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume SaveMembersExit
    End Sub


    ''' <summary>
    ''' Assigning SQL is the only step before EOF() is checked, so the result depends on how the
    ''' base class handles a new SQL string; rows come newest ItemID first.
    ''' </summary>
    Public Function SelectItems(ByRef AccountID As Integer) As Boolean

        On Error GoTo SelectErr

        SQL = "SELECT * FROM AccountItems WHERE AccountID = " & AccountID & " ORDER BY ItemID DESC;"

        NoMatch = EOF()

        ' On a match, MoveFirst places the cursor on the highest ItemID for that account.
        If Not NoMatch Then MoveFirst()

        SelectItems = (Not NoMatch)

SelectExit:

        Exit Function

SelectErr:
        Err.Raise(vbObjectError + 10, "AccountItem.SelectItems", "Data Engine Misbehaved on SelectItems, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume SelectExit

    End Function

    ''' <summary>
    ''' The parameter has no fallback to the loaded item's AccountID, so omitting it deletes the
    ''' rows whose AccountID is 0.
    ''' </summary>
    Public Function DeleteItems(Optional ByRef AccountID As Integer = Nothing) As Boolean

        Dim Ans As Integer

        On Error GoTo DeleteErr

        gdbMain.Execute("DELETE FROM " & cstTableName & " WHERE AccountID = " & AccountID, Ans)

        If Not TableTemp Is Nothing Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()

        ' Any positive count is success; for example, an account with three links gives Ans 3 and
        ' True.
        If Ans > 0 Then DeleteItems = True

DeleteExit:
        Exit Function

DeleteErr:
        Err.Raise(vbObjectError + 10, "AccountItem.DeleteItems", "Data Engine Misbehaved on DeleteItems, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume DeleteExit

    End Function

    ''' <summary>
    ''' Works the same way as SelectItems but filters on LoanID, again with the highest ItemID
    ''' first.
    ''' </summary>
    Public Function SelectLoans(ByRef LoanID As Integer) As Boolean

        On Error GoTo SelectErr

        SQL = "SELECT * FROM AccountItems WHERE LoanID = " & LoanID & " ORDER BY ItemID DESC;"

        NoMatch = EOF()

        If Not NoMatch Then MoveFirst()

        SelectLoans = (Not NoMatch)

SelectExit:

        Exit Function

SelectErr:
        Err.Raise(vbObjectError + 10, "AccountItem.SelectLoans", "Data Engine Misbehaved on Select, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume SelectExit

    End Function

    ''' <summary>
    ''' An omitted LoanID is 0, which deletes the rows with LoanID 0.
    ''' </summary>
    Public Function DeleteLoans(Optional ByRef LoanID As Integer = Nothing) As Boolean

        Dim Ans As Integer

        On Error GoTo DeleteErr

        gdbMain.Execute("DELETE FROM " & cstTableName & " WHERE LoanID = " & LoanID, Ans)

        If Not TableTemp Is Nothing Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()

        If Ans > 0 Then DeleteLoans = True

DeleteExit:
        Exit Function

DeleteErr:
        Err.Raise(vbObjectError + 10, "AccountItem.DeleteLoans", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume DeleteExit

    End Function

    ''' <summary>
    ''' Works the same way as SelectItems but filters on CustomerID.
    ''' </summary>
    Public Function SelectCustomers(ByRef CustomerID As Integer) As Boolean

        On Error GoTo SelectErr

        SQL = "SELECT * FROM AccountItems WHERE CustomerID = " & CustomerID & " ORDER BY ItemID DESC;"

        NoMatch = EOF()

        If Not NoMatch Then MoveFirst()

        SelectCustomers = (Not NoMatch)

SelectExit:

        Exit Function

SelectErr:
        Err.Raise(vbObjectError + 10, "AccountItem.SelectCustomers", "Data Engine Misbehaved on Select, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume SelectExit

    End Function

    ''' <summary>
    ''' An omitted CustomerID is 0, which deletes the rows with CustomerID 0.
    ''' </summary>
    Public Function DeleteCustomers(Optional ByRef CustomerID As Integer = Nothing) As Boolean

        Dim Ans As Integer

        On Error GoTo DeleteErr

        gdbMain.Execute("DELETE FROM " & cstTableName & " WHERE CustomerID = " & CustomerID, Ans)

        ' Requery keeps TableTemp in step after a bulk delete done through gdbMain.
        If Not TableTemp Is Nothing Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()

        If Ans > 0 Then DeleteCustomers = True

DeleteExit:
        Exit Function

DeleteErr:
        Err.Raise(vbObjectError + 10, "AccountItem.DeleteCustomers", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume DeleteExit

    End Function


End Class
