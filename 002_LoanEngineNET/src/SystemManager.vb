Option Strict Off
Option Explicit On
Imports ADODB

'********************************************************************************
' IAuthentication
'********************************************************************************
Public Class IAuthentication

    '********************************************************************************
    'Description: The AuthenticatedUser property.
    '********************************************************************************
    Public Property AuthenticatedUser() As String
        Get
            If gstrAuthenticatedUser = "" Then
                AuthenticatedUser = GetUserName
            Else
                AuthenticatedUser = gstrAuthenticatedUser
            End If
        End Get
        Set(ByVal Value As String)
            gstrAuthenticatedUser = Value
        End Set
    End Property

End Class

'********************************************************************************
' IDBServer
'********************************************************************************
Public Class IDBServer

    Private m_sConnectionString As String
    Private m_bIsSQL As Boolean

    ''' <summary>
    ''' Raised by CreateMDB only when it creates a new file, and before gdbMain and the stored
    ''' settings are switched to that file, so a handler still sees the previous connection.
    ''' </summary>
    Public Event MDBCreated()

    '********************************************************************************
    'Description: The DBVersion property.
    '********************************************************************************
    Public ReadOnly Property DBVersion() As String
        Get
            ' DBVersion, State and ADOErrors all read gdbMain directly, so gdbMain must
            ' already have been set by a connect call, by CreateMDB or through
            ' ConnectionObject.
            DBVersion = gdbMain.Version
        End Get
    End Property

    '********************************************************************************
    'Description: The State property.
    '********************************************************************************
    Public ReadOnly Property State() As Integer
        Get
            ' This holds ADO state flags. 1 means open, and it is the only value that
            ' CloseConnection acts on.
            State = gdbMain.State
        End Get
    End Property

    '********************************************************************************
    'Description: The ConnectionString property.
    '********************************************************************************
    Public Property ConnectionString() As String
        Get
            ' This is the stored string that Connect opens when it is called with no argument.
            ' It is set here, by Initialise or by CreateMDB.
            ConnectionString = gstrConnectionString
        End Get
        Set(ByVal Value As String)
            gstrConnectionString = Value
        End Set
    End Property
    '********************************************************************************
    'Description: The Provider property.
    '********************************************************************************
    Public Property Provider() As String
        Get
            ' Connect applies this to each new Connection when it is not empty. SQLConnect
            ' ignores it and always uses SQLOLEDB.
            Provider = gstrProvider
        End Get
        Set(ByVal Value As String)
            gstrProvider = Value
        End Set
    End Property

    '********************************************************************************
    'Description: The IgnoreSyncErrors property.
    '********************************************************************************
    Public Property IgnoreSyncErrors() As Boolean
        Get
            IgnoreSyncErrors = gblnIgnoreSyncErrors
        End Get
        Set(ByVal Value As Boolean)
            gblnIgnoreSyncErrors = Value
        End Set
    End Property

    '********************************************************************************
    'Description: The ConnectionObject property.
    '********************************************************************************
    Public Property ConnectionObject() As Connection
        Get
            ConnectionObject = gdbMain
        End Get
        Set(ByVal Value As Connection)
            ' Replaces the shared connection without closing the old one. Every later call on
            ' any IDBServer instance works on this object.
            gdbMain = Value
        End Set
    End Property

    '********************************************************************************
    'Description: The ADOErrors property.
    '********************************************************************************
    Public ReadOnly Property ADOErrors() As Errors
        Get
            ADOErrors = gdbMain.Errors
        End Get
    End Property

    '********************************************************************************
    'Description: The IsSQL property.
    '********************************************************************************
    Public Property IsSQL() As Boolean
        Get
            ' Unlike the connection settings, this flag is held per instance, and SQLConnect
            ' does not set it.
            IsSQL = m_bIsSQL
        End Get
        Set(ByVal Value As Boolean)
            m_bIsSQL = Value
        End Set
    End Property

    '********************************************************************************
    'Description: The SQLConnect method.
    '********************************************************************************
    Public Sub SQLConnect(ByRef ServerName As String, ByRef DatabaseName As String)

        ' Any failure is re-raised as vbObjectError + 11, with the original number and
        ' description in the message, so callers see one code for every kind of connection
        ' failure.
        On Error GoTo ErrorHandler

        'Make sure that we close the current connection
        CloseConnection()

        ' A fresh Connection is made each time, after the previous one was closed. The stored
        ' provider and connection string are left untouched, so a later Connect() with no
        ' argument goes back to them.
        gdbMain = New Connection
        With gdbMain
            .Provider = "SQLOLEDB"
            .Properties("Data Source").Value = (ServerName)
            .Properties("Initial Catalog").Value = (DatabaseName)
            ' SSPI uses the Windows identity of the running process, so no user name or
            ' password is passed.
            .Properties("Integrated Security").Value = ("SSPI")
            ' If Open fails, control jumps to the handler and the lock release below is
            ' skipped.
            .Open()
        End With

        'Attempt to lift any open locks (in case of a previous unsuccessful exit)
        Call CheckAndReleaseOpenRecordLocks()

