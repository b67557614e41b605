Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class InterestProfile
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Given to the base class as TableName in the constructor, together with cstDefaultQuery
    ''' below.
    ''' </summary>
    Private Const cstTableName As String = "InterestProfiles"
    ''' <summary>
    ''' The query ends with WHERE, so any text appended to it must supply the condition.
    ''' </summary>
    Private Const cstDefaultQuery As String = "SELECT * FROM InterestProfiles WHERE "

    'support for transcription classes
    Public Event Refresh()
    ''' <summary>
    ''' NotFound is raised only by Load when Find finds no row, and NotSaved only by SaveChanges
    ''' when the object is not synchronised.
    ''' </summary>
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    ''' <summary>
    ''' Saved is raised by SaveChanges once the row is written, and AddNew raises it before Added.
    ''' </summary>
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()

    'The public interface properties for the Interest Profile object
    Private mlngProfileID As Integer
    Private mstrName As String
    Private mdteDateStamp As Date

    ''' <summary>
    ''' A new object starts unsynchronised and clean, so SaveChanges raises NotSaved until Load,
    ''' RefreshMembers or SaveMembers sets IsSynchronised.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        IsDirty = False
        IsSynchronised = False
    End Sub

    Public Property ProfileID() As Integer
        Get
            'returns ProfileID of the current record
            ProfileID = mlngProfileID
        End Get
        Set(ByVal value As Integer)
            'sets a new ProfileID, synchronisation with corrseponding recordset is
            'no longer possible
            mlngProfileID = value
            ' Every assignment marks the object dirty, even when the value is unchanged, so a
            ' later SaveChanges on a synchronised object writes the row.
            SetIsDirty(True)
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

    Public Property DateStamp() As Date
        Get
            DateStamp = mdteDateStamp
        End Get
        Set(ByVal Value As Date)
            mdteDateStamp = Value
            SetIsDirty(True)
        End Set
    End Property

    Public ReadOnly Property IsNew() As Boolean
        Get
            ' A ProfileID of 0 means no database row exists yet; Update uses this to choose
            ' between inserting and saving, so assigning a non-zero ID by hand sends Update down
            ' the save path.
            IsNew = VB.IIf(mlngProfileID = 0, True, False)
        End Get
    End Property

    ''' <summary>
    ''' An omitted or zero ProfileID falls back to mlngProfileID; because the parameter is ByRef, a
    ''' zero passed in a caller's variable is overwritten with that value.
    ''' </summary>
    Public Function Load(Optional ByRef ProfileID As Object = Nothing) As Boolean

        On Error GoTo ErrLabel

        'Enable the default error handler
        If TableTemp Is Nothing Then OpenTable()
        ' State 0 is the ADO closed state, so a closed recordset is reopened with the NonIndexed
        ' cursor type before searching.
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable(, Structures.CursorType.NonIndexed)
        End If

        If ProfileID = 0 Then ProfileID = mlngProfileID

        'Search to ensure that the record exists
        'quit if the Profile does not exist
        If (TableTemp.BOF And TableTemp.EOF) Then Exit Function

        ' ADO Find searches forward from the current row, so the cursor is moved to the first row
        ' to search the whole set; for ID 7 the criterion is "ProfileID = 7".
        TableTemp.MoveFirst()
        Call TableTemp.Find("ProfileID = " & ProfileID)
        ' An unsuccessful ADO Find leaves the cursor at end of file, so EOF() is read as no match.
        NoMatch = EOF()
        If NoMatch = False Then
            'The record matches the primary key, so refresh the
            'class members from the record
            RefreshMembers()

            Load = True
            ' The members now equal the row and are clean, so a later SaveChanges with no edits
            ' writes nothing unless ForceUpdate is passed.
            IsSynchronised = True
            IsDirty = False
            RaiseEvent Loaded()
        Else
            RaiseEvent NotFound()
            Load = False
            'reset synchronisation and exit
            IsSynchronised = False
        End If

ErrExit:

        Exit Function

ErrLabel:
        ' The original error number and description are folded into the message of a new error
        ' numbered vbObjectError + 11.
        Err.Raise(vbObjectError + 11, "InterestProfile.Load", "Data Engine Misbehaved on Load, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Function

    ''' <summary>
    ''' Queries the database through gdbMain rather than searching TableTemp, so it sees rows that
    ''' the open recordset may not hold; CLng converts the ID before it is joined into the SQL.
    ''' </summary>
    Public Function Exists(Optional ByRef ProfileID As Object = Nothing) As Boolean
        Dim rstTemp As ADODB.Recordset
        On Error GoTo ErrLabel

        If ProfileID = 0 Then ProfileID = mlngProfileID
        rstTemp = gdbMain.Execute("SELECT DISTINCT ProfileID FROM InterestProfiles WHERE ProfileID = " & CLng(ProfileID))

        ' BOF and EOF both true means the query returned no rows, so the ID does not exist.
        If (rstTemp.BOF And rstTemp.EOF) Then
            NoMatch = True
        Else
            NoMatch = False
        End If
        Exists = IIf(NoMatch = True, False, True)

ErrExit:
        ' Closing and disposing run with errors ignored, so cleanup never raises its own error.
        On Error Resume Next

        rstTemp.Close()
        CObj(rstTemp).dispose()
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 21, "InterestProfile.Exists", "Data Engine Misbehaved on Exists, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Function

    ''' <summary>
    ''' Copies only the row under the cursor; when the cursor is at BOF or EOF nothing changes,
    ''' including IsSynchronised, and no Refresh event is raised.
    ''' </summary>
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo ErrLabel

        'check that a record is available
        If TableTemp.BOF Or TableTemp.EOF Then Exit Sub

        With TableTemp
            'refresh each of the members with the current record
            'Primary Key
            mlngProfileID = GetField(.Fields("ProfileID"), ADODB.DataTypeEnum.adInteger)

            'Other members
            mstrName = GetField(.Fields("Name"), ADODB.DataTypeEnum.adBSTR)
            mdteDateStamp = GetField(.Fields("DateStamp"), ADODB.DataTypeEnum.adDate)
        End With

        'Set the synchronisation status
        IsSynchronised = True

        RaiseEvent Refresh()

ErrExit:
        Exit Sub

ErrLabel:
        ' With gblnIgnoreSyncErrors set, a failing field read is skipped, so the members can mix
        ' old and new values while IsSynchronised still becomes True.
        If gblnIgnoreSyncErrors = True Then Resume Next
        Err.Raise(vbObjectError + 31, "InterestProfile.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Sub

    Public Function Update() As Boolean

        On Error GoTo ErrLabel

        'Enable the default error handler
        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable(, Structures.CursorType.NonIndexed)
        End If

        ' A new record is inserted and the result comes from IsSuccessful applied to the new ID;
        ' for an existing record IsSynchronised is forced True so that SaveChanges does not raise
        ' NotSaved, and ForceUpdate makes it locate the row by mlngProfileID.
        If IsNew Then
            Update = IsSuccessful(AddNew())
        Else
            IsSynchronised = True
            SaveChanges(True)
            Update = (NoMatch = False)
        End If

ErrExit:
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 41, "Interest.Update", "Data Engine Misbehaved on Update, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Function

    ''' <summary>
    ''' Deletes with SQL, then requeries an open TableTemp so it no longer shows the row. It returns
    ''' True only when exactly one row was affected, and the members are kept, so IsNew stays False.
    ''' </summary>
    Public Function Delete(Optional ByRef ProfileID As Object = Nothing) As Boolean

        Dim lngRecordsAffected As Integer

        On Error GoTo ErrLabel

        If ProfileID = 0 Then ProfileID = mlngProfileID

        gdbMain.Execute("DELETE FROM InterestProfiles WHERE ProfileID = " + CStr(CLng(ProfileID)), lngRecordsAffected)
        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        If lngRecordsAffected = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If

ErrExit:
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 51, "InterestProfile.Delete", "Data Engine Misbehaved on Delete, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit


    End Function

    ''' <summary>
    ''' Removes every profile row; it returns True when at least one row went, so an empty table
    ''' gives False, and it raises no event.
    ''' </summary>
    Public Function DeleteAll() As Boolean

        Dim lngRecordsAffected As Integer

        On Error GoTo ErrLabel

        gdbMain.Execute("DELETE FROM InterestProfiles", lngRecordsAffected)
        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        If lngRecordsAffected > 0 Then DeleteAll = True

ErrExit:
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 61, "InterestProfile.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Function

    ''' <summary>
    ''' Removes the row through the recordset instead of SQL, using the same first-row Find as Load;
    ''' a missing ID or an empty set returns False with no event.
    ''' </summary>
    Public Function Kill(Optional ByRef ProfileID As Object = Nothing) As Boolean

        'this function deletes a record from the Profile
        'table and the recordset

        On Error GoTo ErrLabel

        'Enable the default error handler
        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable(, Structures.CursorType.NonIndexed)
        End If

        If ProfileID = 0 Then ProfileID = mlngProfileID

        'Search to ensure that the record exists
        'quit if the Profile does not exist
        If (TableTemp.BOF And TableTemp.EOF) Then Exit Function

        TableTemp.MoveFirst()
        TableTemp.Find("ProfileID = " & ProfileID)
        NoMatch = EOF()
        If NoMatch = False Then
            TableTemp.Delete(ADODB.AffectEnum.adAffectCurrent)
            Kill = True
            RaiseEvent Deleted()
        End If

ErrExit:
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 51, "InterestProfile.Kill", "Data Engine Misbehaved on Kill, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit


    End Function

    ''' <summary>
    ''' Inserts a row whatever IsNew says. SaveMembers does not write ProfileID, so the key is read
    ''' back after TableTemp.Update; if that returns 42, then 42 becomes both mlngProfileID and the
    ''' result, and IsNew turns False.
    ''' </summary>
    Public Function AddNew() As Integer

        On Error GoTo ErrLabel

        'Enable the default error handler
        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable(, Structures.CursorType.NonIndexed)
        End If

        'add a new record to the table, note that the table may be empty
        TableTemp.AddNew()

        'write the new record
        SaveMembers()

        'update the table
        TableTemp.Update()

        'get the new record number
        mlngProfileID = GetField(TableTemp.Fields("ProfileID"), ADODB.DataTypeEnum.adInteger)

        'set the fiddle : ensure that it's called after a successful addnew
        AddNew = mlngProfileID
        ' IsSynchronised was already set True by SaveMembers, so the new object can be saved
        ' without calling Load first.
        IsDirty = False

        ' Raise events.
        RaiseEvent Saved()
        RaiseEvent Added()

