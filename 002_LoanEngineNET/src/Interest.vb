Partial Public Class Interest
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Table name and query prefix passed to the base class in the constructor; the prefix ends in
    ''' WHERE, so a condition has to be appended to it before it forms a whole statement.
    ''' </summary>
    Private Const cstTableName As String = "Interests"
    Private Const cstDefaultQuery As String = "SELECT * FROM Interests WHERE "

    ''' <summary>
    ''' Declaration order gives Zero_Interest the value 0, Default_Interest 1 and Fixed_Interest 2;
    ''' these are the values passed to PutField for the InterestType column, so reordering the
    ''' members changes what a stored value maps back to.
    ''' </summary>
    Public Enum InterestTypeEnum
        Zero_Interest
        Default_Interest
        Fixed_Interest
    End Enum

    ''' <summary>
    ''' Refresh follows every RefreshMembers copy, NotFound comes from Load on a miss, NotSaved
    ''' comes from SaveChanges on an unsynchronised object, and Saved comes from SaveChanges and
    ''' AddNew once the row is written.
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
    ''' One field per table column; an mlngInterestID of 0 marks an entry not yet inserted, which is
    ''' what IsNew tests.
    ''' </summary>
    Dim mlngInterestID As Integer
    Dim mlngProfileID As Integer
    Dim mstrName As String
    Dim mlngPeriod As Integer
    Dim mdblInterestRate As Double
    Dim menuInterestType As InterestTypeEnum
    Dim mdteInterestDate As Date

    ''' <summary>
    ''' Starts clean but unsynchronised, so SaveChanges raises NotSaved until Load, RefreshMembers,
    ''' SaveMembers or Update has set IsSynchronised.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.TableName = cstTableName
        Me.DefaultQuery = cstDefaultQuery
        Me.IsDirty = False
        Me.IsSynchronised = False
    End Sub

    ''' <summary>
    ''' Every setter marks the object dirty, even when the value is unchanged; setting InterestId to
    ''' 0 turns the next Update into an insert.
    ''' </summary>
    Public Property InterestId() As Integer
        Get
            InterestId = Me.mlngInterestID
        End Get
        Set(ByVal Value As Integer)
            Me.mlngInterestID = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property ProfileID() As Integer
        Get
            ProfileID = Me.mlngProfileID
        End Get
        Set(ByVal Value As Integer)
            Me.mlngProfileID = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = Me.mstrName
        End Get
        Set(ByVal Value As String)
            Me.mstrName = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Period() As Integer
        Get
            Period = Me.mlngPeriod
        End Get
        Set(ByVal Value As Integer)
            Me.mlngPeriod = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestRate() As Double
        Get
            InterestRate = Me.mdblInterestRate
        End Get
        Set(ByVal Value As Double)
            Me.mdblInterestRate = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestDate() As Date
        Get
            InterestDate = Me.mdteInterestDate
        End Get
        Set(ByVal Value As Date)
            Me.mdteInterestDate = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestType() As InterestTypeEnum
        Get
            InterestType = Me.menuInterestType
        End Get
        Set(ByVal Value As InterestTypeEnum)
            Me.menuInterestType = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Update relies on this to choose between inserting a row and saving over an existing one.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        Get
            IsNew = IIf(Me.mlngInterestID = 0, True, False)
        End Get
    End Property

    ''' <summary>
    ''' The ByRef parameter defaults to Nothing, which for an Integer is 0, so omitting it or
    ''' passing 0 looks up mlngInterestID and writes that ID back into the caller's variable.
    ''' </summary>
    Public Function Load(Optional ByRef InterestId As Integer = Nothing) As Boolean

        On Error GoTo ErrorLocation

        ' Opens the shared TableTemp recordset on first use or after it has been closed; the same
        ' guard precedes every recordset-based method.
        If TableTemp Is Nothing Then
            Call OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            Call OpenTable()
        End If

        If InterestId = Nothing Then InterestId = mlngInterestID
        ' On an empty recordset MoveFirst would fail, so the function returns False without
        ' raising NotFound or touching IsSynchronised.
        If TableTemp.BOF = True And TableTemp.EOF = True Then
            Exit Function
        End If
        ' Find only searches forward from the current row, so MoveFirst makes it cover every row;
        ' on a miss the cursor ends at EOF, which is what NoMatch records.
        TableTemp.MoveFirst()
        TableTemp.Find("InterestId = " & InterestId, 0, _
         ADODB.SearchDirectionEnum.adSearchForward)
        NoMatch = EOF()
        If NoMatch = False Then

            ' The cursor now sits on the matching row, and RefreshMembers copies it; IsDirty is
            ' cleared after the copy because the fields now match the table.
            Call RefreshMembers()
            Load = True
            Me.IsSynchronised = True
            Me.IsDirty = False

            RaiseEvent Loaded()

        Else
            RaiseEvent NotFound()
            Load = False
            Me.IsSynchronised = False
        End If

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 8, "Interest.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function


    ''' <summary>
    ''' Queries gdbMain directly instead of searching TableTemp, so the cached recordset's cursor
    ''' stays where it was. An omitted or zero ID checks the current mlngInterestID, and NoMatch is
    ''' set as a side effect.
    ''' </summary>
    Public Function Exists(Optional ByRef InterestId As Integer = Nothing) As Boolean

        On Error GoTo LErr

        Dim Table As ADODB.Recordset

        If InterestId = Nothing Then InterestId = mlngInterestID
        Table = gdbMain.Execute("SELECT DISTINCT InterestId FROM Interests WHERE InterestId = " & InterestId)
        If Table.BOF = True And Table.EOF = True Then
            NoMatch = True
        Else
            NoMatch = False
        End If
        Exists = Not (NoMatch)

