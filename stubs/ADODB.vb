' STAND-IN for ADODB (Microsoft ActiveX Data Objects, a COM library that cannot be had here).
' A small working replacement over SQLite through Mono.Data.Sqlite, holding only the members the
' library calls. A Recordset is a client-side cursor: Open reads every row into memory, and
' AddNew/Update/Delete on a recordset opened on one table write straight back to that table.
' Data sources: an Access file (a bare path, or Provider=Microsoft.Jet.OLEDB.4.0;Data Source=path)
' is a SQLite file at that path, backslashes read as folder separators. A SQL Server source
' (SQLOLEDB, Data Source = server, Initial Catalog = database) is the SQLite file
' <folder>/<server>/<database>.db, where <folder> is LOANENGINE_SQLSERVER_DIR
' (default $HOME/.loanengine/sqlserver).
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum DataTypeEnum
        adEmpty = 0
        adSmallInt = 2
        adInteger = 3
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBSTR = 8
        adBoolean = 11
        adDecimal = 14
        adChar = 129
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum SearchDirectionEnum
        adSearchBackward = -1
        adSearchForward = 1
    End Enum

    Public Enum AffectEnum
        adAffectCurrent = 1
        adAffectGroup = 2
        adAffectAllChapters = 4
    End Enum

    Public Enum BookmarkEnum
        adBookmarkCurrent = 0
        adBookmarkFirst = 1
        adBookmarkLast = 2
    End Enum

    Public Enum SchemaEnum
        adSchemaTables = 20
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Enum ExecuteOptionEnum
        adExecuteNoRecords = 128
    End Enum

    ''' <summary>One named provider property, such as "Data Source".</summary>
    Public Class [Property]
        Public Name As String
        Public Value As Object
    End Class

    Public Class Properties
        Private ReadOnly mItems As New List(Of [Property])
        ''' <summary>
        ''' A name not yet in the list is added and returned with no value, so reading any property
        ''' never fails in this stub, unlike ADO, which raises an error for a name the provider does
        ''' not know.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Name As String) As [Property]
            Get
                For Each p As [Property] In mItems
                    If String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase) Then Return p
                Next
                Dim n As New [Property]
                n.Name = Name
                mItems.Add(n)
                Return n
            End Get
        End Property
        Friend Function Find(ByVal Name As String) As String
            For Each p As [Property] In mItems
                If String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase) AndAlso p.Value IsNot Nothing Then Return CStr(p.Value)
            Next
            Return ""
        End Function
    End Class

    Public Class [Error]
        Public Number As Integer
        Public Description As String
    End Class

    Public Class Errors
        Inherits List(Of [Error])
    End Class

    Public Class Connection
        Public ConnectionString As String = ""
        Public Provider As String = ""
        ''' <summary>
        ''' CursorLocation is kept but never read: every recordset of this stub holds all its rows
        ''' in memory, whatever it is set to.
        ''' </summary>
        Public CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public ReadOnly Properties As New Properties
        ''' <summary>
        ''' Nothing in this stub adds to Errors, so it stays empty after a failure, unlike ADO,
        ''' which fills it with the provider's errors.
        ''' </summary>
        Public ReadOnly Errors As New Errors
        Private mDb As SqliteConnection
        Private mTrans As SqliteTransaction
        Private mBooleans As List(Of String)

        Public ReadOnly Property State() As Integer
            Get
                Return If(mDb Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public ReadOnly Property Version() As String
            Get
                ' A fixed text, not the version of an installed ADO as the real property reports.
                Return "2.8"
            End Get
        End Property

        ''' <summary>True for an Access (Jet) data source, False for SQL Server.</summary>
        Friend IsJet As Boolean = True

        ''' <summary>
        ''' UserID, Password and Options are ignored in this stub, whereas ADO passes the
        ''' credentials to the provider and can use Options to open the connection asynchronously.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            If mDb IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            Dim file As String = DataFile(True)
            mDb = New SqliteConnection("Data Source=" & file & ";Version=3;")
            mDb.Open()
            Execute("PRAGMA busy_timeout = 5000")
        End Sub

        ''' <summary>Works out the SQLite file of the connection string, provider and properties.</summary>
        Friend Function DataFile(ByVal MustExist As Boolean) As String
            Dim keys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If ConnectionString.Contains("=") Then
                For Each part As String In ConnectionString.Split(";"c)
                    Dim i As Integer = part.IndexOf("="c)
                    If i > 0 Then keys(part.Substring(0, i).Trim()) = part.Substring(i + 1).Trim()
                Next
            ElseIf ConnectionString.Trim() <> "" Then
                keys("Data Source") = ConnectionString.Trim()
            End If
            For Each name As String In New String() {"Provider", "Data Source", "Initial Catalog"}
                If Not keys.ContainsKey(name) AndAlso Properties.Find(name) <> "" Then keys(name) = Properties.Find(name)
            Next
            If Not keys.ContainsKey("Provider") AndAlso Provider <> "" Then keys("Provider") = Provider
            Dim source As String = ""
            keys.TryGetValue("Data Source", source)
            If source = "" Then Throw New InvalidOperationException("[Microsoft][ODBC Driver Manager] Data source name not found and no default driver specified")
            Dim prov As String = ""
            keys.TryGetValue("Provider", prov)
            ' With no Provider given, this stub takes Jet, whereas ADO defaults to the ODBC
            ' provider (MSDASQL).
            If prov = "" Then prov = "Microsoft.Jet.OLEDB.4.0"
            Provider = prov
            If prov.StartsWith("SQLOLEDB", StringComparison.OrdinalIgnoreCase) Then
                IsJet = False
                Dim catalog As String = ""
                keys.TryGetValue("Initial Catalog", catalog)
                If catalog = "" Then catalog = "master"
                Dim root As String = Environment.GetEnvironmentVariable("LOANENGINE_SQLSERVER_DIR")
                If String.IsNullOrEmpty(root) Then root = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".loanengine/sqlserver")
                Dim folder As String = IO.Path.Combine(root, source.Replace("\", "_").Replace("/", "_"))
                IO.Directory.CreateDirectory(folder)
                If ConnectionString.IndexOf("Initial Catalog", StringComparison.OrdinalIgnoreCase) < 0 Then
                    ConnectionString = "Provider=" & prov & ";Data Source=" & source & ";Initial Catalog=" & catalog
                End If
                Return IO.Path.Combine(folder, catalog & ".db")
            End If
            IsJet = True
            Dim file As String = source.Replace("\", "/")
            If MustExist AndAlso Not IO.File.Exists(file) Then
                Throw New IO.FileNotFoundException("Could not find file '" & source & "'.")
            End If
            Return file
        End Function

        ''' <summary>Makes a new, empty database file (used by ADOX.Catalog.Create).</summary>
        Friend Sub Create()
            Dim file As String = DataFile(False)
            If IO.File.Exists(file) Then Throw New InvalidOperationException("Database already exists.")
            SqliteConnection.CreateFile(file)
            Open()
        End Sub

        Public Sub Close()
            If mDb Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            If mTrans IsNot Nothing Then mTrans.Rollback() : mTrans = Nothing
            mDb.Close()
            mDb = Nothing
        End Sub

        ''' <summary>Releases nothing: the library calls it while it still uses the object.</summary>
        Public Sub Dispose()
        End Sub

        Public Sub BeginTrans()
            ' A Sub here, so no nesting level comes back, unlike ADO's BeginTrans, which returns
            ' the level of the new transaction.
            mTrans = Db.BeginTransaction()
        End Sub

        Public Sub CommitTrans()
            If mTrans IsNot Nothing Then mTrans.Commit() : mTrans = Nothing
        End Sub

        Public Sub RollbackTrans()
            If mTrans IsNot Nothing Then mTrans.Rollback() : mTrans = Nothing
        End Sub

        Friend ReadOnly Property Db() As SqliteConnection
            Get
                If mDb Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
                Return mDb
            End Get
        End Property

        Friend Function Command(ByVal Sql As String, Optional ByVal Values As List(Of Object) = Nothing) As SqliteCommand
            Dim cmd As SqliteCommand = Db.CreateCommand()
            cmd.CommandText = Sql
            cmd.Transaction = mTrans
            If Values IsNot Nothing Then
                For Each v As Object In Values
                    Dim p As New SqliteParameter()
                    p.Value = ToStorage(v)
                    cmd.Parameters.Add(p)
                Next
            End If
            Return cmd
        End Function

        ''' <summary>Runs a statement; a statement that returns rows gives an open Recordset.</summary>
        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            ' Options, such as adExecuteNoRecords, is ignored: the statement's text alone decides
            ' whether rows come back.
            Dim sql As String = Translate(CommandText)
            If Regex.IsMatch(sql, "^\s*(SELECT|PRAGMA)\b", RegexOptions.IgnoreCase) Then
                Dim rs As New Recordset
                rs.Load(Me, CommandText)
                RecordsAffected = 0
                Return rs
            End If
            Using cmd As SqliteCommand = Command(sql)
                RecordsAffected = cmd.ExecuteNonQuery()
            End Using
            ' A statement that returns no rows gives Nothing in this stub, unlike ADO, which
            ' returns a closed Recordset object.
            Return Nothing
        End Function

        ''' <summary>Lists the tables; SQLite's own schema table is always there, as Jet's MSys tables are.</summary>
        Public Function OpenSchema(ByVal Schema As SchemaEnum) As Recordset
            Dim rs As New Recordset
            ' The Schema argument is ignored, so every call lists tables, whatever schema ADO
            ' would have returned.
            rs.Load(Me, "SELECT name AS TABLE_NAME, CASE WHEN name LIKE 'sqlite%' THEN 'SYSTEM TABLE' ELSE 'TABLE' END AS TABLE_TYPE FROM (SELECT 'sqlite_master' AS name UNION ALL SELECT name FROM sqlite_master WHERE type = 'table') ORDER BY name", False)
            Return rs
        End Function

        ''' <summary>The Boolean columns of every table, for the dialect translation.</summary>
        Friend Function BooleanColumns() As List(Of String)
            If mBooleans Is Nothing Then
                mBooleans = New List(Of String)
                For Each t As String In TableNames()
                    Using cmd As SqliteCommand = Command("PRAGMA table_info([" & t & "])")
                        Using r As SqliteDataReader = cmd.ExecuteReader()
                            While r.Read()
                                If String.Equals(CStr(r("type")), "BOOLEAN", StringComparison.OrdinalIgnoreCase) AndAlso Not mBooleans.Contains(CStr(r("name"))) Then mBooleans.Add(CStr(r("name")))
                            End While
                        End Using
                    End Using
                Next
            End If
            Return mBooleans
        End Function

        Friend Sub SchemaChanged()
            mBooleans = Nothing
        End Sub

        Friend Function TableNames() As List(Of String)
            Dim names As New List(Of String)
            Using cmd As SqliteCommand = Command("SELECT name FROM sqlite_master WHERE type = 'table'")
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        names.Add(r.GetString(0))
                    End While
                End Using
            End Using
            Return names
        End Function

        ''' <summary>
        ''' Turns Jet and SQL Server text into SQLite's: Now() and CURRENT_TIMESTAMP become local
        ''' time, @@IDENTITY the last new row, and a Boolean column compared with -1 (Jet's True) or
        ''' 1 (SQL Server's) in a WHERE clause matches any true value, as each server does.
        ''' </summary>
        Friend Function Translate(ByVal Sql As String) As String
            Sql = Regex.Replace(Sql, "\bNow\s*\(\s*\)|\bCURRENT_TIMESTAMP\b", "datetime('now','localtime')", RegexOptions.IgnoreCase)
            Sql = Regex.Replace(Sql, "@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
            Dim w As Match = Regex.Match(Sql, "\bWHERE\b", RegexOptions.IgnoreCase)
            If w.Success Then
                Dim tail As String = Sql.Substring(w.Index)
                For Each col As String In BooleanColumns()
                    tail = Regex.Replace(tail, "\b" & col & "\s*=\s*(-1|1)\b", col & " <> 0", RegexOptions.IgnoreCase)
                Next
                Sql = Sql.Substring(0, w.Index) & tail
            End If
            Return Sql
        End Function

        ''' <summary>The value as SQLite stores it: dates as text, True as Jet's -1 or SQL Server's 1.</summary>
        Friend Function ToStorage(ByVal v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean Then Return If(CBool(v), If(IsJet, -1, 1), 0)
            If TypeOf v Is Decimal Then Return CDbl(v)
            If TypeOf v Is [Enum] Then Return Convert.ToInt64(v)
            Return v
        End Function
    End Class

    Public Class Field
        Private ReadOnly mOwner As Recordset
        Friend ReadOnly Index As Integer
        Public ReadOnly Property Name() As String
        Public ReadOnly Property Type() As DataTypeEnum
        Public ReadOnly Property DefinedSize() As Integer
        Public ReadOnly Property Attributes() As Integer

        Friend Sub New(ByVal Owner As Recordset, ByVal Index As Integer, ByVal Name As String, ByVal Type As DataTypeEnum, ByVal DefinedSize As Integer, ByVal Attributes As Integer)
            mOwner = Owner
            Me.Index = Index
            Me.Name = Name
            Me.Type = Type
            Me.DefinedSize = DefinedSize
            Me.Attributes = Attributes
        End Sub

        Public Property Value() As Object
            Get
                Return mOwner.GetValue(Index)
            End Get
            Set(ByVal v As Object)
                mOwner.SetValue(Index, v)
            End Set
        End Property

        ''' <summary>The length of the value held now (of a text, its characters).</summary>
        Public ReadOnly Property ActualSize() As Integer
            Get
                Dim v As Object = mOwner.GetValue(Index)
                If v Is Nothing OrElse IsDBNull(v) Then Return 0
                If TypeOf v Is String Then Return CStr(v).Length
                ' Every value that is not text reports 8 here, whereas ADO gives its real length
                ' in bytes, such as 4 for an integer.
                Return 8
            End Get
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly mOwner As Recordset
        Friend ReadOnly List As New List(Of Field)

        Friend Sub New(ByVal Owner As Recordset)
            mOwner = Owner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For Each f As Field In List
                        If String.Equals(f.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return f
                    Next
                    Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal. (" & CStr(Index) & ")")
                End If
                Return List(CInt(Index))
            End Get
        End Property

        ''' <summary>Adds a field to a recordset that is not open yet (a fabricated recordset).</summary>
        Public Sub Append(ByVal Name As String, ByVal Type As DataTypeEnum, Optional ByVal DefinedSize As Integer = 0, Optional ByVal Attrib As Integer = 0)
            List.Add(New Field(mOwner, List.Count, Name, Type, DefinedSize, Attrib))
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Recordset
        Public CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly
        Public Source As String = ""
        ''' <summary>
        ''' Kept but never read, so setting it chooses no index, unlike ADO's Index, which sets the
        ''' index Seek uses.
        ''' </summary>
        Public Property Index As String = ""
        Public PageSize As Integer = 10
        Public ReadOnly Fields As Fields
        Private mConnection As Connection
        Private mOpen As Boolean
        Private mTable As String
        Private mRows As New List(Of Object())
        Private mRowIds As New List(Of Long)
        Private mPos As Integer
        Private mAdding As Boolean
        Private mChanged As New List(Of Integer)
        Private mDeleted As Boolean
        Private mFilter As Object = 0

        Public Sub New()
            Fields = New Fields(Me)
        End Sub

        Public Property ActiveConnection() As Object
            Get
                Return mConnection
            End Get
            Set(ByVal Value As Object)
                If TypeOf Value Is String Then
                    mConnection = New Connection
                    mConnection.Open(CStr(Value))
                Else
                    mConnection = CType(Value, Connection)
                End If
            End Set
        End Property

        Public ReadOnly Property State() As Integer
            Get
                Return If(mOpen, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property

        ''' <summary>Unset, the filter reads back as 0, as ADO's adFilterNone.</summary>
        Public Property Filter() As Object
            Get
                Return mFilter
            End Get
            Set(ByVal Value As Object)
                ' The filter is only stored and hides no rows, unlike ADO, where a filter limits
                ' the rows the cursor visits and RecordCount counts.
                mFilter = Value
            End Set
        End Property

        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            If ActiveConnection IsNot Nothing Then Me.ActiveConnection = ActiveConnection
            If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
            If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType
            If Source IsNot Nothing Then Me.Source = CStr(Source)
            If mOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            If Me.Source = "" AndAlso Fields.Count > 0 Then
                ' A fabricated recordset: the appended fields, no rows, no table.
                mTable = Nothing
                mRows.Clear() : mRowIds.Clear()
                mPos = 0 : mOpen = True
                Return
            End If
            If mConnection Is Nothing OrElse mConnection.State = ObjectStateEnum.adStateClosed Then
                Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            End If
            Dim sql As String = Me.Source
            If Regex.IsMatch(sql.Trim(), "^\[?\w+\]?$") Then sql = "SELECT * FROM " & sql.Trim()
            Load(mConnection, sql)
        End Sub

        ''' <summary>Reads the rows of a statement; SELECT * of one table keeps the row ids for updates.</summary>
        Friend Sub Load(ByVal Conn As Connection, ByVal Sql As String, Optional ByVal Translate As Boolean = True)
            mConnection = Conn
            If Source = "" Then Source = Sql
            Dim m As Match = Regex.Match(Sql, "^\s*SELECT\s+\*\s+FROM\s+\[?(\w+)\]?\s*(\s(WHERE|ORDER)\b.*)?;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            mTable = If(m.Success, m.Groups(1).Value, Nothing)
            Dim text As String = If(Translate, Conn.Translate(Sql), Sql)
            If mTable IsNot Nothing Then text = "SELECT rowid AS [__rowid], " & text.Substring(text.IndexOf("*"c))
            Dim types As Dictionary(Of String, String) = If(mTable Is Nothing, Nothing, ColumnTypes(Conn, mTable))
            Fields.List.Clear() : mRows.Clear() : mRowIds.Clear()
            Using cmd As SqliteCommand = Conn.Command(text)
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    Dim first As Integer = If(mTable Is Nothing, 0, 1)
                    For i As Integer = first To r.FieldCount - 1
                        Dim decl As String = Nothing
                        If types Is Nothing OrElse Not types.TryGetValue(r.GetName(i), decl) Then decl = r.GetDataTypeName(i)
                        Dim size As Match = Regex.Match(If(decl, ""), "\((\d+)\)")
                        Fields.List.Add(New Field(Me, i - first, r.GetName(i), AdoType(decl), If(size.Success, CInt(size.Groups(1).Value), If(AdoType(decl) = DataTypeEnum.adLongVarWChar, 536870910, 255)), 0))
                    Next
                    While r.Read()
                        Dim row(Fields.Count - 1) As Object
                        For i As Integer = 0 To Fields.Count - 1
                            row(i) = FromStorage(r.GetValue(i + first), Fields.List(i).Type)
                        Next
                        mRows.Add(row)
                        If mTable IsNot Nothing Then mRowIds.Add(Convert.ToInt64(r.GetValue(0)))
                    End While
                End Using
            End Using
            mPos = 0 : mAdding = False : mChanged.Clear() : mDeleted = False
            mOpen = True
        End Sub

        Private Shared Function ColumnTypes(ByVal Conn As Connection, ByVal Table As String) As Dictionary(Of String, String)
            Dim types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Using cmd As SqliteCommand = Conn.Command("PRAGMA table_info([" & Table & "])")
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    While r.Read()
                        types(CStr(r("name"))) = CStr(r("type"))
                    End While
                End Using
            End Using
            Return types
        End Function

        Private Shared Function AdoType(ByVal Decl As String) As DataTypeEnum
            Select Case Regex.Replace(UCase(If(Decl, "")), "\(.*", "")
                Case "SMALLINT" : Return DataTypeEnum.adSmallInt
                Case "INTEGER", "INT", "BIGINT" : Return DataTypeEnum.adInteger
                Case "DOUBLE", "REAL", "FLOAT" : Return DataTypeEnum.adDouble
                Case "CURRENCY" : Return DataTypeEnum.adCurrency
                Case "DATETIME" : Return DataTypeEnum.adDate
                Case "BOOLEAN" : Return DataTypeEnum.adBoolean
                Case "TEXT" : Return DataTypeEnum.adLongVarWChar
                Case "" : Return DataTypeEnum.adEmpty
                Case Else : Return DataTypeEnum.adVarWChar
            End Select
        End Function

        ''' <summary>The stored value as the ADO type it is read back as.</summary>
        Private Shared Function FromStorage(ByVal v As Object, ByVal Type As DataTypeEnum) As Object
            If v Is Nothing OrElse IsDBNull(v) Then Return DBNull.Value
            Select Case Type
                Case DataTypeEnum.adSmallInt : Return Convert.ToInt16(v)
                Case DataTypeEnum.adInteger : Return Convert.ToInt32(v)
                Case DataTypeEnum.adDouble : Return Convert.ToDouble(v)
                Case DataTypeEnum.adCurrency : Return Math.Round(Convert.ToDecimal(v), 4)
                Case DataTypeEnum.adBoolean : Return Convert.ToInt64(v) <> 0
                Case DataTypeEnum.adDate
                    If TypeOf v Is Date Then Return v
                    Return Date.Parse(CStr(v), Globalization.CultureInfo.InvariantCulture)
                Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar : Return CStr(v)
                Case Else
                    If TypeOf v Is Long AndAlso CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue Then Return CInt(v)
                    Return v
            End Select
        End Function

        Friend Function GetValue(ByVal i As Integer) As Object
            If BOF OrElse EOF OrElse mDeleted Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Return mRows(mPos)(i)
        End Function

        Friend Sub SetValue(ByVal i As Integer, ByVal v As Object)
            ' Only a recordset over one whole table refuses changes when read-only; a recordset of
            ' any other query takes them in memory, where ADO raises this same error.
            If LockType = LockTypeEnum.adLockReadOnly AndAlso mTable IsNot Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.")
            If BOF OrElse EOF OrElse mDeleted Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            If v Is Nothing Then v = DBNull.Value
            If Not IsDBNull(v) Then
                Select Case Fields.List(i).Type
                    Case DataTypeEnum.adSmallInt : v = CShort(v)
                    Case DataTypeEnum.adInteger : v = CInt(v)
                    Case DataTypeEnum.adDouble : v = CDbl(v)
                    Case DataTypeEnum.adCurrency : v = CDec(v)
                    Case DataTypeEnum.adBoolean : v = CBool(v)
                    Case DataTypeEnum.adDate : v = CDate(v)
                    Case DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarWChar, DataTypeEnum.adBSTR : v = CStr(v)
                End Select
            End If
            mRows(mPos)(i) = v
            If Not mChanged.Contains(i) Then mChanged.Add(i)
        End Sub

        Public ReadOnly Property BOF() As Boolean
            Get
                CheckOpen()
                Return mRows.Count = 0 OrElse mPos < 0
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean
            Get
                CheckOpen()
                Return mRows.Count = 0 OrElse mPos >= mRows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                CheckOpen()
                ' Always the number of rows held, even for a forward-only cursor, for which ADO
                ' can report -1.
                Return mRows.Count
            End Get
        End Property

        Private Sub CheckOpen()
            If Not mOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        End Sub

        Public Property Bookmark() As Object
            Get
                ' The bookmark is the row's position, so Delete or a cancelled AddNew shifts the
                ' bookmarks of later rows, whereas ADO bookmarks stay with their row.
                Return mPos
            End Get
            Set(ByVal Value As Object)
                Flush() : mPos = CInt(Value) : mDeleted = False
            End Set
        End Property

        Public ReadOnly Property PageCount() As Integer
            Get
                Return CInt(Math.Ceiling(mRows.Count / CDbl(PageSize)))
            End Get
        End Property

        Public Property AbsolutePage() As Integer
            Get
                ' Both ends give -1 here, whereas ADO reports -2 (adPosBOF) before the first row
                ' and -3 (adPosEOF) after the last.
                If BOF OrElse EOF Then Return -1
                Return mPos \ PageSize + 1
            End Get
            Set(ByVal Value As Integer)
                Flush() : mPos = (Value - 1) * PageSize : mDeleted = False
            End Set
        End Property

        Public Sub MoveFirst()
            Flush() : CheckOpen() : mPos = 0 : mDeleted = False
        End Sub

        Public Sub MoveLast()
            Flush() : CheckOpen() : mPos = mRows.Count - 1 : mDeleted = False
        End Sub

        Public Sub MoveNext()
            Flush()
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            ' After Delete the next row already stands at this position.
            If mDeleted Then mDeleted = False Else mPos += 1
        End Sub

        Public Sub MovePrevious()
            Flush()
            If BOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            mPos -= 1 : mDeleted = False
        End Sub

        Public Sub Move(ByVal NumRecords As Integer, Optional ByVal Start As Object = Nothing)
            Flush()
            ' Start is ignored, so the move always counts from the current row, not from a
            ' bookmark as ADO allows.
            mPos = Math.Max(-1, Math.Min(mRows.Count, mPos + NumRecords)) : mDeleted = False
        End Sub

        ''' <summary>
        ''' Finds the next row from the current one (SkipRows further on) whose column matches
        ''' "Column = value" (also &lt;, &gt;, &lt;=, &gt;=, &lt;&gt; and LIKE); no match leaves EOF
        ''' (BOF when searching backward).
        ''' </summary>
        Public Sub Find(ByVal Criteria As String, Optional ByVal SkipRows As Integer = 0, Optional ByVal SearchDirection As SearchDirectionEnum = SearchDirectionEnum.adSearchForward, Optional ByVal Start As Object = Nothing)
            ' Start is ignored here too, so the search always begins at the current row rather
            ' than at a given bookmark.
            Flush()
            Dim m As Match = Regex.Match(Criteria, "^\s*\[?(\w+)\]?\s*(<=|>=|<>|=|<|>|\bLIKE\b)\s*(.*?)\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another.")
            Dim col As Integer = Fields(m.Groups(1).Value).Index
            Dim op As String = UCase(m.Groups(2).Value)
            Dim text As String = m.Groups(3).Value
            Dim target As Object
            If text.StartsWith("'") OrElse text.StartsWith("#") Then
                target = text.Substring(1, text.Length - 2).Replace("''", "'")
                If text.StartsWith("#") Then target = CDate(target)
            ElseIf UCase(text) = "NULL" Then
                target = DBNull.Value
            Else
                target = Val(text)
            End If
            Dim stepBy As Integer = If(SearchDirection = SearchDirectionEnum.adSearchBackward, -1, 1)
            If mPos < 0 Then mPos = 0
            If mPos >= mRows.Count Then mPos = mRows.Count - 1
            mDeleted = False
            Dim i As Integer = mPos + SkipRows * stepBy
            While i >= 0 AndAlso i < mRows.Count
                If Matches(mRows(i)(col), op, target) Then mPos = i : Return
                i += stepBy
            End While
            mPos = If(stepBy > 0, mRows.Count, -1)
        End Sub

        Private Shared Function Matches(ByVal v As Object, ByVal op As String, ByVal target As Object) As Boolean
            If IsDBNull(target) Then Return IsDBNull(v) = (op = "=")
            If IsDBNull(v) Then Return False
            If op = "LIKE" Then Return CStr(v) Like CStr(target).Replace("%", "*").Replace("_", "?")
            Dim c As Integer
            If TypeOf target Is String Then
                c = String.Compare(CStr(v), CStr(target), StringComparison.OrdinalIgnoreCase)
            ElseIf TypeOf target Is Date Then
                c = Date.Compare(CDate(v), CDate(target))
            Else
                c = CDbl(v).CompareTo(CDbl(target))
            End If
            Select Case op
                Case "=" : Return c = 0
                Case "<>" : Return c <> 0
                Case "<" : Return c < 0
                Case ">" : Return c > 0
                Case "<=" : Return c <= 0
                Case Else : Return c >= 0
            End Select
        End Function

        ''' <summary>Starts a new row; its fields are NULL, Boolean fields False, until Update.</summary>
        Public Sub AddNew()
            Flush() : CheckOpen()
            Dim row(Fields.Count - 1) As Object
            For i As Integer = 0 To Fields.Count - 1
                row(i) = If(Fields.List(i).Type = DataTypeEnum.adBoolean, CObj(False), DBNull.Value)
            Next
            mRows.Add(row)
            mRowIds.Add(0)
            mPos = mRows.Count - 1
            mAdding = True : mDeleted = False
            mChanged.Clear()
        End Sub

        ''' <summary>Writes the new or changed row to its table; a new row is read back with its auto-number.</summary>
        Public Sub Update()
            CheckOpen()
            If Not mAdding AndAlso mChanged.Count = 0 Then Return
            ' Changes to a recordset not opened as SELECT * of one table are dropped here without
            ' being written anywhere, unlike ADO, which sends them to the provider or raises an
            ' error.
            If mTable Is Nothing OrElse mConnection Is Nothing OrElse mConnection.State = ObjectStateEnum.adStateClosed Then
                mAdding = False : mChanged.Clear() : Return
            End If
            Dim values As New List(Of Object)
            Dim names As New List(Of String)
            For Each i As Integer In mChanged
                names.Add("[" & Fields.List(i).Name & "]")
                values.Add(mRows(mPos)(i))
            Next
            If mAdding Then
                Dim marks As New List(Of String)
                For Each n As String In names : marks.Add("?") : Next
                Dim sql As String = If(names.Count = 0, "INSERT INTO [" & mTable & "] DEFAULT VALUES", "INSERT INTO [" & mTable & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", marks) & ")")
                Using cmd As SqliteCommand = mConnection.Command(sql, values)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As SqliteCommand = mConnection.Command("SELECT last_insert_rowid()")
                    mRowIds(mPos) = Convert.ToInt64(cmd.ExecuteScalar())
                End Using
                ReadBack()
            Else
                Dim sets As New List(Of String)
                For Each n As String In names : sets.Add(n & " = ?") : Next
                values.Add(mRowIds(mPos))
                Using cmd As SqliteCommand = mConnection.Command("UPDATE [" & mTable & "] SET " & String.Join(", ", sets) & " WHERE rowid = ?", values)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            mAdding = False
            mChanged.Clear()
        End Sub

        Private Sub ReadBack()
            Using cmd As SqliteCommand = mConnection.Command("SELECT * FROM [" & mTable & "] WHERE rowid = " & mRowIds(mPos))
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    If r.Read() Then
                        For Each f As Field In Fields.List
                            mRows(mPos)(f.Index) = FromStorage(r(f.Name), f.Type)
                        Next
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>A pending new or changed row is written before the cursor moves, as ADO does.</summary>
        Private Sub Flush()
            If mOpen AndAlso (mAdding OrElse mChanged.Count > 0) Then Update()
        End Sub

        Public Sub CancelUpdate()
            If mAdding Then mRows.RemoveAt(mPos) : mRowIds.RemoveAt(mPos) : mPos = mRows.Count
            mAdding = False : mChanged.Clear()
        End Sub

        ''' <summary>Deletes the current row from its table; it stays current until the next move.</summary>
        Public Sub Delete(Optional ByVal AffectRecords As AffectEnum = AffectEnum.adAffectCurrent)
            ' AffectRecords is ignored, so only the current row is deleted, whatever group ADO's
            ' argument would name.
            If BOF OrElse EOF OrElse mDeleted Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            If mAdding Then CancelUpdate() : Return
            If mTable IsNot Nothing Then
                Using cmd As SqliteCommand = mConnection.Command("DELETE FROM [" & mTable & "] WHERE rowid = " & mRowIds(mPos))
                    cmd.ExecuteNonQuery()
                End Using
            End If
            mRows.RemoveAt(mPos) : mRowIds.RemoveAt(mPos)
            mChanged.Clear()
            mDeleted = True
        End Sub

        Public Sub UpdateBatch(Optional ByVal AffectRecords As AffectEnum = AffectEnum.adAffectAllChapters)
            ' Each change is already written when the cursor moves, so this only writes the
            ' pending row, with no held batch of changes as in ADO's batch update mode.
            Flush()
        End Sub

        ''' <summary>Runs the Source again and starts at the first row.</summary>
        Public Sub Requery(Optional ByVal Options As Integer = -1)
            CheckOpen()
            If mTable Is Nothing AndAlso Source = "" Then Return
            Dim sql As String = Source
            If Regex.IsMatch(sql.Trim(), "^\[?\w+\]?$") Then sql = "SELECT * FROM " & sql.Trim()
            Load(mConnection, sql)
        End Sub

        ''' <summary>Rows from the start (a bookmark) on, as a fields-by-rows array; the cursor ends after them.</summary>
        Public Function GetRows(Optional ByVal Rows As Integer = -1, Optional ByVal Start As Object = Nothing, Optional ByVal Fields As Object = Nothing) As Object
            Flush()
            If Start IsNot Nothing AndAlso Not (TypeOf Start Is BookmarkEnum AndAlso CInt(Start) = BookmarkEnum.adBookmarkCurrent) Then
                Select Case CInt(Start)
                    Case BookmarkEnum.adBookmarkFirst : mPos = 0
                    Case BookmarkEnum.adBookmarkLast : mPos = mRows.Count - 1
                End Select
            End If
            Dim count As Integer = mRows.Count - mPos
            If Rows >= 0 AndAlso Rows < count Then count = Rows
            ' The Fields argument is ignored, so every field comes back, unlike ADO, which returns
            ' only the named ones.
            Dim result(Me.Fields.Count - 1, count - 1) As Object
            For r As Integer = 0 To count - 1
                For c As Integer = 0 To Me.Fields.Count - 1
                    result(c, r) = mRows(mPos + r)(c)
                Next
            Next
            mPos += count
            Return result
        End Function

        Public Sub Close()
            CheckOpen()
            ' A pending AddNew or edit is thrown away without error here, whereas ADO raises an
            ' error on Close while an edit is in progress.
            mOpen = False
            mRows.Clear() : mRowIds.Clear()
            mAdding = False : mChanged.Clear()
        End Sub

        ''' <summary>Releases nothing: the library calls it while it still uses the object.</summary>
        Public Sub Dispose()
        End Sub
    End Class

End Namespace
