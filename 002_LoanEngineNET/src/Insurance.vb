Option Strict Off
Option Explicit On

''' <summary>
''' Wraps one row of the Insurances table: the private fields mirror its columns, and IsDirty and
''' IsSynchronised track whether those fields differ from the row and whether they have been tied to
''' it. Rows are read and written through TableTemp, and Exists, Delete, DeleteAll and
''' DeleteInsurances run SQL directly on gdbMain.
''' </summary>
Public Class Insurance
    Inherits LoanEngineNET.EngineDataClassBase

    ''' <summary>
    ''' Given to the base class in the constructor as TableName. The table name is also hard-coded
    ''' in the SQL text of several methods below, so renaming the table means changing both.
    ''' </summary>
    Private Const cstTableName As String = "Insurances"
    Private Const cstDefaultQuery As String = "SELECT * FROM Insurances WHERE "

    Public Event Refresh()
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()

    ''' <summary>
    ''' Zero means the record has not yet been inserted; IsNew and the ID defaults of Load, Exists,
    ''' Delete and Kill all rely on this.
    ''' </summary>
    Private mlngInsuranceID As Integer
    Private mlngLoanID As Integer
    Private mlngCustomerID As Integer
    Private mstrName As String
    Private mcurPremium As Decimal
    Private mlngPeriod As Integer
    Private mlngSpread As Integer
    ''' <summary>
    ''' Stored in the PaidWhen column as a small integer and converted back to the enum in
    ''' RefreshMembers.
    ''' </summary>
    Private menuPaidWhen As LoanEngineNET.Loan.PaidWhenEnum


    ''' <summary>
    ''' A fresh object is neither dirty nor synchronised, so SaveChanges raises NotSaved until Load,
    ''' RefreshMembers or an insert has tied it to a row.
    ''' </summary>
    Public Sub New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        IsDirty = False
        IsSynchronised = False
    End Sub

    Public Property InsuranceId() As Integer
        Get
            InsuranceId = mlngInsuranceID
        End Get
        Set(ByVal Value As Integer)
            mlngInsuranceID = Value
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
            IsDirty = True
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Premium() As Decimal
        Get
            Premium = mcurPremium
        End Get
        Set(ByVal Value As Decimal)
            mcurPremium = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property PaidWhen() As LoanEngineNET.Loan.PaidWhenEnum
        Get
            PaidWhen = menuPaidWhen
        End Get
        Set(ByVal Value As LoanEngineNET.Loan.PaidWhenEnum)
            menuPaidWhen = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Period() As Integer
        Get
            Period = mlngPeriod
        End Get
        Set(ByVal Value As Integer)
            mlngPeriod = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Spread() As Integer
        Get
            Spread = mlngSpread
        End Get
        Set(ByVal Value As Integer)
            mlngSpread = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Any nonzero ID counts as true in IIf, so an ID of 5 gives False and an ID of 0 gives True.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        Get
            IsNew = IIf(mlngInsuranceID, False, True)
        End Get
    End Property

    ''' <summary>
    ''' Positions TableTemp on the matching row and copies that row into the fields. The result is
    ''' True only when the row is found.
    ''' </summary>
    Public Function Load(Optional ByRef InsuranceId As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler
        ' The table is opened when no recordset exists or when it is closed, so Find below always
        ' has an open cursor.
        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        ' Zero or an omitted ID falls back to the current record's ID. Because the parameter is
        ' ByRef, the caller's variable is overwritten with that ID.
        If InsuranceId Then
        Else
            InsuranceId = mlngInsuranceID
        End If
        ' An empty recordset returns False at once, without raising NotFound and without changing
        ' IsSynchronised.
        If TableTemp.BOF And TableTemp.EOF Then Exit Function
        TableTemp.MoveFirst()
        ' The search always starts from the first row, so the result does not depend on where an
        ' earlier call left the cursor.
        TableTemp.Find("InsuranceId = " & InsuranceId, 0, ADODB.SearchDirectionEnum.adSearchForward, Type.Missing)
        NoMatch = EOF()
        ' On a match the fields are refreshed and then marked clean, so edits made before Load are
        ' discarded.
        If Not NoMatch Then
            RefreshMembers(False)
            Load = True
            IsSynchronised = True
            IsDirty = False
            RaiseEvent Loaded()
        Else
            RaiseEvent NotFound()
            Load = False
            IsSynchronised = False
        End If
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 8, "Insurance.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ''' <summary>
    ''' Queries the database directly rather than TableTemp, so rows that the open recordset has not
    ''' yet fetched are still seen.
    ''' </summary>
    Public Function Exists(Optional ByRef InsuranceId As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler
        ' The ID falls back exactly as in Load, including the ByRef write-back to the caller.
        If InsuranceId Then
        Else
            InsuranceId = mlngInsuranceID
        End If
        Dim rsTemp As ADODB.Recordset
        rsTemp = gdbMain.Execute("SELECT DISTINCT InsuranceId FROM Insurances WHERE InsuranceId = " & InsuranceId)
        If rsTemp.BOF And rsTemp.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If
        Exists = IIf(NoMatch, False, True)
' The normal path also falls through to this cleanup. Errors while closing the temporary recordset
' are ignored.
ExitRoutine:
        On Error Resume Next
        rsTemp.Close()
        rsTemp.dispose()
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 18, "Insurance.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
    End Function

    ' Select all members reflective of current row in Recordset
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo ErrorHandler
        ' With no current row the fields keep their old values and Refresh is not raised.
        If (TableTemp.BOF Or TableTemp.EOF) Then Exit Sub

        With TableTemp
            mlngInsuranceID = GetField(.Fields("InsuranceId"), ADODB.DataTypeEnum.adInteger)
            mlngLoanID = GetField(.Fields("LoanID"), ADODB.DataTypeEnum.adInteger)
            mlngCustomerID = GetField(.Fields("CustomerID"), ADODB.DataTypeEnum.adInteger)
            mstrName = GetField(.Fields("Name"), ADODB.DataTypeEnum.adBSTR)
            mcurPremium = GetField(.Fields("Premium"), ADODB.DataTypeEnum.adDecimal)
            menuPaidWhen = GetField(.Fields("PaidWhen"), ADODB.DataTypeEnum.adSmallInt)
            mlngPeriod = GetField(.Fields("Period"), ADODB.DataTypeEnum.adInteger)
            mlngSpread = GetField(.Fields("Spread"), ADODB.DataTypeEnum.adInteger)
        End With

        IsSynchronised = True
        RaiseEvent Refresh()
        Exit Sub
ErrorHandler:
        ' When gblnIgnoreSyncErrors is set, a column that fails to read is skipped and its field
        ' keeps its previous value, while the remaining columns are still read.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, "Insurance.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Sub

    ''' <summary>
    ''' Inserts the record when it has no ID yet, otherwise writes it back over the row with the
    ''' same ID.
    ''' </summary>
    Public Function Update() As Boolean
        On Error GoTo ErrorHandler

        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

        If IsNew Then
            ' AddNew returns the new ID, so any nonzero ID gives True.
            Update = IIf(AddNew(), True, False)
        Else
            ' IsSynchronised is forced on so that SaveChanges does not refuse with NotSaved, and
            ' ForceUpdate makes it find the row by ID instead of writing to whatever row the
            ' cursor is on.
            IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurance.Update", "Data Engine Misbehaved on Update, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ''' <summary>
    ''' Deletes by SQL and then requeries an open TableTemp so that it no longer holds the removed
    ''' row. The result is True and Deleted is raised only when exactly one row was affected.
    ''' </summary>
    Public Function Delete(Optional ByRef InsuranceId As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler

        If InsuranceId Then
        Else
            InsuranceId = mlngInsuranceID
        End If
        Dim lngRows As Integer
        gdbMain.Execute("DELETE FROM Insurances WHERE InsuranceId = " & InsuranceId, lngRows)
        If Not (TableTemp Is Nothing) Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        If lngRows = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurance.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ''' <summary>
    ''' The DELETE has no WHERE clause, so every policy of every loan is removed. The result is True
    ''' when at least one row went.
    ''' </summary>
    Public Function DeleteAll() As Boolean
        On Error GoTo ErrorHandler

        Dim lngRows As Integer
        gdbMain.Execute("DELETE FROM Insurances", lngRows)
        If Not (TableTemp Is Nothing) Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        If lngRows > 0 Then
            DeleteAll = True
        End If
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurance.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ''' <summary>
    ''' Deletes through the TableTemp cursor rather than by SQL, after finding the row from the
    ''' first record. The ID falls back to the current record's ID as in Load.
    ''' </summary>
    Public Function Kill(Optional ByRef InsuranceId As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler

        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

        If InsuranceId Then
        Else
            InsuranceId = mlngInsuranceID
        End If
        ' An empty recordset returns False without raising any event.
        If TableTemp.BOF And TableTemp.EOF Then Exit Function
        TableTemp.MoveFirst()
        TableTemp.Find("InsuranceId = " & InsuranceId, 0, ADODB.SearchDirectionEnum.adSearchForward, Type.Missing)
        If Not EOF() Then
            TableTemp.Delete()
            Kill = True
            RaiseEvent Deleted()
        End If
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurance.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ''' <summary>
    ''' Appends a row, fills it from the fields and commits it. It returns the ID that the row holds
    ''' after the commit.
    ''' </summary>
    Public Function AddNew() As Integer
        On Error GoTo ErrorHandler
        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

        TableTemp.AddNew()
        ' Listeners get Saved and then Added for one insert.
        SaveMembers()
        TableTemp.Update()
        ' InsuranceId is never written by SaveMembers, so it is read back only after Update, from
        ' the committed row.
        mlngInsuranceID = GetField(TableTemp.Fields("InsuranceId"), ADODB.DataTypeEnum.adInteger)
        AddNew = mlngInsuranceID
        IsDirty = False
        RaiseEvent Saved()
        RaiseEvent Added()
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 3, "Insurance.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ' Related member to table if current row in Recordset is different
    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        On Error GoTo ErrorHandler
        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If Not IsSynchronised Then
            RaiseEvent NotSaved()
            Exit Sub
        End If
        ' Without ForceUpdate the cursor is not moved, so the write goes to the row that TableTemp
        ' is currently on.
        If (IsDirty Or ForceUpdate) Then
            If ForceUpdate Then
                TableTemp.MoveFirst()
                TableTemp.Find("InsuranceId = " & mlngInsuranceID, 0, ADODB.SearchDirectionEnum.adSearchForward, Type.Missing)
            End If
            NoMatch = EOF()

            ' If the forced search misses, nothing is written, no event is raised, and IsDirty
            ' stays as it was.
            If Not NoMatch Then
                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                RaiseEvent Saved()
            End If
        End If
        Exit Sub
ErrorHandler:
        Err.Raise(vbObjectError + 4, "Insurance.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Sub

    ' Save members to recordset
    Private Sub SaveMembers()
        On Error GoTo ErrorHandler
        With TableTemp
            PutField(.Fields("LoanID"), mlngLoanID, ADODB.DataTypeEnum.adEmpty)
            PutField(.Fields("CustomerID"), mlngCustomerID, ADODB.DataTypeEnum.adEmpty)
            PutField(.Fields("Name"), mstrName, ADODB.DataTypeEnum.adEmpty)
            PutField(.Fields("Premium"), mcurPremium, ADODB.DataTypeEnum.adEmpty)
            PutField(.Fields("PaidWhen"), menuPaidWhen, ADODB.DataTypeEnum.adEmpty)
            PutField(.Fields("Period"), mlngPeriod, ADODB.DataTypeEnum.adEmpty)
            PutField(.Fields("Spread"), mlngSpread, ADODB.DataTypeEnum.adEmpty)
        End With
        IsSynchronised = True
        Exit Sub
ErrorHandler:
        ' When gblnIgnoreSyncErrors is set, a column that fails to write is skipped and the
        ' remaining columns are still written.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "Insurance.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Sub

    ''' <summary>
    ''' Assigns the base-class SQL for all policies of one loan, newest ID first. The result is True
    ''' and the first row is loaded into the fields unless EOF reports no rows.
    ''' </summary>
    Public Function SelectInsurances(ByRef LoanID As Integer) As Boolean
        On Error GoTo ErrorHandler

        SQL = "SELECT * FROM Insurances WHERE LoanID = " & LoanID & " ORDER BY InsuranceID DESC;"
        NoMatch = EOF()
        If Not NoMatch Then
            MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        End If
        SelectInsurances = IIf(NoMatch, False, True)
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurance.SelectInsurances", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

    ''' <summary>
    ''' LoanID does not fall back to the current record's LoanID, so an omitted argument deletes the
    ''' rows whose LoanID is 0. The result is True when at least one row was removed.
    ''' </summary>
    Public Function DeleteInsurances(Optional ByRef LoanID As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler

        Dim lngRows As Integer
        gdbMain.Execute("DELETE FROM Insurances WHERE LoanID = " & LoanID, lngRows)
        If Not (TableTemp Is Nothing) Then If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        If lngRows > 0 Then
            DeleteInsurances = True
        End If
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurance.DeleteInsurances", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitRoutine
ExitRoutine:
    End Function

End Class