LExit:
        ' Cleanup runs with errors suppressed, so a failure while closing the recordset does not
        ' mask the outcome.
        On Error Resume Next
        Table.Close()
        Table = Nothing
        Exit Function

LErr:
        Err.Raise(vbObjectError + 18, "Interest.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume LExit
    End Function

    ''' <summary>
    ''' Copies the row under the TableTemp cursor into the fields and leaves them untouched when the
    ''' cursor is at BOF or EOF.
    ''' </summary>
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo ErrorLocation

        If TableTemp.BOF = True Or TableTemp.EOF = True Then
            Exit Sub
        End If

        With TableTemp
            Me.mlngInterestID = ADOMOD.GetField(.Fields.Item("InterestId"), FieldTypes.ft_Long)
            Me.mlngProfileID = ADOMOD.GetField(.Fields.Item("ProfileID"), FieldTypes.ft_Long)

            Me.mstrName = ADOMOD.GetField(.Fields.Item("Name"), FieldTypes.ft_Text)

            Me.mlngPeriod = ADOMOD.GetField(.Fields.Item("Period"), FieldTypes.ft_Long)

            Me.mdblInterestRate = ADOMOD.GetField(.Fields.Item("InterestRate"), FieldTypes.ft_Double)

            Me.mdteInterestDate = ADOMOD.GetField(.Fields.Item("InterestDate"), FieldTypes.ft_Date)

            Me.menuInterestType = ADOMOD.GetField(.Fields.Item("InterestType"), FieldTypes.ft_Enum)
        End With

        Me.IsSynchronised = True

        RaiseEvent Refresh()

ErrorExit:
        Exit Sub

ErrorLocation:
        ' With gblnIgnoreSyncErrors set, a field that fails to read is skipped and the rest are
        ' still copied, so the fields can mix old and new values.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, "Interest.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Sub


    ''' <summary>
    ''' Inserts when IsNew and returns True for any non-zero new ID; otherwise it forces SaveChanges
    ''' to find the row by mlngInterestID.
    ''' </summary>
    Public Function Update() As Boolean

        On Error GoTo ErrorLocation

        If TableTemp Is Nothing Then
            Call OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            Call OpenTable()
        End If

        If IsNew Then
            Update = CBool(AddNew)
        Else
            ' Marked synchronised first so that an object filled through its setters, not by Load,
            ' is still written instead of raising NotSaved.
            Me.IsSynchronised = True
            Call SaveChanges(True)
            Update = Not (NoMatch)
        End If

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 10, "Interest.Update", "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function

    ''' <summary>
    ''' Deletes through a SQL statement rather than the recordset, then requeries an open TableTemp
    ''' so it no longer holds the row. Returns True and raises Deleted only when exactly one row
    ''' went; the fields, including mlngInterestID, keep their old values.
    ''' </summary>
    Public Function Delete(Optional ByRef InterestId As Integer = Nothing) As Boolean
        Dim lngRecordsAffected As Integer

        On Error GoTo ErrorLocation

        If InterestId = Nothing Then InterestId = mlngInterestID
        gdbMain.Execute("DELETE FROM Interests WHERE InterestId = " & InterestId, lngRecordsAffected)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRecordsAffected = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 10, "Interest.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function

    ''' <summary>
    ''' Returns True when at least one row was removed, so an already empty table gives False; no
    ''' Deleted event is raised here.
    ''' </summary>
    Public Function DeleteAll() As Boolean
        Dim lngRecordsAffected As Integer

        On Error GoTo ErrorLocation

        gdbMain.Execute("DELETE FROM Interests", lngRecordsAffected)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRecordsAffected > 0 Then
            DeleteAll = True
        End If

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 10, "Interest.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function


    ''' <summary>
    ''' Removes the row through the cached recordset, using the same MoveFirst and Find steps as
    ''' Load, rather than by SQL; an empty recordset or a missing ID returns False with no event.
    ''' </summary>
    Public Function Kill(Optional ByRef InterestId As Integer = Nothing) As Boolean

        On Error GoTo ErrorLocation

        If TableTemp Is Nothing Then
            Call OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            Call OpenTable()
        End If

        If InterestId = Nothing Then InterestId = mlngInterestID
        If TableTemp.BOF = True And TableTemp.EOF = True Then
            Exit Function
        End If
        TableTemp.MoveFirst()
        TableTemp.Find("InterestId = " & InterestId, 0, ADODB.SearchDirectionEnum.adSearchForward)
        If EOF() = False Then
            TableTemp.Delete(ADODB.AffectEnum.adAffectCurrent)
            Kill = True
            RaiseEvent Deleted()
        End If

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 10, "Interest.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function


    ''' <summary>
    ''' Appends a row whatever mlngInterestID holds, fills it through SaveMembers and commits it
    ''' with Update.
    ''' </summary>
    Public Function AddNew() As Integer

        On Error GoTo ErrorLocation

        If TableTemp Is Nothing Then
            Call OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            Call OpenTable()
        End If

        TableTemp.AddNew()

        ' One insert raises both Saved and Added.
        Call SaveMembers()

        TableTemp.Update()

        ' InterestId is never written by SaveMembers, so the value read back from the committed
        ' row is the one the database assigned; it becomes the object's ID and the return value.
        Me.mlngInterestID = ADOMOD.GetField(TableTemp.Fields.Item("InterestId"), FieldTypes.ft_Long)

        AddNew = mlngInterestID
        Me.IsDirty = False
        RaiseEvent Saved()
        RaiseEvent Added()

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 3, "Interest.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function


    ''' <summary>
    ''' A clean object saved without ForceUpdate writes nothing. Without ForceUpdate the write goes
    ''' to whatever row the cursor is on, which after Load is the loaded row.
    ''' </summary>
    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = Nothing)

        On Error GoTo ErrorLocation

        If TableTemp Is Nothing Then
            Call OpenTable()
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            Call OpenTable()
        End If

        If Me.IsSynchronised = False Then
            RaiseEvent NotSaved()

        Else
            If IsDirty = True Or ForceUpdate = True Then
                If ForceUpdate = True Then
                    ' Repositions on mlngInterestID so that the forced write reaches the right row
                    ' even if the cursor has moved since Load.
                    TableTemp.MoveFirst()
                    TableTemp.Find("InterestId = " & mlngInterestID, 0, _
                     ADODB.SearchDirectionEnum.adSearchForward)
                End If

                NoMatch = EOF()
                ' If the ID is no longer in the recordset, nothing is written and no event tells
                ' the caller.
                If NoMatch = False Then

                    Call SaveMembers()

                    TableTemp.Update()
                    Me.IsDirty = False
                    RaiseEvent Saved()
                End If
            End If

        End If

ErrorExit:
        Exit Sub

ErrorLocation:
        Err.Raise(vbObjectError + 4, "Interest.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Sub

    ''' <summary>
    ''' Writes every column except InterestId into the current row but does not commit it; AddNew
    ''' and SaveChanges call TableTemp.Update afterwards.
    ''' </summary>
    Private Sub SaveMembers()

        On Error GoTo ErrorLocation

        With TableTemp

            ADOMOD.PutField(.Fields.Item("ProfileID"), mlngProfileID, 0)

            ADOMOD.PutField(.Fields.Item("Name"), mstrName, 0)

            ADOMOD.PutField(.Fields.Item("Period"), mlngPeriod, 0)

            ADOMOD.PutField(.Fields.Item("InterestRate"), mdblInterestRate, 0)

            ADOMOD.PutField(.Fields.Item("InterestDate"), mdteInterestDate, 0)

            ADOMOD.PutField(.Fields.Item("InterestType"), menuInterestType, 0)

        End With

        Me.IsSynchronised = True

ErrorExit:
        Exit Sub

ErrorLocation:
        ' As in RefreshMembers, a column that fails to write is skipped when gblnIgnoreSyncErrors
        ' is set, and the remaining columns are still written.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "Interest.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Sub

    Public Function SelectInterests(ByRef ProfileID As Integer) As Boolean

        On Error GoTo ErrorLocation


        ' Profile 7 gives "SELECT * FROM Interests WHERE ProfileID = 7 ORDER BY InterestID DESC;",
        ' so the newest entries come first. EOF and MoveFirst below act on the base class cursor
        ' after SQL has been set.
        SQL = "SELECT * FROM Interests WHERE ProfileID = " & ProfileID & " ORDER BY InterestID DESC;"

        NoMatch = EOF()
        If NoMatch = False Then
            MoveFirst()
        End If

        SelectInterests = Not (NoMatch)

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 10, _
         "Interest.SelectInterests", _
         "Data Engine Misbehaved on Select, Error Number: [" & _
         Err.Number & "]" & vbNewLine & _
         "Description: " & Err.Description)
        Resume ErrorExit
    End Function

    ''' <summary>
    ''' Removes every entry of one profile in a single statement and raises one Deleted however many
    ''' rows went; a profile with no entries returns False and raises nothing.
    ''' </summary>
    Public Function DeleteInterests(ByRef ProfileID As Integer) As Boolean
        Dim lngRecordsAffected As Integer

        On Error GoTo ErrorLocation

        gdbMain.Execute("DELETE FROM Interests WHERE ProfileID = " & ProfileID, lngRecordsAffected)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRecordsAffected > 0 Then
            DeleteInterests = True
            RaiseEvent Deleted()
        End If

ErrorExit:
        Exit Function

ErrorLocation:
        Err.Raise(vbObjectError + 10, "Interest.DeleteInterests", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorExit
    End Function

    ''' <summary>Releases the template's recordset once a collection has copied its rows.</summary>
    Public Sub Declass()
        DisConnect()
    End Sub

End Class
