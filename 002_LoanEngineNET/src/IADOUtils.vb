' Wraps ADO data access for the program: each method that touches the database opens its own
' connection, does its work, then detaches or closes it, so returned recordsets are client-side
' and disconnected. Most methods trap failures instead of raising them; they store "number -
' description" in the shared last-error field and return a sentinel such as Nothing, False, 0, -1
' or an empty string. The IsSQL flag switches the literal formatters and DataShape between SQL
' Server syntax and the #-delimited form. Recordsets from GetRS or Clone can be edited offline and
' written back with PutRS; two other routines add and remove an ODBC data source.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports ADODB
Public Class IADOUtils

    ''' <summary>
    ''' Holds the latest trapped failure as "number - description"; each new failure overwrites it.
    ''' </summary>
    Private m_sLastError As String
    ''' <summary>
    ''' When True, dates are quoted with ' in a fixed month/day/year form, and DataShape limits rows
    ''' with SET ROWCOUNT. When False, dates use # delimiters and DataShape uses TOP.
    ''' </summary>
    Private m_bIsSQL As Boolean

    ''' <summary>
    ''' Request codes passed as fRequest to SQLConfigDataSource.
    ''' </summary>
    Private Const ODBC_ADD_DSN As Short = 1
    Private Const ODBC_CONFIG_DSN As Short = 2
    Private Const ODBC_REMOVE_DSN As Short = 3
    Private Const vbAPINull As Integer = 0

    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hwndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer

    Public Property IsSQL() As Boolean
        Get
            IsSQL = m_bIsSQL
        End Get
        Set(ByVal Value As Boolean)
            m_bIsSQL = Value
        End Set
    End Property

    Public ReadOnly Property LastError() As String
        Get
            ' Reading the error also clears it, so a second read returns "" unless another failure
            ' happened in between.
            LastError = m_sLastError
            m_sLastError = ""
        End Get
    End Property

    ''' <summary>
    ''' Builds a fabricated client-side copy with the same field definitions and rows. The copy has
    ''' no connection, so it can be edited and later sent with PutRS. On error the result stays
    ''' Nothing.
    ''' </summary>
    Public Function Clone(ByVal objRecordset As ADODB.Recordset, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockOptimistic) As ADODB.Recordset
        On Error GoTo ErrorHandler

        Dim iFld As Integer
        Dim fld As Object

        Dim clone_rset As ADODB.Recordset

        clone_rset = New ADODB.Recordset
        clone_rset.CursorLocation = CursorLocationEnum.adUseClient
        clone_rset.LockType = LockType
        For Each fld In objRecordset.Fields
            clone_rset.Fields.Append(fld.Name, fld.Type, fld.DefinedSize, fld.Attributes)
        Next fld

        'Now transfer the data


        If objRecordset.RecordCount Then
            ' Opening with no connection makes ADO create an in-memory recordset from the appended
            ' fields.
            clone_rset.ActiveConnection = Nothing
            clone_rset.Open()
            ' The source is walked from its first row and is left at EOF afterwards.
            objRecordset.MoveFirst()
            Do While Not (objRecordset.EOF)
                clone_rset.AddNew()
                For iFld = 0 To objRecordset.Fields.Count - 1
                    clone_rset.Fields(iFld).Value = objRecordset.Fields(iFld).Value
                Next
                objRecordset.MoveNext()
            Loop

            ' Leaves the copy on its first row, ready for reading.
            clone_rset.MoveFirst()
        End If

        Clone = clone_rset

        Exit Function
ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        If clone_rset.State = ADODB.ObjectStateEnum.adStateOpen Then clone_rset.Close()
        CObj(clone_rset).dispose()
        Exit Function
    End Function

    ''' <summary>
    ''' Builds and runs a SHAPE command that returns parent rows, each with a child recordset in the
    ''' ChildItems field. Parent and child are linked where fldParent equals fldChild. Field lists
    ''' may be separated by "|". The ByRef WHERE and ORDER arguments are rewritten and put back only
    ''' on success. ParentFields and ChildFields keep their comma form.
    ''' </summary>
    Public Function DataShape(ByVal tblParent As String, ByVal tblChild As String, ByVal fldParent As String, ByVal fldChild As String, Optional ByRef ordParent As String = "", Optional ByRef ordChild As String = "", Optional ByRef WhereParent As String = "", Optional ByRef WhereChild As String = "", Optional ByRef ParentFields As String = "*", Optional ByRef ChildFields As String = "*", Optional ByRef MaxRecords As Integer = 0) As ADODB.Recordset
        On Error GoTo ErrorHandler

        Dim sSQL As String
        Dim adoCN As ADODB.Connection
        Dim sWhereParentBackUp As String
        Dim sWhereChildBackUp As String
        Dim sOrdParentBackUp As String
        Dim sOrdChildBackUp As String
        Dim sChild As String
        Dim sParent As String
        Dim rsFinal As Recordset
        Dim sRowCountStmt As String

        sSQL = ""

        'set fields portion
        ParentFields = Replace(ParentFields, "|", ", ")
        ChildFields = Replace(ChildFields, "|", ", ")

        'set where clauses
        sWhereParentBackUp = WhereParent
        sWhereChildBackUp = WhereChild
        ' Callers pass bare conditions; the keyword is added only when a condition is given, so an
        ' empty filter leaves no dangling WHERE.
        If WhereParent <> "" Then
            WhereParent = " WHERE " & WhereParent
        End If
        If WhereChild <> "" Then
            WhereChild = " WHERE " & WhereChild
        End If

        'set order by portion
        sOrdParentBackUp = ordParent
        sOrdChildBackUp = ordChild
        If ordParent <> "" Then
            ordParent = " ORDER By " & ordParent
        End If
        If ordChild <> "" Then
            ordChild = " ORDER By " & ordChild
        End If

        'Let's do the rowCount if necessary
        sRowCountStmt = ""
        ' Example: with MaxRecords 10 and IsSQL True, the parent part starts "{SET ROWCOUNT 10
        ' SELECT *". With IsSQL False it starts "{SELECT TOP 10 *". A value of 0 or less means no
        ' limit.
        If MaxRecords > 0 Then
            If IsSQL Then
                sRowCountStmt &= "{SET ROWCOUNT " & MaxRecords & " SELECT [@PARENTFIELDS]"
            Else
                sRowCountStmt &= "{SELECT TOP " & MaxRecords & " [@PARENTFIELDS]"
            End If
        Else
            sRowCountStmt &= "{SELECT [@PARENTFIELDS]"
        End If

        'Parent recordset SQL 
        sParent = ""
        sParent &= sRowCountStmt
        sParent &= " FROM [@PARENT]"
        sParent &= " [@WHEREPARENT]"
        sParent &= " [@ORDPARENT]} "
        sParent = Replace(sParent, "[@PARENTFIELDS]", ParentFields)
        sParent = Replace(sParent, "[@PARENT]", tblParent)
        sParent = Replace(sParent, "[@WHEREPARENT]", WhereParent)
        sParent = Replace(sParent, "[@ORDPARENT]", ordParent)
        sParent = Trim(sParent)

        'Now for the child SQL 
        sChild = ""
        sChild &= "{SELECT [@CHILDFIELDS]"
        sChild &= " FROM [@CHILD]"
        sChild &= " [@WHERECHILD]"
        sChild &= " [@ORDCHILD]} "
        sChild = Replace(sChild, "[@CHILDFIELDS]", ChildFields)
        sChild = Replace(sChild, "[@CHILD]", tblChild)
        sChild = Replace(sChild, "[@WHERECHILD]", WhereChild)
        sChild = Replace(sChild, "[@ORDCHILD]", ordChild)
        sChild = Trim(sChild)

        ' Example: with tables Orders and Items, keys ID and OrderID and no options, this gives
        ' "SHAPE {SELECT * FROM Orders  }", a line break, then "APPEND ({SELECT * FROM Items  }
        ' RELATE ID TO OrderID) AS ChildItems".
        sSQL = "SHAPE " & sParent & vbCrLf & _
               "APPEND (" & sChild & _
               " RELATE " & fldParent & " TO " & fldChild & _
               ") AS ChildItems"


        adoCN = New ADODB.Connection
        With adoCN
            .ConnectionString = gstrConnectionString
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' The data-shaping provider runs on top of the data provider named in the connection
            ' string; a client cursor is needed to build the hierarchy.
            .Provider = "MSDataShape"
            .Open()
        End With

        Dim rsFinal2 As New ADODB.Recordset()
        With rsFinal2
            .CursorType = ADODB.CursorTypeEnum.adOpenStatic
            .LockType = LockTypeEnum.adLockReadOnly
            .Source = sSQL
            .ActiveConnection = adoCN
            .Open()
        End With
        ' Detaching before the connection closes keeps the client-side rows, including the child
        ' chapters, readable after the close.
        rsFinal2.ActiveConnection = Nothing

        adoCN.Close()
        CObj(adoCN).dispose()

        rsFinal = rsFinal2

        CObj(rsFinal2).dispose()


        WhereParent = sWhereParentBackUp
        WhereChild = sWhereChildBackUp
        ordParent = sOrdParentBackUp
        ordChild = sOrdChildBackUp

        DataShape = rsFinal

        Exit Function
ErrorHandler:
        If Not adoCN Is Nothing Then
            If adoCN.State = ADODB.ObjectStateEnum.adStateOpen Then
                adoCN.Close()
            End If
            CObj(adoCN).dispose()
        End If
        m_sLastError = Err.Number & " - " & Err.Description
        Exit Function
    End Function

    ''' <summary>
    ''' Returns True for Nothing, for an open recordset with no rows (BOF and EOF both set), and for
    ''' any error such as reading BOF on a closed recordset.
    ''' </summary>
    Public Function IsEmptyRS(ByVal adoRS As ADODB.Recordset) As Boolean
        On Error GoTo ErrorHandler

        IsEmptyRS = True

        If Not adoRS Is Nothing Then
            IsEmptyRS = adoRS.BOF And adoRS.EOF
        End If

        Exit Function
ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        IsEmptyRS = True
        Exit Function
    End Function

    ''' <summary>
    ''' Runs one statement inside its own transaction. It returns True after the commit; on failure
    ''' it rolls back if the connection is still open, records the error and returns False.
    ''' </summary>
    Public Function Execute(ByRef SQL As String) As Boolean
        On Error GoTo ErrorHandler

        Dim adoCN As New ADODB.Connection
        With adoCN
            .ConnectionString = gstrConnectionString
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open()
            .BeginTrans()
            .Execute(SQL)
            .CommitTrans()
            .Close()
        End With
        Execute = True
        CObj(adoCN).dispose()
        Exit Function

ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        If adoCN.State = ADODB.ObjectStateEnum.adStateOpen Then
            adoCN.RollbackTrans()
            adoCN.Close()
        End If
        CObj(adoCN).dispose()
        Execute = False
        Exit Function
    End Function

    ''' <summary>
    ''' Assigning the connection string itself to ActiveConnection makes ADO open a connection just
    ''' for this recordset. On error the result stays Nothing.
    ''' </summary>
    Public Function GetRS(ByRef SQL As String) As ADODB.Recordset
        On Error GoTo ErrorHandler
        Dim rsLocal As New ADODB.Recordset

        With rsLocal
            .ActiveConnection = gstrConnectionString
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .LockType = ADODB.LockTypeEnum.adLockOptimistic
            .CursorType = ADODB.CursorTypeEnum.adOpenDynamic
            .Source = SQL
            .Open()
            .ActiveConnection.dispose()
        End With

        GetRS = rsLocal
        CObj(rsLocal).dispose()

        Exit Function

ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        CObj(rsLocal).dispose()
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the COUNT(*) result, or -1 on failure, so a real count of 0 can be told apart from
    ''' an error. TableName and WhereClause are inserted as given, so any literals in the clause
    ''' must already be quoted, for example with SQLEncode or SQLDate.
    ''' </summary>
    Public Function GetRecordCount(ByRef TableName As String, Optional ByRef WhereClause As String = "") As Integer
        On Error GoTo ErrorHandler

        Dim sSQL As String
        Dim rsRecordCount As New ADODB.Recordset()
        GetRecordCount = 0

        If Not WhereClause = "" Then
            sSQL = "Select COUNT (*) FROM " & TableName & " WHERE " & WhereClause
        Else
            sSQL = "Select COUNT (*) FROM " & TableName
        End If

        With rsRecordCount
            .ActiveConnection = gstrConnectionString
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .LockType = ADODB.LockTypeEnum.adLockReadOnly
            .CursorType = ADODB.CursorTypeEnum.adOpenDynamic
            .Source = sSQL
            .Open()
            .ActiveConnection.dispose()
        End With

        GetRecordCount = rsRecordCount.Fields(0).Value
        rsRecordCount.Close()
        CObj(rsRecordCount).dispose()

        Exit Function

ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        If rsRecordCount.State = ADODB.ObjectStateEnum.adStateOpen Then rsRecordCount.Close()
        CObj(rsRecordCount).dispose()
        GetRecordCount = -1
        Exit Function
    End Function

    ''' <summary>
    ''' Sends all pending changes of a client-side recordset, including those in child chapters, in
    ''' one transaction. It returns False without setting an error when the recordset is empty or
    ''' read-only.
    ''' </summary>
    Public Function PutRS(ByRef rs As ADODB.Recordset) As Boolean
        On Error GoTo ErrorHandler
        Dim adoCN As ADODB.Connection
        PutRS = False

        adoCN = New ADODB.Connection

        If IsEmptyRS(rs) Then
            Exit Function
        Else
            If rs.LockType = ADODB.LockTypeEnum.adLockReadOnly Then Exit Function
        End If

        With adoCN
            .ConnectionString = gstrConnectionString
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open()
            .BeginTrans()
        End With
        With rs
            .ActiveConnection = adoCN
            ' Batch update needs the recordset attached to an open connection; the transaction
            ' around it makes the changes commit or roll back as one.
            .UpdateBatch(ADODB.AffectEnum.adAffectAllChapters)
            .ActiveConnection.dispose()
        End With
        adoCN.CommitTrans()
        adoCN.Close()
        CObj(adoCN).dispose()

        PutRS = True

        Exit Function
ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        If adoCN.State = ADODB.ObjectStateEnum.adStateOpen Then
            adoCN.RollbackTrans()
            adoCN.Close()
        End If
        CObj(adoCN).dispose()

        PutRS = False
        Exit Function
    End Function

    ''' <summary>
    ''' Example: CShort(True) is -1. Under IsSQL it becomes -1 * -1 = 1, while the other form keeps
    ''' -1. False is 0 either way.
    ''' </summary>
    Public Function SQLBoolean(ByRef TrueFalse As Boolean) As Short
        SQLBoolean = CShort(TrueFalse)
        If IsSQL Then
            If TrueFalse Then
                SQLBoolean = CShort(TrueFalse) * CShort(TrueFalse)
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns a delimited date literal, or "" when the input can't be read as a date. Existing #,
    ''' ' and " characters are stripped first, so an already-formatted literal can be passed back
    ''' in.
    ''' </summary>
    Public Function SQLDate(ByVal vDate As Object) As String

        On Error GoTo ErrorHandler
        vDate = Trim(CStr(vDate))
        vDate = Replace(CStr(vDate), "#", "")
        vDate = Replace(CStr(vDate), "'", "")
        vDate = Replace(CStr(vDate), Chr(34), "")

        SQLDate = ""
        If Not IsDate(vDate) Or IsDBNull(vDate) Then
            ' A numeric string is read as an OLE Automation day number. Example: "2" becomes 1
            ' January 1900 and, under IsSQL, gives '01/01/1900'.
            If IsNumeric(vDate) Then
                vDate = DateTime.FromOADate(CDbl(vDate))
            End If
            If IsDate(vDate) Then
                vDate = CDate(vDate)
            End If
        End If

        If Not IsDate(vDate) Then Exit Function
        If IsSQL Then
            ' The backslash makes each slash literal, so SQL Server always gets month/day/year
            ' whatever the regional date separator. The other branch follows the regional Short
            ' Date format.
            SQLDate = Compatibility.VB6.Format$(vDate, "mm\/dd\/yyyy")
            SQLDate = "'" + SQLDate + "'"
        Else
            SQLDate = VB6.Format(vDate, "Short Date")
            SQLDate = "#" + SQLDate + "#"
        End If

        Exit Function
ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        SQLDate = ""
        Exit Function
    End Function

    ''' <summary>
    ''' Same cleanup and fallbacks as SQLDate, with a time appended. With no AM/PM marker, hh gives
    ''' a 24-hour hour, as in '03/15/2024 14:05:09'.
    ''' </summary>
    Public Function SQLDateTime(ByVal vDate As Object) As String
        On Error GoTo ErrorHandler
        vDate = Trim(CStr(vDate))
        vDate = Replace(CStr(vDate), "#", "")
        vDate = Replace(CStr(vDate), "'", "")
        vDate = Replace(CStr(vDate), Chr(34), "")

        SQLDateTime = ""

        If Not IsDate(vDate) Or IsDBNull(vDate) Then
            If IsNumeric(vDate) Then
                vDate = DateTime.FromOADate(CDbl(vDate))
            End If
            If IsDate(vDate) Then
                vDate = CDate(vDate)
            End If
        End If

        If Not IsDate(vDate) Then Exit Function

        If IsSQL Then
            SQLDateTime = Compatibility.VB6.Format$(vDate, "mm\/dd\/yyyy hh\:mm\:ss")
            SQLDateTime = "'" + SQLDateTime + "'"
        Else
            SQLDateTime = VB6.Format(vDate, "Short Date") + " " + Compatibility.VB6.Format(vDate, "hh\:mm\:ss")
            SQLDateTime = "#" + SQLDateTime + "#"
        End If

        Exit Function
ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        SQLDateTime = ""
        Exit Function
    End Function

    ''' <summary>
    ''' Same cleanup as SQLDate; both branches use the regional Long Time format and differ only in
    ''' the delimiter.
    ''' </summary>
    Public Function SQLTime(ByVal vDate As Object) As String
        On Error GoTo ErrorHandler
        vDate = Trim(CStr(vDate))
        vDate = Replace(CStr(vDate), "#", "")
        vDate = Replace(CStr(vDate), "'", "")
        vDate = Replace(CStr(vDate), Chr(34), "")

        SQLTime = ""

        If Not IsDate(vDate) Or IsDBNull(vDate) Then
            If IsNumeric(vDate) Then
                vDate = DateTime.FromOADate(CDbl(vDate))
            End If
            If IsDate(vDate) Then
                vDate = CDate(vDate)
            End If
        End If

        If Not IsDate(vDate) Then Exit Function

        If IsSQL Then
            SQLTime = VB6.Format(vDate, "Long Time")
            SQLTime = "'" + SQLTime + "'"
        Else
            SQLTime = VB6.Format(vDate, "Long Time")
            SQLTime = "#" + SQLTime + "#"
        End If

        Exit Function
ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        SQLTime = ""
        Exit Function
    End Function

    ''' <summary>
    ''' Doubles each single quote, so O'Brien becomes O''Brien. The caller still adds the
    ''' surrounding quotes.
    ''' </summary>
    Public Function SQLEncode(ByRef sqlValue As Object) As String
        Dim tmpString As String

        tmpString = Replace(CStr(sqlValue), "'", "''")

        SQLEncode = tmpString
    End Function

    Public Function ExecuteID(ByRef SQL As String) As Integer
        On Error GoTo ErrorHandler
        Dim adoCN As New ADODB.Connection
        Dim rs As New ADODB.Recordset

        With rs
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .CursorType = ADODB.CursorTypeEnum.adOpenStatic
            .LockType = ADODB.LockTypeEnum.adLockOptimistic
            .Source = "SELECT @@IDENTITY"
        End With

        With adoCN
            .ConnectionString = gstrConnectionString
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open()
            .BeginTrans()
            ' adExecuteNoRecords tells ADO not to build a recordset for the insert.
            .Execute(SQL, , ADODB.CommandTypeEnum.adCmdText Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)
        End With

        With rs
            .ActiveConnection = adoCN
            .Open()
        End With

        ExecuteID = rs.Fields(0).Value
        rs.Close()
        adoCN.CommitTrans()
        adoCN.Close()
        CObj(adoCN).dispose()
        CObj(rs).dispose()
        Exit Function

