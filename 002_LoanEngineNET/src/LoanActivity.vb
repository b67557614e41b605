Option Explicit On
''' -----------------------------------------------------------------------------
''' Project	 : LoanEngineNET
''' Class	 : LoanActivity
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Data driven object to access individual records of Table LoanActivities
''' </summary>
''' -----------------------------------------------------------------------------
Public Class LoanActivity
    Inherits EngineDataClassBase

    'local constant table name
    Private Const cstTableName As String = "LoanActivities"
    'local constant default query for table
    Private Const cstDefaultQuery As String = "SELECT * FROM LoanActivities WHERE "
    'local variables
    Private mlngActivityID As Integer
    ''' <summary>
    ''' ID of the loan this entry belongs to; it is only stored and read back here, while
    ''' SelectActivities and DeleteActivities take the loan ID as a parameter instead of using this
    ''' field.
    ''' </summary>
    Private mlngLoanID As Integer
    ''' <summary>
    ''' Held and written as a plain integer with no range or existence check against any status
    ''' list.
    ''' </summary>
    Private mlngStatusID As Integer
    ''' <summary>
    ''' Read back from the Action column as a Short and kept as a LoanActions value; a VB enum
    ''' accepts any value of its underlying type, so a stored number outside 0 to 5 is kept
    ''' unchanged rather than rejected.
    ''' </summary>
    Private menuAction As LoanActions
    Private mstrNotes As String
    Private mstrUserLogin As String
    Private mstrComputer As String
    Private mstrIPAddress As String
    ''' <summary>
    ''' Nothing in this class fills this in automatically, so AddNew writes whatever the caller set,
    ''' or the default Date value if it was never assigned.
    ''' </summary>
    Private mdteTimeStamp As Date

    ''' <summary>
    ''' These numbers are what the Action column stores, so renumbering or reordering members
    ''' changes the meaning of rows already saved.
    ''' </summary>
    Public Enum LoanActions
        Loan_Created = 0
        Loan_Edited = 1
        Loan_Deleted = 2
        Loan_Printed = 3
        Loan_Searched = 4
        Loan_Changed_Status = 5
    End Enum
#Region " INTERFACE EVENTS "
    ''' <summary>
    ''' Refresh is raised by RefreshMembers, NotFound and Loaded by Load, NotSaved by SaveChanges,
    ''' Added by AddNew, and Deleted by Delete, Kill and DeleteActivities.
    ''' </summary>
    Public Event Refresh()
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    ''' <summary>
    ''' Saved is raised by SaveChanges once the row is written, and AddNew raises it once before
    ''' Added.
    ''' </summary>
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()
#End Region

    ''' <summary>
    ''' The object starts unsynchronised, so SaveChanges raises NotSaved until Load, RefreshMembers
    ''' or AddNew (through SaveMembers) sets IsSynchronised.
    ''' </summary>
    Public Sub New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        IsDirty = False
        IsSynchronised = False
    End Sub

#Region " INTERFACE PROPERTIES  "
    ''' <summary>
    ''' Every setter marks the object dirty even when the value is unchanged; changing ActivityID
    ''' also changes IsNew and so decides whether Update inserts or saves.
    ''' </summary>
    Public Property [ActivityID]() As Integer
        Get
            ActivityID = mlngActivityID
        End Get
        Set(ByVal Value As Integer)
            mlngActivityID = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [LoanID]() As Integer
        Get
            LoanID = mlngLoanID
        End Get
        Set(ByVal Value As Integer)
            mlngLoanID = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [StatusID]() As Integer
        Get
            StatusID = mlngStatusID
        End Get
        Set(ByVal Value As Integer)
            mlngStatusID = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [Action]() As LoanActions
        Get
            Action = menuAction
        End Get
        Set(ByVal Value As LoanActions)
            menuAction = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [Notes]() As String
        Get
            Notes = mstrNotes
        End Get
        Set(ByVal Value As String)
            mstrNotes = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [UserLogin]() As String
        Get
            UserLogin = mstrUserLogin
        End Get
        Set(ByVal Value As String)
            mstrUserLogin = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [Computer]() As String
        Get
            Computer = mstrComputer
        End Get
        Set(ByVal Value As String)
            mstrComputer = Value
            IsDirty = True
        End Set
    End Property
    Public Property [IPAddress]() As String
        Get
            IPAddress = mstrIPAddress
        End Get
        Set(ByVal Value As String)
            mstrIPAddress = Value
            IsDirty = True
        End Set
    End Property
    Public Property [TimeStamp]() As Date
        Get
            TimeStamp = mdteTimeStamp
        End Get
        Set(ByVal Value As Date)
            mdteTimeStamp = Value
            SetIsDirty(True)
        End Set
    End Property
    ''' <summary>
    ''' An ActivityID of 0 means the entry has not been stored yet; a freshly constructed object has
    ''' 0, so its first Update goes through AddNew.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        Get
            IsNew = IIf(mlngActivityID = 0, True, False)
        End Get
    End Property
