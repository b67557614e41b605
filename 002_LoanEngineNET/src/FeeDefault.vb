Option Strict Off
Option Explicit On
''' <summary>
''' Represents one row of the FeeDefaults table, holding its name, charge, paid-when setting, period
''' and spread, and keeps that row in step with the database through the base class's shared
''' recordset, TableTemp. Load and RefreshMembers copy a found row into the private fields. Update
''' picks between AddNew, for an object whose ID is still zero, and SaveChanges, for an object that
''' already has an ID; both route writes through SaveMembers. Exists, Delete and DeleteAll run their
''' own SQL against gdbMain rather than through TableTemp, while Kill deletes through TableTemp. The
''' IsDirty and IsSynchronised flags decide whether SaveChanges writes, and events tell listeners
''' when each step succeeds or finds nothing.
''' </summary>
Public Class FeeDefault
    Inherits LoanEngineNET.EngineDataClassBase

    ''' <summary>
    ''' Handed to the base class in the constructor as its TableName; the SQL strings in Exists,
    ''' Delete and DeleteAll name the same table directly rather than using this constant.
    ''' </summary>
    Private Const cstTableName As String = "FeeDefaults"

    ''' <summary>
    ''' The text stops at WHERE, so any use of it has to append a condition before the query is
    ''' valid.
    ''' </summary>
    Const cstDefaultQuery As String = "SELECT * FROM FeeDefaults WHERE "
    '---------------------------------------------------------------------------------------
    ' Procedure : Class_Initialize
    ' Date      : 09/10/2002
    ' Purpose   : Sets required constants and other pre-setup functions for the class
    '---------------------------------------------------------------------------------------
    '
    Public Sub New()
        ' Table name and default query are handed to the base class before anything else runs, so
        ' that every later OpenTable call targets FeeDefaults.
        Me.TableName = cstTableName
        Me.DefaultQuery = cstDefaultQuery
        ' A fresh object starts clean and not synchronised, so calling SaveChanges directly on it
        ' raises NotSaved; Load, AddNew, RefreshMembers or Update must set IsSynchronised first.
        IsDirty = False
        IsSynchronised = False
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : Properties
    ' Date      : 09/10/2002
    ' Purpose   : Local variables that hold the property values
    '---------------------------------------------------------------------------------------
    '
    Private mlngDefaultID As Integer
    ''' <summary>
    ''' Backing fields are filled by RefreshMembers from the current row and written back by
    ''' SaveMembers; the property setters are the only paths that mark the object dirty.
    ''' </summary>
    Private mstrName As String
    Private mcurCharge As Decimal
    ''' <summary>
    ''' Read from the PaidWhen column as a small integer and held here as the enum value.
    ''' </summary>
    Private menuPaidWhen As LoanEngineNET.Loan.PaidWhenEnum
    Private mlngPeriod As Integer
    Private mlngSpread As Integer


    Public Property DefaultID() As Integer
        '---------------------------------------------------------------------------------------
        ' Procedure : DefaultID
        ' Date      : 08-05-2001
        ' Purpose   : Fee Type
        '---------------------------------------------------------------------------------------
        '
        Get
            Return mlngDefaultID
        End Get
        Set(ByVal Value As Integer)
            mlngDefaultID = Value
            ' Changing the ID also marks the object dirty. A nonzero ID makes IsNew false, so the
            ' next Update saves over that record instead of inserting.
            SetIsDirty(True)
        End Set
    End Property

    Public Property Name() As String
        '---------------------------------------------------------------------------------------
        ' Procedure : Name
        ' Date      : 08-05-2001
        '---------------------------------------------------------------------------------------
        '
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Charge() As Decimal
        '---------------------------------------------------------------------------------------
        ' Procedure : Charge
        ' Date      : 08-05-2001
        '---------------------------------------------------------------------------------------
        '
        Get
            Return mcurCharge
        End Get
        Set(ByVal Value As Decimal)
            mcurCharge = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property PaidWhen() As LoanEngineNET.Loan.PaidWhenEnum
        '---------------------------------------------------------------------------------------
        ' Procedure : PaidWhen
        ' Date      : 08-05-2001
        '---------------------------------------------------------------------------------------
        '
        Get
            Return menuPaidWhen
        End Get
        Set(ByVal Value As Loan.PaidWhenEnum)
            menuPaidWhen = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Period() As Integer
        '---------------------------------------------------------------------------------------
        ' Procedure : Period
        ' Date      : 08-05-2001
        '---------------------------------------------------------------------------------------
        '
        Get
            Return mlngPeriod
        End Get
        Set(ByVal Value As Integer)
            mlngPeriod = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Spread() As Integer
        '---------------------------------------------------------------------------------------
        ' Procedure : Spread
        ' Date      : 08-05-2001
        '---------------------------------------------------------------------------------------
        '
        Get
            Return mlngSpread
        End Get
        Set(ByVal Value As Integer)
            mlngSpread = Value
            SetIsDirty(True)
        End Set
    End Property

    '---------------------------------------------------------------------------------------
    ' Procedure : IsNew
    ' Date      : 09/10/2002
    ' Purpose   : Returns True if this object will be inserted to the database on Update
    '---------------------------------------------------------------------------------------
    '
    Public ReadOnly Property IsNew() As Boolean
        Get
            ' Zero is the only marker of a record not yet in the table. For example, ID 0 gives
            ' True and Update inserts; ID 42 gives False and Update saves over row 42.
            Return IIf(mlngDefaultID = 0, True, False)
        End Get
    End Property

    '---------------------------------------------------------------------------------------
    ' Procedure : Load
    ' Date      : 09/10/2002
    ' Purpose   : Loads an object from the database into the active recordset
    ' Notes     : Synchronises the state of the object to that in the database when found
    '---------------------------------------------------------------------------------------
    '
    Public Overloads Function Load(Optional ByRef DefaultID As Integer = Nothing) As Boolean
        ' Any failure inside Load is rethrown as error vbObjectError + 8, with the original number
        ' and description in the message.
        On Error GoTo ErrorHandler

        ' If we haven't got a table object, create a temporary one
        If TableTemp Is Nothing Then
            ' Load needs a recordset to search, so TableTemp is opened through the base class on
            ' first use.
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If DefaultID = 0 Then
            ' The parameter is ByRef, so a caller that passes a variable holding 0 gets it
            ' overwritten with the object's own ID. For example, with mlngDefaultID 7, Load(x)
            ' where x is 0 searches for DefaultID = 7 and leaves x at 7.
            DefaultID = mlngDefaultID
        End If

        ' See if the recordset is empty
        If TableTemp.BOF And TableTemp.EOF Then
            ' An empty table returns False without raising NotFound and without touching the sync
            ' flags.
            Exit Function

        Else
            ' Go to the first record (Only needed if it was an Indexed Cursor i.e. Empty)
            TableTemp.MoveFirst()

            ' Look for a matching account
            TableTemp.Find("DefaultID = " & CStr(DefaultID), , ADODB.SearchDirectionEnum.adSearchForward)
            ' ADO's Find moves forward from the current row, which is why MoveFirst comes before
            ' it, and leaves the cursor at EOF when nothing matches. That EOF state is what marks
            ' a miss here.
            NoMatch = EOF()

            If Not NoMatch Then
                ' If we've found the account then refresh the object
                ' so they're synchronised and raise the LoadedEvent
                RefreshMembers()

                ' The object has just been copied from the row, so it is marked as matching the
                ' database and not dirty. Listeners receive Refresh from RefreshMembers first,
                ' then Loaded.
                Load = True

                IsSynchronised = True
                IsDirty = False

                RaiseEvent Loaded()

            Else
                RaiseEvent NotFound()

                Load = False

                ' On a miss the private fields keep their old values, but IsSynchronised is
                ' cleared so that a later SaveChanges raises NotSaved instead of writing.
                IsSynchronised = False
            End If

        End If

ExitProc:
        Exit Function
ErrorHandler:
        ' Error codes differ per method (8 Load, 18 Exists, 13 RefreshMembers, 4 SaveChanges, 3
        ' AddNew, 19 SaveMembers, 10 for the rest), which lets callers tell which step failed.
        Err.Raise(vbObjectError + 8, "FeeDefault.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : Exists
    ' Date      : 09/10/2002
    ' Purpose   : Checks whether an Account exists in the database
    ' Notes     : Does NOT check if we've loaded anything
    '---------------------------------------------------------------------------------------
    '
    Public Overloads Function Exists(Optional ByRef DefaultID As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler

        Dim rsTemp As ADODB.Recordset

        ' If no defaultID is given then use the object's own
        If DefaultID = 0 Then
            ' Same ByRef behaviour as Load: a zero argument is replaced by the object's ID in the
            ' caller's variable.
            DefaultID = mlngDefaultID
        End If

        ' Runs a separate query rather than searching TableTemp, so the check neither moves the
        ' shared cursor nor depends on what has been loaded.
        rsTemp = Globals.gdbMain.Execute("SELECT DISTINCT DefaultID FROM FeeDefaults WHERE DefaultID = " & CStr(DefaultID))

        ' A recordset that is at both BOF and EOF holds no rows, which means the ID is absent.
        If rsTemp.BOF And rsTemp.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If

        ' Tell them if the record was found
        Exists = Not NoMatch

exitproc:
        ' Cleanup ignores errors, so closing the temporary recordset cannot hide the result or the
        ' raised error.
        On Error Resume Next
        rsTemp.Close()
        rsTemp.dispose()
        Exit Function

ErrorHandler:
        Err.Raise(vbObjectError + 18, "FeeDefault.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume exitproc
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : RefreshMembers
    ' Date      : 09/10/2002
    ' Purpose   : Overrides the procedure in the underlying class so we can
    '             load properties from the database into the object
    '---------------------------------------------------------------------------------------
    '
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo ErrorHandler

        Dim objTemp As ADODB.Recordset

        ' If it's EOF or BOF then theres no seleted record and
        ' no members to refresh - so exit
        If TableTemp.BOF Or TableTemp.EOF Then
            Exit Sub

        Else
            objTemp = TableTemp
            With Me
                ' DefaultID is read here along with the data columns, so a refresh also re-keys
                ' the object to whatever row the cursor is on.
                .mlngDefaultID = GetField(objTemp.Fields("DefaultID"), ADODB.DataTypeEnum.adInteger)
                .mstrName = GetField(objTemp.Fields("Name"), ADODB.DataTypeEnum.adBSTR)
                .mcurCharge = GetField(objTemp.Fields("Charge"), ADODB.DataTypeEnum.adDecimal)
                .menuPaidWhen = GetField(objTemp.Fields("PaidWhen"), ADODB.DataTypeEnum.adSmallInt)
                .mlngPeriod = GetField(objTemp.Fields("Period"), ADODB.DataTypeEnum.adInteger)
                .mlngSpread = GetField(objTemp.Fields("Spread"), ADODB.DataTypeEnum.adInteger)
            End With
            ' Only the local reference is released; TableTemp itself stays open for later calls.
            objTemp = Nothing

            ' Refresh sets IsSynchronised but does not clear IsDirty; Load clears IsDirty after
            ' calling this.
            IsSynchronised = True

            ' Tell the calling module that there has been a refresh
            ' So it can update any dependency
            RaiseEvent Refresh()
        End If
ExitProc:
        Exit Sub

ErrorHandler:
        ' When the global ignore flag is set, a failing field read skips to the next statement, so
        ' the remaining fields still load and the event is still raised.
        If gblnIgnoreSyncErrors Then Resume Next

        Err.Raise(vbObjectError + 13, "FeeDefault.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : Update
    ' Date      : 09/10/2002
    ' Purpose   : Used to save a current recordset
    '---------------------------------------------------------------------------------------
    '
    Public Function Update() As Boolean
        On Error GoTo ErrorHandler

        ' If we haven't got a table object, create a temporary one
        If TableTemp Is Nothing Then
            ' Update may run on an object that never loaded anything, so TableTemp is opened if it
            ' is missing and reopened if it has been closed.
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If Me.IsNew Then
            ' AddNew returns the new ID as an Integer, and this assignment converts it to Boolean,
            ' so any nonzero ID gives True.
            Update = AddNew()
        Else
            ' IsSynchronised is forced on and ForceUpdate is passed as True. Together these make
            ' SaveChanges search by ID and write even if no property changed and the object was
            ' never loaded.
            IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If

ExitProc:
        Exit Function
ErrorHandler:
        ' The error source reads Fee.Update, not FeeDefault.Update, so handlers that match on the
        ' source string need to account for that.
        Err.Raise(vbObjectError + 10, "Fee.Update", "Data Engine Misbehaved on Update, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : Delete
    ' Date      : 09/10/2002
    ' Purpose   : Used to delete a record from the database
    '---------------------------------------------------------------------------------------
    '
    Public Overloads Function Delete(Optional ByRef DefaultID As Integer = Nothing) As Boolean
        Dim intReturnValue As Integer
        On Error GoTo ErrorHandler

        If DefaultID = 0 Then
            ' The ByRef default applies here too: a zero argument becomes the object's own ID.
            DefaultID = mlngDefaultID
        End If

        ' The ID is concatenated into the SQL as an integer. intReturnValue is then read as the
        ' number of rows removed.
        gdbMain.Execute("DELETE FROM FeeDefaults WHERE DefaultID = " & DefaultID, intReturnValue)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                ' Requery makes the shared recordset drop the deleted rows, so that a later Find
                ' or Load cannot land on them.
                TableTemp.Requery()
            End If
        End If

        ' Success requires exactly one row removed. When zero rows are removed, for example an ID
        ' of 0 on a new object, the method returns False and raises no Deleted event.
        If intReturnValue = 1 Then
            Delete = True

            RaiseEvent Deleted()
        End If

ExitProc:
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "FeeDefault.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : DeleteAll
    ' Date      : 09/10/2002
    ' Purpose   : Deletes ALL records from a table
    '---------------------------------------------------------------------------------------
    '
    Public Function DeleteAll() As Boolean
        Dim intReturnValue As Integer
        On Error GoTo ErrorHandler

        ' Clears every row in the table and raises no event, unlike Delete and Kill.
        gdbMain.Execute("DELETE FROM FeeDefaults", intReturnValue)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        ' Any positive count counts as success; an already empty table returns False.
        If intReturnValue > 0 Then
            DeleteAll = True
        End If

ExitProc:
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "FeeDefault.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    Public Overloads Function Kill(Optional ByRef DefaultID As Integer = Nothing) As Boolean
        On Error GoTo ErrorHandler

        ' If we haven't got a table object, create a temporary one
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If DefaultID = 0 Then
            DefaultID = mlngDefaultID
        End If

        ' See if the recordset is empty
        If TableTemp.BOF And TableTemp.EOF Then
            ' Like Load, an empty recordset returns False silently.
            Exit Function

        Else
            ' Go to the first record (Only needed if it was an Indexed Cursor i.e. Empty)
            TableTemp.MoveFirst()

            ' Look for a matching account
            TableTemp.Find("DefaultID = " & CStr(DefaultID), , ADODB.SearchDirectionEnum.adSearchForward)

            ' If we've found the account then delete it
            ' and raise the DeletedEvent
            If Not EOF() Then
                ' Deletes the current row through the recordset rather than with SQL, so TableTemp
                ' must be open on a cursor that allows deletes.
                TableTemp.Delete()

                Kill = True

                RaiseEvent Deleted()
            End If

        End If
ExitProc:
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 10, "FeeDefault.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : AddNew
    ' Date      : 09/10/2002
    ' Purpose   : Inserts the current settings as a new record and returns the Default ID
    '---------------------------------------------------------------------------------------
    '
    Public Function AddNew() As Integer
        On Error GoTo ErrorHandler

        ' If we haven't got a table object, create a temporary one
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        ' Starts a blank row on the shared recordset. SaveMembers then fills it, and Saved and
        ' Added are raised below.
        TableTemp.AddNew()

        ' Fill the members of the recordset
        SaveMembers()
        ' The row is committed before DefaultID is read, because SaveMembers never writes
        ' DefaultID and the value is available only after the database stores the row.
        TableTemp.Update()

        ' Get back the ID that's been created
        With Me
            ' The new ID is read back from the row itself, which takes the object out of the IsNew
            ' state for all later Updates.
            .mlngDefaultID = GetField(TableTemp.Fields("DefaultID"), ADODB.DataTypeEnum.adInteger)
        End With
        AddNew = mlngDefaultID

        ' A fresh insert leaves the object clean, and SaveMembers has already marked it
        ' synchronised.
        IsDirty = False

        ' Tell the calling module that there has been a change in the data
        RaiseEvent Saved()
        RaiseEvent Added()

ExitProc:
        Exit Function
ErrorHandler:
        Err.Raise(vbObjectError + 3, "FeeDefault.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : SaveChanges
    ' Date      : 09/10/2002
    ' Purpose   : Saves the current settings to the current recordset
    ' Notes     : Unlike saveMembers , it checks if the record has moved
    '             If ForceUpdate is true then saveChanges finds and updates the correct record
    '----------------------------------------------------------------------------------------
    '
    Public Overloads Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        On Error GoTo ErrorHandler

        ' If we haven't got a table object, create a temporary one
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        ' If we're not in sync with the database then don't save the changes
        If Not IsSynchronised Then
            ' No write takes place; listeners learn of it only through this event, and no error is
            ' raised.
            RaiseEvent NotSaved()

            ' If we are in sync with the database or we're forcing a save then continue
        ElseIf (IsDirty Or ForceUpdate) Then
            ' If we want to force an update then move to the correct record first
            If ForceUpdate Then
                ' With ForceUpdate the target row is found again by mlngDefaultID. Without it, the
                ' write goes to whatever row the cursor is currently on, which is the loaded row
                ' only if nothing has moved TableTemp since.
                TableTemp.MoveFirst()

                ' Find the correct record
                TableTemp.Find("DefaultID = " & CStr(mlngDefaultID), , ADODB.SearchDirectionEnum.adSearchForward)
            End If

            ' See if the recordset is empty
            NoMatch = EOF()

            ' If we've found the record then save the members back to that record
            ' and raise the SavedEvent
            If Not NoMatch Then
                SaveMembers()
                TableTemp.Update()

                ' Dirty is cleared only after the row is written; if the record is not found, the
                ' flag stays set and nothing is saved.
                IsDirty = False

                RaiseEvent Saved()
            End If

        End If

ExitProc:
        Exit Sub
ErrorHandler:
        Err.Raise(vbObjectError + 4, "FeeDefault.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : SaveMembers
    ' Date      : 11-04-2002
    ' Purpose   : Commits current data to the database
    ' Note      : No checking or nothing - just saves the properties regardless to the
    '             active record.
    '---------------------------------------------------------------------------------------
    Private Sub SaveMembers()
        On Error GoTo ErrorHandler

        Dim objTemp As ADODB.Recordset

        ' Writes go to TableTemp's current row with no search. Callers must position the cursor or
        ' call AddNew first.
        objTemp = TableTemp
        With Me
            ' DefaultID is never written, so the database remains the only source of record IDs.
            PutField(objTemp.Fields("Name"), .mstrName, ADODB.DataTypeEnum.adEmpty)
            PutField(objTemp.Fields("Charge"), .mcurCharge, ADODB.DataTypeEnum.adEmpty)
            PutField(objTemp.Fields("PaidWhen"), .menuPaidWhen, ADODB.DataTypeEnum.adEmpty)
            PutField(objTemp.Fields("Period"), .mlngPeriod, ADODB.DataTypeEnum.adEmpty)
            PutField(objTemp.Fields("Spread"), .mlngSpread, ADODB.DataTypeEnum.adEmpty)
        End With
        objTemp = Nothing

        ' Marks the object synchronised after writing, even though the row is not committed until
        ' the caller runs TableTemp.Update.
        IsSynchronised = True

        ' Tell the calling module that there has been a save
ExitProc:
        Exit Sub
ErrorHandler:
        ' With the global ignore flag set, a column that fails to write is skipped and the rest
        ' are still written.
        If gblnIgnoreSyncErrors Then Resume Next

        Err.Raise(vbObjectError + 19, "FeeDefault.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : Refresh
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module everything has been refreshed
    '---------------------------------------------------------------------------------------
    '
    Public Event Refresh()

    '---------------------------------------------------------------------------------------
    ' Procedure : Loaded
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module that their query worked and some data was found
    '---------------------------------------------------------------------------------------
    '
    Public Event Loaded()

    '---------------------------------------------------------------------------------------
    ' Procedure : NotFound
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module that there was no data found by the query
    '---------------------------------------------------------------------------------------
    '
    Public Event NotFound()

    '---------------------------------------------------------------------------------------
    ' Procedure : NotSaved
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module that the item wasn't saved
    '---------------------------------------------------------------------------------------
    '
    Public Event NotSaved()

    '---------------------------------------------------------------------------------------
    ' Procedure : Saved
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module the item was saved
    '---------------------------------------------------------------------------------------
    '
    Public Event Saved()

    '---------------------------------------------------------------------------------------
    ' Procedure : Added
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module the item was added
    '---------------------------------------------------------------------------------------
    '
    Public Event Added()

    '---------------------------------------------------------------------------------------
    ' Procedure : Deleted
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module the item was deleted
    '---------------------------------------------------------------------------------------
    '
    Public Event Deleted()

    '---------------------------------------------------------------------------------------
    ' Procedure : Changed
    ' Date      : 09/10/2002
    ' Purpose   : Tells the calling module the item changed
    '---------------------------------------------------------------------------------------
    '
    Public Event Changed()

End Class
