Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports ADODB

''' <summary>
''' Wraps one ADODB recordset held in TableTemp. Most members open it on demand through OpenTable
''' when it is Nothing or closed. Moves that reposition the cursor call RefreshMembers so that
''' derived classes can copy the current record into their own properties.
''' </summary>
Public Class EngineDataClassBase
    Inherits EngineClassBase
    'local variable(s) to hold property value(s)
    Public TableTemp As ADODB.Recordset 'local copy
    'Event Declarations:
    Public Event Refresh()
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    ''' <summary>
    ''' Enumerate raises this once for each record it lands on.
    ''' </summary>
    Public Event Enumerated()
    'local variable(s) to hold property value(s)
    Private mstrTableName As String 'local copy of table name
    ''' <summary>
    ''' RecordCount treats this as the leading text of mstrSQL and strips it off to find the count
    ''' condition.
    ''' </summary>
    Private mstrDefaultQuery As String
    Private mstrSQL As String 'local copy of sql select statement
    ''' <summary>
    ''' OpenTable sets this to True and CloseTable sets it to False, so it tracks whether this class
    ''' has opened the recordset.
    ''' </summary>
    Private mblnPersist As Boolean
    Private mblnNoMatch As Boolean

    ''' <summary>
    ''' Setting this to True opens the default table if there is no recordset yet. Setting it to
    ''' False only clears the flag and leaves an open recordset open.
    ''' </summary>
    Public Property Persist() As Boolean
        Get
            Persist = mblnPersist
        End Get
        Set(ByVal Value As Boolean)
            mblnPersist = Value
            If mblnPersist = True Then
                If TableTemp Is Nothing Then OpenTable
            End If
        End Set
    End Property

    ''' <summary>
    ''' OpenTable opens this name when it is given no SQL, and RecordCount counts rows from it.
    ''' </summary>
    Public Property TableName() As String
        Get
            TableName = mstrTableName
        End Get
        Set(ByVal Value As String)
            mstrTableName = Value
        End Set
    End Property

    Public Property DefaultQuery() As String
        Get
            DefaultQuery = mstrDefaultQuery
        End Get
        Set(ByVal Value As String)
            mstrDefaultQuery = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-empty value replaces any open recordset with one opened on that statement. An empty
    ''' string is only stored, and the current recordset stays as it is.
    ''' </summary>
    Public Property SQL() As String
        Get
            SQL = mstrSQL
        End Get
        Set(ByVal Value As String)
            mstrSQL = Value
            If mstrSQL = "" Then Exit Property

            If Not TableTemp Is Nothing Then
                CloseTable()
            End If

            OpenTable(mstrSQL)
        End Set
    End Property


    ''' <summary>
    ''' With no recordset the getter returns 0. The setter does nothing on an empty recordset. After
    ''' a page change, RefreshMembers reloads the derived members from the new current record.
    ''' </summary>
    Public Property AbsolutePage() As Integer
        Get
            If TableTemp Is Nothing Then Exit Property
            AbsolutePage = TableTemp.AbsolutePage
        End Get
        Set(ByVal Value As Integer)
            If TableTemp Is Nothing Then Exit Property
            If TableTemp.BOF And TableTemp.EOF Then Exit Property
            TableTemp.AbsolutePage = Value
            RefreshMembers()
        End Set
    End Property


    ''' <summary>
    ''' PageCount is derived from this value, so set it before choosing AbsolutePage.
    ''' </summary>
    Public Property PageSize() As Integer
        Get
            If TableTemp Is Nothing Then Exit Property
            PageSize = TableTemp.PageSize
        End Get
        Set(ByVal Value As Integer)
            If TableTemp Is Nothing Then Exit Property
            TableTemp.PageSize = Value
        End Set
    End Property
    Public ReadOnly Property PageCount() As Integer
        Get
            If TableTemp Is Nothing Then Exit Property
            PageCount = TableTemp.PageCount
        End Get
    End Property

    Public ReadOnly Property BookMark() As Object
        Get
            If TableTemp Is Nothing Then Exit Property
            BookMark = TableTemp.Bookmark
        End Get
    End Property

    ''' <summary>
    ''' With no recordset the getter returns an empty string, and the setter is ignored without
    ''' opening a table.
    ''' </summary>
    Public Property Filter() As String
        Get
            If TableTemp Is Nothing Then Return ""
            Filter = TableTemp.Filter
        End Get
        Set(ByVal Value As String)
            If TableTemp Is Nothing Then Exit Property
            TableTemp.Filter() = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when there is no recordset, when BOF and EOF are both set, or when reading them
    ''' raises an error.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            On Error GoTo ErrEmpty

            'if table isn't there, then it's empty
            IsEmpty = True
            If Not TableTemp Is Nothing Then
                IsEmpty = TableTemp.BOF And TableTemp.EOF
            End If
            Exit Property

ErrEmpty:
            IsEmpty = True

        End Get
    End Property

    ''' <summary>
    ''' Returns 0 with no recordset or an empty one, and -1 on any error. When a filter is set, the
    ''' Filter text itself is not used. The condition comes from a separate count on gdbMain, taken
    ''' from mstrSQL after the mstrDefaultQuery prefix. For example, with DefaultQuery "SELECT *
    ''' FROM Loans WHERE" and SQL "SELECT * FROM Loans WHERE Rate &gt; 5 ORDER BY Id", the result is
    ''' "Rate &gt; 5".
    ''' </summary>
    Public ReadOnly Property RecordCount() As Integer
        Get
            On Error GoTo ErrCount

            Dim M As Long
            Dim RStemp As New Recordset
            Dim strWhere As String
            Dim strSQLTemp As String

            RecordCount = 0

            If TableTemp Is Nothing Then Exit Property 'failure

            If TableTemp.BOF And TableTemp.EOF Then Exit Property

            'see if there is a filter on the table
            'if so, count all records that match the conditions of the filter
            strWhere = ""
            If Not CStr(TableTemp.Filter) = "0" Then
                If mstrSQL <> "" Then
                    strWhere = Trim(Right(mstrSQL, Len(mstrSQL) - Len(mstrDefaultQuery)))
                    ' Cuts the ORDER BY clause because it cannot follow the WHERE of a Count(*)
                    ' query.
                    If InStr(strWhere, " ORDER BY") <> 0 Then
                        strWhere = Trim(Left(strWhere, InStr(strWhere, " ORDER BY")))
                    End If
                End If
                If strWhere <> "" Then
                    strSQLTemp = "SELECT Count(*) As RecNum From " & TableName & " WHERE " & strWhere
                Else
                    strSQLTemp = "SELECT Count(*) As RecNum From " & TableName
                End If
                With gdbMain
                    RStemp = .Execute(strSQLTemp)
                End With
                M = RStemp.Fields("RecNum").Value
                RecordCount = M
                RStemp.Close()
                RStemp.Dispose()
            Else 'no filter, so get total recordset count
                ' With no filter, the recordset's own count is used as it stands.
                RecordCount = TableTemp.RecordCount
            End If

            Exit Property