#End Region

#Region " INTERFACE METHODS  "
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Loads the current record ready for editing
    ''' </summary>
    ''' <returns>TRUE on success</returns>
    ''' -----------------------------------------------------------------------------
    Public Function Load(Optional ByRef lngActivityID As Integer = 0) As Boolean
        ' Any failure jumps to ErrLabel, which re-raises with this class's own error number and
        ' source so callers see one error shape per method.
        On Error GoTo ErrLabel
        ' The Nothing test and the State test are kept as separate Ifs because VB's Or does not
        ' short-circuit, and reading State on Nothing would fail.
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        ' The parameter is ByRef, so when 0 is passed in a variable, the caller's variable is also
        ' replaced with the current ActivityID.
        If lngActivityID = 0 Then
            lngActivityID = mlngActivityID 'use current record
        End If
        ' On an empty recordset the function leaves with its default False and raises neither
        ' Loaded nor NotFound.
        If TableTemp.BOF And TableTemp.EOF Then
            Exit Function 'must be empty!
        End If

        ' Find with a skip of 0 searches forward from the current row, so the cursor is moved to
        ' the first row to make the whole recordset searchable.
        TableTemp.MoveFirst()

        'find the first record
        TableTemp.Find("ActivityID = " & lngActivityID, 0, _
            ADODB.SearchDirectionEnum.adSearchForward)

        ' A failed forward Find leaves the recordset past its last row, so testing EOF()
        ' afterwards tells whether the ID was found.
        NoMatch = EOF()

        If Not NoMatch Then
            'retrieve the members
            RefreshMembers()
            Load = True
            IsSynchronised = True
            ' Cleared after RefreshMembers so freshly loaded values do not count as unsaved edits.
            IsDirty = False

            RaiseEvent Loaded()
        Else
            RaiseEvent NotFound()
            Load = False
            ' IsSynchronised is cleared on a miss, so a later SaveChanges raises NotSaved instead
            ' of writing to whatever row the cursor is on.
            IsSynchronised = False
        End If

ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 8, TypeName(Me) & ".Load", _
            "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function  'Load
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks if the given activity record exists
    ''' </summary>
    ''' <returns>TRUE if the record exists</returns>
    ''' -----------------------------------------------------------------------------
    Public Function Exists(Optional ByRef lngActivityID As Integer = 0) As Boolean
        ' A separate recordset from gdbMain is used, so the check never moves TableTemp's cursor
        ' or changes the loaded members.
        Dim rsTemp As ADODB.Recordset

        On Error GoTo ErrLabel

        If lngActivityID = 0 Then
            lngActivityID = mlngActivityID 'use current record
        End If

        ' Any returned row means the ID exists; an empty result sets both BOF and EOF.
        rsTemp = gdbMain.Execute("SELECT DISTINCT ActivityID FROM LoanActivities WHERE ActivityID = " & lngActivityID)

        If rsTemp.BOF And rsTemp.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If

        ' Besides returning the answer, this also leaves the shared NoMatch flag set for other
        ' code that reads it.
        Exists = Not NoMatch

ExitLabel:
        ' Errors are ignored during cleanup, so a failing Close or dispose does not raise a second
        ' error.
        On Error Resume Next
        rsTemp.Close()
        rsTemp.dispose()
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 18, TypeName(Me) & ".Exists", _
            "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel

    End Function  'Exists 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves the member values from the recordset.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo ErrLabel

        ' Either flag alone means there is no current row to copy from, hence Or here rather than
        ' the And used for the empty test in Load.
        If TableTemp.BOF Or TableTemp.EOF Then Exit Sub

        With TableTemp

            ' Each column is converted by GetField to the member's type; Action is read as Short
            ' and then held as a LoanActions value.
            mlngActivityID = GetField(.Fields("ActivityID"), VariantType.Integer)
            mlngLoanID = GetField(.Fields("LoanID"), VariantType.Integer)
            mlngStatusID = GetField(.Fields("StatusID"), VariantType.Integer)
            menuAction = GetField(.Fields("Action"), VariantType.Short)
            mstrNotes = GetField(.Fields("Notes"), VariantType.String)
            mstrUserLogin = GetField(.Fields("UserLogin"), VariantType.String)
            mstrIPAddress = GetField(.Fields("IPAddress"), VariantType.String)
            mstrComputer = GetField(.Fields("Computer"), VariantType.String)
            mdteTimeStamp = GetField(.Fields("TimeStamp"), VariantType.Date)


            'make sure the state of the class is back to normal
            IsSynchronised = True

            ' Raised only after every member is copied, so Refresh handlers see the new values.
            RaiseEvent Refresh()

        End With

