Option Strict Off
Option Explicit On
Public Class InsuranceDefault
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Table name handed to the base class in the constructor. The SQL in Exists, Delete and
    ''' DeleteAll spells the same table name out itself, so a rename must change both places.
    ''' </summary>
    Private Const cstTableName As String = "InsuranceDefaults"
    ''' <summary>
    ''' Ends with WHERE, so anything that uses it must append a condition before running it.
    ''' </summary>
    Private Const cstDefaultQuery As String = "SELECT * FROM InsuranceDefaults WHERE "

    ''' <summary>
    ''' Refresh fires after members are read from a record. Loaded or NotFound fires after Load's
    ''' search, Saved from SaveChanges and AddNew, Added after AddNew, Deleted after Delete or
    ''' Kill, and NotSaved when SaveChanges finds the object unsynchronised.
    ''' </summary>
    Public Event Refresh()
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()

    ''' <summary>
    ''' Key of the record. Zero means it has not been stored yet (see IsNew), and AddNew fills it
    ''' from the new row.
    ''' </summary>
    Private mlngDefaultID As Integer
    Private mstrName As String
    Private mcurPremium As Decimal
    Private mlngPeriod As Integer
    Private mlngSpread As Integer

    ''' <summary>
    ''' Read and written as a small integer column by RefreshMembers and SaveMembers.
    ''' </summary>
    Private menuPaidWhen As Loan.PaidWhenEnum

    Public Sub New()
        MyBase.New()

        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        ' A fresh object is neither dirty nor synchronised, so SaveChanges refuses it with
        ' NotSaved until Load, RefreshMembers or SaveMembers has run.
        IsDirty = False
        IsSynchronised = False
    End Sub

    Public Property DefaultID() As Integer
        Get
            DefaultID = mlngDefaultID
        End Get
        Set(ByVal Value As Integer)
            mlngDefaultID = Value
            ' Every setter, the key's included, marks the object dirty even when the value is
            ' unchanged. SaveChanges without ForceUpdate writes only when the object is dirty.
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

    Public Property Premium() As Decimal
        Get
            Premium = mcurPremium
        End Get
        Set(ByVal Value As Decimal)
            mcurPremium = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property PaidWhen() As Loan.PaidWhenEnum
        Get
            PaidWhen = menuPaidWhen
        End Get
        Set(ByVal Value As Loan.PaidWhenEnum)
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

    Public ReadOnly Property IsNew() As Boolean
        Get
            ' Update uses this to choose between inserting through AddNew and overwriting through
            ' SaveChanges.
            IsNew = CBool(IIf(mlngDefaultID = 0, True, False))
        End Get
    End Property

    ''' <summary>
    ''' Searches the open TableTemp recordset rather than running a query, then copies the found row
    ''' into the members and leaves the cursor on it for a later SaveChanges.
    ''' </summary>
    Public Function Load(Optional ByRef DefaultID As Integer = Nothing) As Boolean

        On Error GoTo Err_Renamed

        ' The table is reopened both when it was never opened and when it has been closed.
        If TableTemp Is Nothing Then
            OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        ' An Integer's Nothing is 0, so passing 0 explicitly also falls back to the loaded key.
        ' Because the parameter is ByRef, a caller's variable holding 0 comes back holding
        ' mlngDefaultID, for example 5.
        If DefaultID = Nothing Then
            DefaultID = mlngDefaultID
        End If

        ' On an empty table Load returns False without raising NotFound and leaves the sync flags
        ' as they were.
        If (TableTemp.BOF And TableTemp.EOF) Then Exit Function

        ' Find searches forward from the current row, so without moving to the first row a record
        ' before the cursor would be missed.
        TableTemp.MoveFirst()

        'get the record
        TableTemp.Find("DefaultID = " & DefaultID)

        'Did we find the record?
        NoMatch = EOF()
        If Not NoMatch Then
            ' The cursor stays on the found row, which is the row SaveChanges writes into when it
            ' is called without ForceUpdate.
            RefreshMembers()

            Load = True
            IsSynchronised = True
            IsDirty = False
            'Bubble out an event to advertise that the record has been loaded
            RaiseEvent Loaded()
        Else
            'Notify the user that the record has not been found
            RaiseEvent NotFound()

            ' On a miss the members keep their earlier values, but IsSynchronised is cleared, so
            ' SaveChanges will refuse to save them.
            Load = False
            IsSynchronised = False
        End If

ExitSub:
        Exit Function

Err_Renamed:
        Err.Raise(vbObjectError + 8, "InsuranceDefault.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Function

    Public Function Exists(Optional ByRef DefaultID As Integer = Nothing) As Boolean
        On Error GoTo Err_Exists

        Dim lobjRecordset As ADODB.Recordset
        'If we were not provided with an ID, then choose the one loaded
        If DefaultID = Nothing Then
            DefaultID = mlngDefaultID
        End If

        'Try to open the record
        lobjRecordset = gdbMain.Execute("SELECT DefaultID FROM InsuranceDefaults WHERE DefaultID = " & DefaultID)

        If lobjRecordset.BOF And lobjRecordset.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If

        Exists = Not NoMatch
ExitProc:
        ' Errors while closing are ignored, so a failed query cannot raise a second error here.
        On Error Resume Next
        lobjRecordset.Close()
        lobjRecordset.dispose()
        Exit Function

Err_Exists:

        Err.Raise(vbObjectError + 18, "InsuranceDefault.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitProc

    End Function

    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo Err_Renamed

        ' With the cursor off any record nothing is read, and IsSynchronised and the Refresh event
        ' are left alone.
        If (TableTemp.BOF Or TableTemp.EOF) Then Exit Sub

        With TableTemp
            mlngDefaultID = ADOMOD.GetField(.Fields("DefaultID"), ADODB.DataTypeEnum.adInteger)
            mstrName = ADOMOD.GetField(.Fields("Name"), ADODB.DataTypeEnum.adBSTR)
            mcurPremium = ADOMOD.GetField(.Fields("Premium"), ADODB.DataTypeEnum.adDecimal)
            menuPaidWhen = ADOMOD.GetField(.Fields("PaidWhen"), ADODB.DataTypeEnum.adSmallInt)
            mlngPeriod = ADOMOD.GetField(.Fields("Period"), ADODB.DataTypeEnum.adInteger)
            mlngSpread = ADOMOD.GetField(.Fields("Spread"), ADODB.DataTypeEnum.adInteger)
        End With

        IsSynchronised = True
        RaiseEvent Refresh()
ExitSub:
        Exit Sub

Err_Renamed:
        ' With the flag set, a failing field is skipped, its member keeps its previous value and
        ' the remaining fields are still read.
        If gblnIgnoreSyncErrors = True Then
            Resume Next
        End If

        Err.Raise(vbObjectError + 13, "InsuranceDefault.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Sub

    Public Function Update() As Boolean
        'This method will either add a new record if the record is new i.e. the ID field is empty, or the method
        'will save the changes back in to the file overwriting the current data

        On Error GoTo Err_Renamed

        If TableTemp Is Nothing Then
            OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        ' For example, an object built with New and given a name has ID 0 and is inserted; once
        ' loaded with ID 5 it is overwritten in place.
        If IsNew Then
            ' AddNew returns the new key, and any nonzero key converts to True.
            If AddNew() Then Update = True
        Else
            ' Marks the object synchronised so that SaveChanges does not raise NotSaved; the
            ' forced save then finds the row by mlngDefaultID rather than trusting the cursor.
            IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If


ExitSub:
        Exit Function

Err_Renamed:
        Err.Raise(vbObjectError + 10, "Fee.Update", "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Function

    Public Function Delete(Optional ByRef DefaultID As Integer = Nothing) As Boolean
        On Error GoTo Err_Delete

        Dim llngRecordsAffected As Integer
        If DefaultID = Nothing Then
            DefaultID = mlngDefaultID
        End If

        ' The second argument receives the number of rows the DELETE removed.
        gdbMain.Execute("DELETE FROM InsuranceDefaults WHERE DefaultID = " & DefaultID, llngRecordsAffected)
        If Not TableTemp Is Nothing Then
            ' The open recordset is requeried so that it no longer shows the deleted row to Load,
            ' Kill or SaveChanges.
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        ' Only an exact single-row delete counts. An unknown ID gives False and no event. The
        ' members keep the deleted record's values, so IsNew stays False.
        If llngRecordsAffected = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If
ExitSub:
        Exit Function

Err_Delete:
        Err.Raise(vbObjectError + 10, "InsuranceDefault.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Function

    Public Function DeleteAll() As Boolean
        On Error GoTo Err_DeleteAll

        Dim llngRecordsAffected As Integer

        gdbMain.Execute("DELETE FROM InsuranceDefaults", llngRecordsAffected)
        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        ' An already empty table returns False even though nothing failed, and no Deleted event is
        ' raised on either outcome.
        If llngRecordsAffected > 0 Then
            DeleteAll = True
        End If
ExitSub:
        Exit Function

Err_DeleteAll:
        Err.Raise(vbObjectError + 10, "InsuranceDefault.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Function

    ''' <summary>
    ''' Deletes through the open recordset after a Find, unlike Delete, which runs SQL. An empty
    ''' table or an unknown ID returns False without an event.
    ''' </summary>
    Public Function Kill(Optional ByRef DefaultID As Integer = Nothing) As Boolean

        On Error GoTo Err_Renamed

        'if no data has been open then open it
        If TableTemp Is Nothing Then
            OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        If DefaultID = Nothing Then
            DefaultID = mlngDefaultID
        End If

        If (TableTemp.BOF And TableTemp.EOF) Then Exit Function

        With TableTemp
            .MoveFirst()

            'get the record
            .Find("DefaultID = " & DefaultID)

            'Did we find the record?
            If Not EOF() Then
                ' Removes only the row Find landed on.
                .Delete(ADODB.AffectEnum.adAffectCurrent)
                Kill = True
                RaiseEvent Deleted()
            End If
        End With

ExitSub:
        Exit Function

Err_Renamed:
        Err.Raise(vbObjectError + 10, "InsuranceDefault.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Function

    Public Function AddNew() As Integer
        'This method adds a new record to the Data

        On Error GoTo Err_Renamed

        If TableTemp Is Nothing Then
            OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If
        'Add a new record
        TableTemp.AddNew()

        'Save the members back in to the record
        SaveMembers()

        TableTemp.Update()

        'Set out return value to the ID key of the new record
        With TableTemp
            ' The key is read back after the row has been committed, so mlngDefaultID becomes
            ' nonzero and IsNew turns False.
            mlngDefaultID = ADOMOD.GetField(.Fields("DefaultID"), ADODB.DataTypeEnum.adInteger)
        End With
        AddNew = mlngDefaultID

        IsDirty = False
        ' Subscribers see Saved and then Added for one insert.
        RaiseEvent Saved()
        RaiseEvent Added()

ExitSub:
        Exit Function

Err_Renamed:
        Err.Raise(vbObjectError + 3, "InsuranceDefault.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Function

    'This method will save the changes made to the insurance default back to the data file. If the member variables have not yet been sent to the data layer
    'or the data is not currently synchronised with the member variables then the changes will not be saved unless Force Update is set to true
    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        On Error GoTo Err_Renamed

        If TableTemp Is Nothing Then
            OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If
        If Not IsSynchronised Then
            RaiseEvent NotSaved()
        ElseIf IsDirty Or ForceUpdate Then
            ' Without ForceUpdate the write goes into whatever row TableTemp currently points to,
            ' so it relies on the cursor still being where Load left it.
            If ForceUpdate Then
                TableTemp.MoveFirst()
                'get the record
                TableTemp.Find("DefaultID = " & mlngDefaultID)
            End If

            ' If the forced Find reached the end because the key is gone, nothing is written and
            ' no event is raised.
            NoMatch = EOF()
            If Not NoMatch Then
                'Save the members back in to the open record
                SaveMembers()

                TableTemp.Update()
                IsDirty = False
                RaiseEvent Saved()
            End If
        End If

ExitSub:
        Exit Sub

Err_Renamed:
        Err.Raise(vbObjectError + 4, "InsuranceDefault.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub

    End Sub

    Private Sub SaveMembers()
        On Error GoTo Err_Renamed

        With TableTemp
            ' DefaultID is never written here; the key stays whatever the row already holds.
            ADOMOD.PutField(.Fields("Name"), mstrName, 0)
            ADOMOD.PutField(.Fields("Premium"), mcurPremium, 0)
            ADOMOD.PutField(.Fields("PaidWhen"), menuPaidWhen, 0)
            ADOMOD.PutField(.Fields("Period"), mlngPeriod, 0)
            ADOMOD.PutField(.Fields("Spread"), mlngSpread, 0)
        End With

        ' Writing the fields counts as synchronising, even though the row is committed only by the
        ' caller's Update.
        IsSynchronised = True

ExitSub:
        Exit Sub

Err_Renamed:
        ' With the flag set, a field that fails to write is skipped and the remaining fields are
        ' still written.
        If gblnIgnoreSyncErrors = True Then
            Resume Next
        End If

        Err.Raise(vbObjectError + 19, "InsuranceDefault.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & (ControlChars.CrLf) & "Description: " & Err.Description)
        Resume ExitSub
    End Sub

End Class