ErrCount:
            If RStemp.State = ObjectStateEnum.adStateOpen Then RStemp.Close()
            RStemp.Dispose()
            RecordCount = -1

        End Get
    End Property

    ''' <summary>
    ''' Returns the live recordset, so a caller who moves it also moves this object's current
    ''' record.
    ''' </summary>
    Public ReadOnly Property TableObject() As Recordset
        Get
            If TableTemp Is Nothing Then Exit Property
            TableObject = TableTemp
        End Get
    End Property

    Public ReadOnly Property TableSource() As String
        Get
            If TableTemp Is Nothing Then Exit Property
            TableSource = TableTemp.Source
        End Get
    End Property

    Public Property TableIndex() As String
        Get
            If TableTemp Is Nothing Then Return ""
            TableIndex = TableTemp.Index
        End Get
        Set(ByVal Value As String)
            ' With no recordset, setting an index opens the default table with an indexed cursor
            ' on that index.
            If TableTemp Is Nothing Then
                OpenTable(, Structures.CursorType.Indexed, Value)
            Else
                TableTemp.Index = Value
            End If
        End Set
    End Property

    'make sure you clean the nomatch property in your own data class
    'on the series parsers.
    Public Property NoMatch() As Boolean
        Get
            NoMatch = mblnNoMatch
        End Get
        Set(ByVal Value As Boolean)
            mblnNoMatch = Value
        End Set
    End Property

    'publicly accessible functions


    Public Sub Connect(Optional ByRef TheRecordSet As Recordset = Nothing)
        ' A supplied recordset is adopted as it is, with no InitialiseRS call and no change to
        ' mblnPersist.
        If Not TheRecordSet Is Nothing Then
            TableTemp = TheRecordSet
        Else
            OpenTable()
        End If

        ' Moves to the first record so the derived members hold its values after connecting.
        MoveFirst()
    End Sub
    Public Sub DisConnect()
        CloseTable()
    End Sub

    'internal version of open table
    Friend Sub OpenTable(Optional ByRef strSQL As String = "", Optional ByRef CursorType As Structures.CursorType = Structures.CursorType.NonIndexed, Optional ByRef strTableIndex As String = "", Optional ByRef CursorPosition As Structures.CursorPosition = Structures.CursorPosition.NoRecord)
        On Error GoTo ErrOpenTable

        ' Closing first means a reopen never leaves the previous recordset open.
        If Not TableTemp Is Nothing Then CloseTable()

        TableTemp = New Recordset

        ' Open below is given only a source, so any connection and cursor settings must already be
        ' on the recordset when InitialiseRS returns.
        InitialiseRS(TableTemp)
        With TableTemp
            If strSQL = "" Then
                .Open(mstrTableName)
            Else
                .Open(strSQL)
            End If

            ' The index is applied only for an Indexed cursor with a non-empty name.
            If CursorType = Structures.CursorType.Indexed Then
                If strTableIndex <> "" Then
                    .Index() = strTableIndex
                End If
            End If

        End With

        mblnPersist = True

        ' The default NoRecord leaves the cursor where Open put it and does not call
        ' RefreshMembers.
        If CursorPosition = Structures.CursorPosition.FirstRecord Then
            MoveFirst()
        ElseIf CursorPosition = Structures.CursorPosition.LastRecord Then
            MoveLast()
        End If