ExitLabel:
        Exit Sub
ErrLabel:
        ' When the global flag is set, a failing field is skipped and copying continues with the
        ' next line, which can leave the members partly refreshed.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, TypeName(Me) & ".RefreshMembers", _
            "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel

    End Sub  'RefreshMembers
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Updates the current record if it exists or creates a new one if it doesn't
    ''' exist
    ''' </summary>
    ''' <returns> TRUE on Success </returns>
    ''' -----------------------------------------------------------------------------
    Public Function Update() As Boolean
        On Error GoTo ErrLabel
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        ' The choice between insert and update rests only on ActivityID: 0 goes to AddNew, and the
        ' result is True when AddNew returns a nonzero ID.
        If IsNew Then
            Update = (AddNew() <> 0)
        Else
            ' SaveChanges writes nothing unless synchronised, so the flag is set first;
            ' ForceUpdate makes it look up the row by ActivityID and write even when nothing is
            ' dirty.
            IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".Update", _
           "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function  'Update
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Delete Data for Current Record from the Activity Table on the Loan
    ''' </summary>
    ''' <returns> TRUE on Success </returns>
    ''' -----------------------------------------------------------------------------
    Public Function Delete(Optional ByRef ActivityID As Integer = 0) As Boolean
        ' Deletion runs as a direct statement on the connection; the row count comes back through
        ' the RecordsAffected argument.
        Dim lngRows As Integer
        On Error GoTo ErrLabel
        If ActivityID = 0 Then
            ActivityID = mlngActivityID
        End If
        gdbMain.Execute("DELETE FROM LoanActivities WHERE ActivityID = " & ActivityID, _
             lngRows)
        ' The open recordset is requeried so it no longer shows the removed row; a closed or
        ' absent one is left alone.
        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If
        ' Only exactly one removed row counts as success; with zero rows the result is False, no
        ' event is raised, and the in-memory members are not changed.
        If lngRows = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".Delete", _
            "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Delete All Data in LoanActivities Table on the Loan
    ''' </summary>
    ''' <returns> TRUE on Success </returns>
    ''' -----------------------------------------------------------------------------
    Public Function DeleteAll() As Boolean
        Dim lngRows As Integer
        On Error GoTo ErrLabel
        ' Removes every entry in the table for all loans; the result is True when at least one row
        ' went, and no Deleted event is raised.
        gdbMain.Execute("DELETE FROM LoanActivities", lngRows)
        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If
        If lngRows > 0 Then
            DeleteAll = True
        End If
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".DeleteAll", _
            "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Deletes the current record!
    ''' </summary>
    ''' <returns>TRUE on success</returns>
    ''' -----------------------------------------------------------------------------
    Public Function Kill(Optional ByRef ActivityID As Integer = 0) As Boolean
        ' Unlike Delete, this removes the row through TableTemp's cursor rather than with an SQL
        ' statement.
        On Error GoTo ErrLabel
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If ActivityID = 0 Then
            ActivityID = mlngActivityID 'use current record
        End If

        ' An empty recordset returns False without raising any event.
        If TableTemp.BOF And TableTemp.EOF Then
            Exit Function 'must be empty!
        End If

        ' The same MoveFirst-then-Find sequence as Load, so the search covers every row.
        TableTemp.MoveFirst()

        'find the first record
        TableTemp.Find("ActivityID = " & ActivityID, 0, _
            ADODB.SearchDirectionEnum.adSearchForward)

        If Not EOF() Then
            ' Only the row the Find landed on is removed; the recordset is not requeried
            ' afterwards.
            TableTemp.Delete(ADODB.AffectEnum.adAffectCurrent)

            Kill = True
            RaiseEvent Deleted()
        End If
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".Destroy", _
            "Data Engine Misbehaved on Destroy, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function  'Kill
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Adds a new record to the table
    ''' </summary>
    ''' <returns> Returns the ID of the new record if successful, otherwise Zero </returns>
    ''' <remarks> 
    ''' Does not change the row cursor position. Does not alter current record.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Function AddNew() As Integer
        On Error GoTo ErrLabel
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        'create a new record and save the values
        TableTemp.AddNew()
        ' SaveMembers writes every column except ActivityID, so after the row is committed with
        ' TableTemp.Update the key is read back from that row.
        SaveMembers()
        TableTemp.Update()
        With TableTemp
            ' After this the object is no longer new, so, for example, if the row comes back with
            ' ID 42, IsNew turns False and a second Update call goes through SaveChanges for row
            ' 42.
            mlngActivityID = GetField(.Fields("ActivityID"), VariantType.Integer)
        End With
        AddNew = mlngActivityID 'Return PK Value
        ' Marked clean because the stored row now matches the members.
        IsDirty = False 'easy created and saved

        RaiseEvent Saved()
        RaiseEvent Added()
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 3, TypeName(Me) & ".AddNew", _
            "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function  'AddNew()
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Saves any changes to the current record or raises the event NOTSAVED if no
    ''' record is current.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        On Error GoTo ErrLabel

        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        ' Without a prior Load, RefreshMembers or AddNew nothing is written and only NotSaved is
        ' raised.
        If Not IsSynchronised Then
            RaiseEvent NotSaved()
        Else
            ' When the object is neither dirty nor forced, the call returns quietly with no event.
            If IsDirty Or ForceUpdate Then
                ' Without ForceUpdate the write goes to whatever row TableTemp currently points
                ' at, which relies on an earlier Load having positioned the cursor on this entry.
                If ForceUpdate Then
                    TableTemp.MoveFirst()
                    TableTemp.Find("ActivityID = " & mlngActivityID, 0, _
                        ADODB.SearchDirectionEnum.adSearchForward)
                End If
                ' If the row can no longer be found, nothing is saved, no event is raised, and
                ' IsDirty stays as it was.
                NoMatch = EOF()
                If Not NoMatch Then
                    SaveMembers()
                    TableTemp.Update()
                    IsDirty = False
                    RaiseEvent Saved()
                End If
            End If
        End If

