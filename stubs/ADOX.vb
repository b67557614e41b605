' STAND-IN for ADOX (Microsoft ADO Ext. for DDL and Security, a COM library that cannot be had
' here). Builds tables in the SQLite database of the ADODB stand-in, with only the members the
' library calls: a Catalog that creates a database file and appends tables, and the Table and
' Column objects that describe them. An Autoincrement column becomes SQLite's auto-numbered row
' id; a Boolean column is NOT NULL with False as its default, as Jet's Yes/No columns are.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Namespace ADOX

    Public Enum DataTypeEnum
        adSmallInt = 2
        adInteger = 3
        adDouble = 5
        adCurrency = 6
        adDate = 7
        adBoolean = 11
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum

    Public Enum ColumnAttributesEnum
        adColFixed = 1
        adColNullable = 2
    End Enum

    Public Class Catalog
        Private mConnection As ADODB.Connection
        Public ReadOnly Tables As New Tables(Me)

        Public Property ActiveConnection() As Object
            Get
                Return mConnection
            End Get
            Set(ByVal Value As Object)
                If TypeOf Value Is String Then
                    mConnection = New ADODB.Connection
                    mConnection.Open(CStr(Value))
                Else
                    mConnection = CType(Value, ADODB.Connection)
                End If
            End Set
        End Property

        ''' <summary>Creates a new, empty database and connects the catalog to it.</summary>
        Public Function Create(ByVal ConnectString As String) As Object
            mConnection = New ADODB.Connection
            mConnection.ConnectionString = ConnectString
            mConnection.Create()
            Return mConnection
        End Function
    End Class

    Public Class CatalogClass
        Inherits Catalog
    End Class

    Public Class Tables
        Private ReadOnly mCatalog As Catalog

        Friend Sub New(ByVal Catalog As Catalog)
            mCatalog = Catalog
        End Sub

        ''' <summary>Creates the table in the catalog's database.</summary>
        Public Sub Append(ByVal Item As Object)
            Dim t As Table = CType(Item, Table)
            Dim conn As ADODB.Connection = CType(mCatalog.ActiveConnection, ADODB.Connection)
            If conn Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Dim defs As New List(Of String)
            For Each c As Column In t.Columns.List
                defs.Add("[" & c.Name & "] " & c.Definition())
            Next
            conn.Execute("CREATE TABLE [" & t.Name & "] (" & String.Join(", ", defs) & ")")
            conn.SchemaChanged()
        End Sub
    End Class

    Public Class Table
        Public Name As String
        Public ReadOnly Columns As New Columns
    End Class

    Public Class TableClass
        Inherits Table
    End Class

    Public Class Columns
        Friend ReadOnly List As New List(Of Column)

        ''' <summary>Adds a Column object (its own Type and DefinedSize count) or a new column by name.</summary>
        Public Sub Append(ByVal Item As Object, Optional ByVal Type As DataTypeEnum = DataTypeEnum.adVarWChar, Optional ByVal DefinedSize As Integer = 0)
            If TypeOf Item Is Column Then
                List.Add(CType(Item, Column))
            Else
                Dim c As New Column
                c.Name = CStr(Item)
                c.Type = Type
                c.DefinedSize = DefinedSize
                List.Add(c)
            End If
        End Sub
    End Class

    Public Class Column
        Public Name As String
        Public Type As DataTypeEnum = DataTypeEnum.adVarWChar
        Public DefinedSize As Integer
        Public Attributes As ColumnAttributesEnum
        Public ParentCatalog As Catalog
        Public ReadOnly Properties As New ADODB.Properties

        Friend Function Definition() As String
            Dim auto As Object = Properties.Find("Autoincrement")
            If auto <> "" AndAlso CBool(auto) Then Return "INTEGER PRIMARY KEY AUTOINCREMENT"
            Select Case Type
                Case DataTypeEnum.adSmallInt : Return "SMALLINT"
                Case DataTypeEnum.adInteger : Return "INTEGER"
                Case DataTypeEnum.adDouble : Return "DOUBLE"
                Case DataTypeEnum.adCurrency : Return "CURRENCY"
                Case DataTypeEnum.adDate : Return "DATETIME"
                Case DataTypeEnum.adBoolean : Return "BOOLEAN NOT NULL DEFAULT 0"
                Case DataTypeEnum.adLongVarWChar : Return "TEXT"
                Case Else : Return "VARCHAR(" & If(DefinedSize > 0, DefinedSize, 255) & ")"
            End Select
        End Function
    End Class

    Public Class ColumnClass
        Inherits Column
    End Class

End Namespace