ExitProc:
        Exit Sub
ErrorHandler:
        Err.Raise(vbObjectError + 11, "IDBServer.SQLConnect", "Data Engine Misbehaved on SQLConnect, Error Number: [" & Err.Number & "]" & vbNewLine & "Reason: Cannot Connect to Data Source." & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Sub

    '********************************************************************************
    'Description: The Connect method.
    '********************************************************************************
    Public Sub Connect(Optional ByRef ConnectionString As String = "")

        On Error GoTo ErrorHandler

        'Make sure that we close the current connection
        CloseConnection()

        gdbMain = New Connection
        ' With an empty stored provider the Connection keeps ADO's default, so the connection
        ' string must then name its own provider.
        If Not gstrProvider = "" Then
            gdbMain.Provider = gstrProvider
        End If
        ' A non-blank argument is trimmed and used for this call only; it is not saved into
        ' gstrConnectionString. A blank or whitespace-only argument falls back to the stored
        ' string.
        If Not Trim(ConnectionString) = "" Then
            gdbMain.Open((Trim(ConnectionString)))
        Else
            gdbMain.Open((gstrConnectionString))
        End If

        'Attempt to lift any open locks (in case of a previous unsuccessful exit)
        Call CheckAndReleaseOpenRecordLocks()

ExitProc:
        Exit Sub
ErrorHandler:
        Err.Raise(vbObjectError + 11, "IDBServer.Connect", "Data Engine Misbehaved on Connect, Error Number: [" & Err.Number & "]" & vbNewLine & "Reason: Cannot Connect to Data Source." & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Sub

    '********************************************************************************
    'Description: The Initialise method.
    '********************************************************************************
    Public Sub Initialise(ByRef ConnectionString As String, Optional ByRef Provider As String = "Microsoft.Jet.OLEDB.4.0")

        On Error GoTo ErrorHandler

        ' Blank arguments leave the current values in place, so Initialise("", "") changes
        ' nothing. Nothing is opened here, so Connect must be called afterwards.
        If Not Trim(ConnectionString) = "" Then
            gstrConnectionString = Trim(ConnectionString)
        End If
        ' Provider defaults to Jet 4.0 when omitted, so a call with only a connection string
        ' also replaces any provider set before.
        If Not Trim(Provider) = "" Then
            gstrProvider = Trim(Provider)
        End If

ExitProc:
        Exit Sub
ErrorHandler:
        Err.Raise(vbObjectError + 11, "IDBServer.Initialise", "Data Engine Misbehaved on Initialise, Error Number: [" & Err.Number & "]" & vbNewLine & "Reason: Cannot Connect to Data Source." & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Sub

    '********************************************************************************
    'Description: The CloseConnection method.
    '********************************************************************************
    Public Sub CloseConnection()

        ' Does nothing when no Connection exists or its state is not 1, so it can run before
        ' any connect or twice in a row.
        If Not gdbMain Is Nothing Then
            If gdbMain.State = ADODB.ObjectStateEnum.adStateOpen Then
                gdbMain.Close()
            End If
        End If

    End Sub

    '********************************************************************************
    'Description: The Terminate method.
    '********************************************************************************
    Public Sub Terminate()

        ' Errors are ignored so cleanup keeps going, for example when gdbMain was never
        ' created.
        On Error Resume Next

        'Close the connection
        CloseConnection()

        'reset persistance
        gstrProvider = ""
        ' After this, Connect() with no argument has no stored string to open until Initialise
        ' or ConnectionString sets one again. gstrAuthenticatedUser and IsSQL are kept.
        gstrConnectionString = ""

        'Destroy the object
        gdbMain.dispose()

    End Sub

    '********************************************************************************
    'Description: The CreateMDB method.
    '********************************************************************************
    Public Function CreateMDB(ByVal Path As String, ByRef Name As String, Optional ByRef BuildTables As Boolean = False) As Boolean

        Const ProcName As String = "CreateMDB"

        On Error GoTo ErrorHandler

        Dim mobjDBStructures As IDBStructures
        Dim mstrMDB As String
        Dim mCat As ADOX.Catalog

        mCat = New ADOX.Catalog
        ' A trailing backslash is dropped and the extension is added only when missing. For
        ' example, Path "C:\Data\" with Name "Loans" gives "C:\Data\Loans.mdb", and Name
        ' "Loans.mdb" gives the same file.
        If Right(Path, 1) = "\" Then
            Path = Left(Path, Len(Path) - 1)
        End If
        mstrMDB = Trim(Path & "\" & Name)
        If Right(mstrMDB, 4) <> ".mdb" Then
            mstrMDB = mstrMDB & ".mdb"
        End If

        'create the file if it doesn't already exist
        If Not FileIO.FileSystem.FileExists(mstrMDB) Then
            ' Catalog.Create makes the empty Jet file and leaves the catalog's
            ' ActiveConnection open on it, and that connection is taken over as gdbMain below.
            mCat.Create("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mstrMDB & ";Jet OLEDB:Database Password=;Jet OLEDB:Engine Type=5;")
            RaiseEvent MDBCreated()
            ' The result is True only on this branch. When the file already exists the
            ' function returns False, the default Boolean value, even though it still
            ' connects.
            CreateMDB = True
            'set the connection string for access through this object
            CloseConnection()
            gdbMain = mCat.ActiveConnection
            gstrProvider = "Microsoft.Jet.OLEDB.4.0"
            ' Only the file path is stored as the connection string, while the Jet provider is
            ' stored separately.
            gstrConnectionString = mstrMDB
        Else
            'Make sure that we close the current connection
            If Not gdbMain Is Nothing Then
                ' This is the same check as CloseConnection: only an open connection (state 1)
                ' is closed before it is replaced.
                If gdbMain.State = ADODB.ObjectStateEnum.adStateOpen Then
                    gdbMain.Close()
                End If
            End If
            'if the file already exists just connect
            gdbMain = New Connection
            With gdbMain
                ' An existing file is opened with its provider named inline. gstrProvider and
                ' gstrConnectionString keep their earlier values in this case.
                .Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & mstrMDB)
            End With
        End If

        mobjDBStructures = New IDBStructures
        ' BuildMDBTables runs only after gdbMain points at the target file, whether that file
        ' was just created or already existed.
        If BuildTables Then
            'build the tables
            Call mobjDBStructures.BuildMDBTables()
            mobjDBStructures = Nothing
        End If

ExitProc:
        'Destroy the catalog object
        On Error Resume Next
        ' Errors are ignored from here on, so releasing the catalog cannot raise a second
        ' error.
        mCat = Nothing
        Exit Function
ErrorHandler:
        ' Failures are re-raised as vbObjectError + 20, which is separate from the +11 used by
        ' the connection methods.
        Err.Raise(vbObjectError + 20, "IDBServer.CreateMDB", "Data Engine Misbehaved on " & ProcName & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExitProc
    End Function

    '********************************************************************************
    'Description: The PropertyRefresh type.
    '********************************************************************************
    Public Enum PropertyRefresh
        ''' <summary>
        ''' Refresh_All is 0, the value an unassigned PropertyRefresh variable holds.
        ''' </summary>
        Refresh_All = 0
        Quick_Refresh = 1
        No_Refresh = 2
    End Enum

End Class