ErrorHandler:
        m_sLastError = Err.Number & " - " & Err.Description
        If adoCN.State = ADODB.ObjectStateEnum.adStateOpen Then
            adoCN.RollbackTrans()
            adoCN.Close()
        End If
        CObj(adoCN).dispose()
        CObj(rs).dispose()
        ExecuteID = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Registers a data source through the ODBC installer API, with a fixed driver, server and
    ''' database. The user name and password come from the DSN section of the system settings.
    ''' Passing 0 as the parent window means no dialog is shown.
    ''' </summary>
    Public Sub CreateDSN(ByRef sDSN As String)
        Dim retcode As Integer
        Dim Driver, Attr As String

        Driver = "Oracle73 Ver 2.5"

        ' Each key=value pair ends with a null character. The string's own terminator after the
        ' last one ends the list with the double null the API expects.
        Attr = "Server=pressdb.world" & vbNullChar
        Attr = Attr & "DESCRIPTION=" & sDSN & vbNullChar
        Attr = Attr & "DSN=" & sDSN & vbNullChar
        Attr = Attr & "DATABASE=DB" & vbNullChar
        Attr = Attr & "UID=" & LoadSystemSetting("DSN", "UID") & vbNullChar
        Attr = Attr & "PWD=" & LoadSystemSetting("DSN", "PWD") & vbNullChar

        retcode = SQLConfigDataSource(0, ODBC_ADD_DSN, Driver, Attr)
    End Sub

    ''' <summary>
    ''' Removing a data source needs only its name and the same driver name used to add it.
    ''' </summary>
    Public Sub DeleteDSN(ByRef sDSN As String)
        Dim retcode As Integer
        Dim Driver, Attr As String

        Attr = ""
        Driver = "Oracle73 Ver 2.5"
        Attr = Attr & "DSN=" & sDSN & vbNullChar

        retcode = SQLConfigDataSource(0, ODBC_REMOVE_DSN, Driver, Attr)
    End Sub


    ''' <summary>
    ''' Searches the connection's table schema for a name equal to TableName after trimming. It
    ''' returns False if nothing matches, and it has no error handler, so failures reach the caller.
    ''' </summary>
    Public Function TableExists(ByRef TableName As String) As Boolean
        Dim adoCN As New ADODB.Connection
        Dim rsSchema As New ADODB.Recordset

        If gstrProvider <> "" Then
            adoCN.Provider = gstrProvider
        End If

        adoCN.ConnectionString = gdbMain.ConnectionString
        adoCN.Provider = gdbMain.Provider
        adoCN.Open()

        rsSchema = adoCN.OpenSchema(ADODB.SchemaEnum.adSchemaTables)
        rsSchema.MoveFirst()

        Do While Not rsSchema.EOF
            ' InStr returning 1 means the name starts with the prefix. Names beginning with MSys
            ' or sys are skipped even when they match. With no Option Compare, both the prefix
            ' test and the equality are case-sensitive.
            If (InStr(rsSchema.Fields("TABLE_NAME").Value, "MSys") <> 1) And (InStr(rsSchema.Fields("TABLE_NAME").Value, "sys") <> 1) AndAlso Trim(rsSchema.Fields("TABLE_NAME").Value) = Trim(TableName) Then
                TableExists = True
                GoTo ExitLabel
            Else
                rsSchema.MoveNext()
            End If
        Loop

ExitLabel:
        rsSchema.Close()
        adoCN.Close()
        CObj(adoCN).dispose()
        CObj(rsSchema).dispose()

    End Function
End Class