ErrExit:
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 71, "InterestProfile.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Function

    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        On Error GoTo ErrLabel

        'Enable the default error handler
        If TableTemp Is Nothing Then OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable(, Structures.CursorType.NonIndexed)
        End If

        'Update the current record
        If IsSynchronised = False Then
            RaiseEvent NotSaved()
        ElseIf (IsDirty = True Or ForceUpdate = True) Then

            ' Search the recordset for the current record.
            If ForceUpdate = True Then
                ' Without ForceUpdate the cursor is not moved, so the save goes to whatever row
                ' TableTemp is currently on, usually the one Load found.
                With TableTemp
                    .MoveFirst()
                    .Find("ProfileID = " & mlngProfileID)
                End With
            End If

            ' When the forced Find misses, nothing is written and no event is raised.
            NoMatch = EOF()
            If NoMatch = False Then
                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                RaiseEvent Saved()
            End If
        End If

ErrExit:
        Exit Sub

ErrLabel:
        Err.Raise(vbObjectError + 81, "InterestProfile.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Sub

    ''' <summary>
    ''' Writes Name and DateStamp into the current or pending row but never ProfileID; the caller
    ''' must then call TableTemp.Update to store them.
    ''' </summary>
    Private Sub SaveMembers()
        On Error GoTo ErrLabel

        With TableTemp
            PutField(.Fields("Name"), mstrName, ADODB.DataTypeEnum.adBSTR)
            PutField(.Fields("DateStamp"), mdteDateStamp, ADODB.DataTypeEnum.adDate)
        End With

        'Set the synchronisation status
        IsSynchronised = True


ErrExit:
        Exit Sub

ErrLabel:
        If gblnIgnoreSyncErrors = True Then Resume Next
        Err.Raise(vbObjectError + 91, "InterestProfile.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Sub

    Public Function SelectInterestProfiles(ByRef LoanID As Integer) As Boolean

        On Error GoTo ErrLabel

        ' Only assigns the SQL text, ordered so the highest ProfileID comes first; the result is
        ' then read through the inherited EOF() and MoveFirst().
        SQL = "SELECT * FROM InterestProfiles WHERE ProfileID IN (SELECT InterestProfileID FROM Loans WHERE LoanID = " & LoanID & ") ORDER BY ProfileID DESC;"

        NoMatch = EOF()
        If NoMatch = False Then
            MoveFirst()
        End If
        ' True when at least one profile matched the loan, with the cursor on the first row.
        SelectInterestProfiles = (NoMatch = False)

ErrExit:
        Exit Function

ErrLabel:
        Err.Raise(vbObjectError + 101, "InterestProfile.SelectInterestProfiles", "Data Engine Misbehaved on Select, Error Number: [" + CStr(Err.Number) + "]" + vbNewLine + "Description: " + Err.Description)
        Resume ErrExit

    End Function

    ''' <summary>
    ''' Delegates to a new Interest object; it removes that profile's interest entries, not the
    ''' profile row itself.
    ''' </summary>
    Public Function DeleteInterests(ByRef ProfileID As Integer) As Boolean

        Dim clsInterest As Interest

        clsInterest = New Interest
        DeleteInterests = clsInterest.DeleteInterests(ProfileID)

    End Function

    ''' <summary>Releases the template's recordset once a collection has copied its rows.</summary>
    Public Sub Declass()
        DisConnect()
    End Sub

End Class