ExitOpenTable:
        Exit Sub
ErrOpenTable:
        ' Any failure is raised again to the caller with the original number and description in
        ' the message. Err.Raise leaves the handler, so the Resume is not reached.
        Err.Raise(vbObjectError + 11, "Fee.OpenTable", "Data Engine Misbehaved on OpenTable, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitOpenTable

    End Sub
    Friend Sub CloseTable()
        On Error Resume Next
        ' TableTemp is not set to Nothing here. That is why the navigation methods also check for
        ' a closed state before reopening.
        If Not TableTemp Is Nothing Then
            TableTemp.Close()
            TableTemp.Dispose()
            mblnPersist = False
        End If
    End Sub

    Public Sub BeginTrans()
        If TableTemp Is Nothing Then OpenTable()

        ' The transaction runs on the shared gdbMain connection, not on this recordset alone.
        gdbMain.BeginTrans()
    End Sub
    Public Sub CommitTrans()
        ' Commit and rollback are skipped when there is no recordset, so they only take effect
        ' while a table is open.
        If TableTemp Is Nothing Then Exit Sub
        gdbMain.CommitTrans()
    End Sub
    Public Sub RollbackTrans()
        If TableTemp Is Nothing Then Exit Sub
        gdbMain.RollbackTrans()
    End Sub
    Public Function GetRows(ByRef lngRows As Integer, Optional ByRef varStart As Object = Nothing, Optional ByRef varFields As Object = Nothing) As Object
        'get some rows....epic, huh?
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        ' Returns Nothing for an empty table.
        If TableTemp.BOF And TableTemp.EOF Then Exit Function 'failure due to empty table

        ' By default rows are read from the current record. ADO GetRows then leaves the cursor
        ' after the last row it read.
        If IsNothing(varStart) Then
            varStart = BookmarkEnum.adBookmarkCurrent
        End If

        GetRows = TableTemp.GetRows(lngRows, varStart, varFields)

    End Function
    Public Sub Move(ByRef NumRecords As Integer, Optional ByRef varStart As Object = Nothing)
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        If TableTemp.BOF And TableTemp.EOF Then Exit Sub 'failure due to empty table
        If IsNothing(varStart) Then
            varStart = BookmarkEnum.adBookmarkCurrent
        End If

        ' Unlike the Move methods below, this does not call RefreshMembers, so derived members
        ' keep the old values until ReLoad is called.
        TableTemp.Move(NumRecords, varStart)

    End Sub
    Public Sub ReQuery(Optional ByRef blnReLoad As Boolean = False)
        If TableTemp Is Nothing Then Exit Sub

        TableTemp.Requery() 'run same query again without closing the recordset

        ' Requery leaves the cursor on the first record without refreshing members. Passing True
        ' also refreshes them through MoveFirst.
        If blnReLoad = True Then MoveFirst()
    End Sub

    ''' <summary>
    ''' Reloads the derived members from the current record without moving, and does nothing on an
    ''' empty recordset.
    ''' </summary>
    Public Sub ReLoad()
        If TableTemp Is Nothing Then Exit Sub
        If TableTemp.BOF And TableTemp.EOF Then Exit Sub
        RefreshMembers()
    End Sub
    ''' <summary>
    ''' Reports True when there is no recordset, so loops that test it end at once.
    ''' </summary>
    Public Function BOF() As Boolean
        If Not TableTemp Is Nothing Then
            BOF = TableTemp.BOF
        Else
            BOF = True
        End If
    End Function
    Public Function EOF() As Boolean
        If Not TableTemp Is Nothing Then
            EOF = TableTemp.EOF
        Else
            EOF = True
        End If
    End Function
    ''' <summary>
    ''' Passing any value other than Refresh_All moves the cursor without calling RefreshMembers.
    ''' </summary>
    Public Sub MoveFirst(Optional ByRef enuPropertyRefresh As IDBServer.PropertyRefresh = IDBServer.PropertyRefresh.Refresh_All)
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        If TableTemp.BOF And TableTemp.EOF Then Exit Sub 'failure due to empty table

        TableTemp.MoveFirst()
        If enuPropertyRefresh = IDBServer.PropertyRefresh.Refresh_All Then RefreshMembers()
    End Sub
    Public Sub MoveLast(Optional ByRef enuPropertyRefresh As IDBServer.PropertyRefresh = IDBServer.PropertyRefresh.Refresh_All)
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        If TableTemp.BOF And TableTemp.EOF Then Exit Sub 'failure due to empty table

        TableTemp.MoveLast()

        If enuPropertyRefresh = IDBServer.PropertyRefresh.Refresh_All Then RefreshMembers()

    End Sub

    Public Sub MovePrevious(Optional ByRef enuPropertyRefresh As IDBServer.PropertyRefresh = IDBServer.PropertyRefresh.Refresh_All)
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        ' Only BOF is checked, so a move from the first record reaches BOF rather than being
        ' refused.
        If TableTemp.BOF Then Exit Sub 'already at beginning
        TableTemp.MovePrevious()

        If enuPropertyRefresh = IDBServer.PropertyRefresh.Refresh_All Then RefreshMembers()

    End Sub

    Public Sub MoveNext(Optional ByRef enuPropertyRefresh As IDBServer.PropertyRefresh = IDBServer.PropertyRefresh.Refresh_All)
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        If TableTemp.EOF Then Exit Sub 'already at the end
        TableTemp.MoveNext()

        If enuPropertyRefresh = IDBServer.PropertyRefresh.Refresh_All Then RefreshMembers()

    End Sub


    ''' <summary>
    ''' Empty in this class. Derived classes override it to read the current record's fields.
    ''' QuickRefresh is not used here.
    ''' </summary>
    Public Overridable Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
    End Sub

    '''Cursor navigation function(s)
    Public Sub Enumerate(Optional ByRef blnReverse As Boolean = False)
        If TableTemp Is Nothing Then OpenTable()

        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable()
        End If

        ' Going forward, an event fires for the first record and after each move that does not
        ' reach EOF. With three records: MoveFirst raises one event, two MoveNext calls raise two
        ' more, and the third MoveNext reaches EOF, giving three events in total. Reverse works
        ' the same way from MoveLast.
        If blnReverse = False Then
            MoveFirst()
            If Not EOF() Then RaiseEvent Enumerated()

            Do Until EOF()
                MoveNext()
                If Not EOF() Then RaiseEvent Enumerated()
            Loop
        Else
            MoveLast()
            If Not BOF() Then RaiseEvent Enumerated()

            Do Until BOF()
                MovePrevious()
                If Not BOF() Then RaiseEvent Enumerated()
            Loop
        End If
    End Sub

End Class


''' <summary>
''' Creating this object fails with a raised error when the licence cannot be validated.
''' </summary>
Public Class EngineLicense
    Public Sub New()
        If Not ValidateLicense() Then Err.Raise(-2147221501, gstrAppTitle, "Cannot Validate License Information for " & gstrAppProductName & ".")
    End Sub

    Public Function ValidateLicense() As Boolean
        ' InitLicense runs only while gblnValidated is False. After it becomes True, later calls
        ' return the stored result without checking again.
        If gblnValidated = False Then InitLicense()
        ValidateLicense = gblnValidated
    End Function
End Class