ExitLabel:
        Exit Sub
ErrLabel:
        Err.Raise(vbObjectError + 4, TypeName(Me) & ".SaveChanges", _
            "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel

    End Sub  'SaveChanges
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Saves the member values to the current record, do not call directly, use
    ''' SAVECHANGES or ADDNEW instead.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SaveMembers()
        On Error GoTo ErrLabel

        ' Writes into TableTemp's current row, which must be either a fresh AddNew row or the
        ' found record; the caller then commits with TableTemp.Update.
        With TableTemp


            ' Only the columns listed here are written; ActivityID is left to the stored row.
            PutField(.Fields("LoanID"), mlngLoanID, 0)
            PutField(.Fields("StatusID"), mlngStatusID, 0)
            PutField(.Fields("Action"), menuAction, 0)
            PutField(.Fields("Notes"), mstrNotes, 0)
            PutField(.Fields("UserLogin"), mstrUserLogin, 0)
            PutField(.Fields("IPAddress"), mstrIPAddress, 0)
            PutField(.Fields("Computer"), mstrComputer, 0)
            PutField(.Fields("TimeStamp"), mdteTimeStamp, 0)
            'make sure the state of the class is back to normal
            IsSynchronised = True

        End With
ExitLabel:
        Exit Sub
ErrLabel:
        ' As in RefreshMembers, the global flag lets a failing column be skipped, so a row may be
        ' committed with some columns unwritten.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, TypeName(Me) & ".SaveMembers", _
            "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel

    End Sub

    '***********************************************************
    'Rewrite of Select Function to retieve Data to add to the
    'Datagrid.
    '***********************************************************
    Public Function SelectActivities(ByRef LoanID As Integer) As Boolean
        On Error GoTo ErrorLabel

        ' The query orders the loan's entries by ActivityID descending, so the newest entry comes
        ' first.
        SQL = "SELECT * FROM LoanActivities WHERE LoanID = " & LoanID & " ORDER BY ActivityID DESC;"
        ' The result depends on EOF() after the query text is assigned.
        NoMatch = EOF()
        ' When entries exist, the cursor moves to the first one, which has the highest ActivityID
        ' for that loan.
        If Not NoMatch Then MoveFirst(IDBServer.PropertyRefresh.Refresh_All)

        SelectActivities = Not NoMatch

GoodExit:
        Exit Function
ErrorLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".SelectActivities", _
           "Data Engine Misbehaved on Select, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume GoodExit

    End Function
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Delete Data for Record from the Activity Table on the Loan
    ''' </summary>
    ''' <returns> TRUE on Success </returns>
    ''' -----------------------------------------------------------------------------
    Public Function DeleteActivities(ByRef LoanID As Integer) As Boolean
        Dim lngRows As Integer
        On Error GoTo ErrLabel

        ' Removes every entry for the given loan in one statement.
        gdbMain.Execute("DELETE FROM LoanActivities WHERE LoanID = " & LoanID, lngRows)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        ' The result is True and Deleted is raised once when any rows were removed, however many;
        ' a loan with no entries returns False.
        If lngRows > 0 Then
            DeleteActivities = True
            RaiseEvent Deleted()
        End If

ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".DeleteActivities", _
            "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function
#End Region

End Class
