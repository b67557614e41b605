' Holds one row of the AccountActivities table in private fields and moves it between those fields
' and the base class's TableTemp recordset. RefreshMembers copies the current row into the fields.
' Update and AddNew write the fields back through SaveMembers. Either save path first opens
' TableTemp if it is missing or closed. Every property setter sets the dirty flag, and each
' successful save clears it.
Option Explicit On
''' <summary>
''' Data driven object to access individual records of Table AccountActivities, shaped as
''' LoanActivity is for LoanActivities.
''' </summary>
Public Class AccountActivity
    Inherits EngineDataClassBase

    Private Const cstTableName As String = "AccountActivities"
    ''' <summary>
    ''' The query ends in WHERE and a space, so any use of it needs a condition appended to form
    ''' valid SQL.
    ''' </summary>
    Private Const cstDefaultQuery As String = "SELECT * FROM AccountActivities WHERE "
    Private mlngActivityID As Integer
    Private mlngAccountID As Integer
    Private mlngStatusID As Integer
    Private menuAction As AccountActions
    Private mstrNotes As String
    Private mstrUserLogin As String
    Private mstrComputer As String
    Private mstrIPAddress As String
    Private mdteTimeStamp As Date

    ''' <summary>
    ''' These numbers are what the Action column stores, and RefreshMembers reads them back as
    ''' Short, so renumbering a member would misread rows already saved.
    ''' </summary>
    Public Enum AccountActions
        Account_Created = 0
        Account_Edited = 1
        Account_Deleted = 2
        Account_Printed = 3
        Account_Searched = 4
        Account_Changed_Status = 5
    End Enum

    Public Event Refresh()
    Public Event Added()

    ''' <summary>
    ''' A new object counts as neither dirty nor synchronised until RefreshMembers or SaveMembers
    ''' sets IsSynchronised.
    ''' </summary>
    Public Sub New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        IsDirty = False
        IsSynchronised = False
    End Sub

    Public Property [ActivityID]() As Integer
        Get
            ActivityID = mlngActivityID
        End Get
        Set(ByVal Value As Integer)
            ' Setting ActivityID marks the object dirty like any other field, and a nonzero value
            ' makes Update overwrite that row instead of adding one.
            mlngActivityID = Value
            SetIsDirty(True)
        End Set
    End Property
    Public Property [AccountID]() As Integer
        Get
            AccountID = mlngAccountID
        End Get
        Set(ByVal Value As Integer)
            mlngAccountID = Value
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
    Public Property [Action]() As AccountActions
        Get
            Action = menuAction
        End Get
        Set(ByVal Value As AccountActions)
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
            SetIsDirty(True)
        End Set
    End Property
    Public Property [IPAddress]() As String
        Get
            IPAddress = mstrIPAddress
        End Get
        Set(ByVal Value As String)
            mstrIPAddress = Value
            SetIsDirty(True)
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

    ''' <summary>Copies the current record into the members.</summary>
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo ErrLabel
        ' With no current row, such as an empty result or a cursor past the end, the fields keep
        ' their old values, IsSynchronised is unchanged and Refresh is not raised.
        If TableTemp.BOF Or TableTemp.EOF Then Exit Sub
        With TableTemp
            mlngActivityID = GetField(.Fields("ActivityID"), VariantType.Integer)
            mlngAccountID = GetField(.Fields("AccountID"), VariantType.Integer)
            mlngStatusID = GetField(.Fields("StatusID"), VariantType.Integer)
            menuAction = GetField(.Fields("Action"), VariantType.Short)
            mstrNotes = GetField(.Fields("Notes"), VariantType.String)
            mstrUserLogin = GetField(.Fields("UserLogin"), VariantType.String)
            mstrIPAddress = GetField(.Fields("IPAddress"), VariantType.String)
            mstrComputer = GetField(.Fields("Computer"), VariantType.String)
            mdteTimeStamp = GetField(.Fields("TimeStamp"), VariantType.Date)
            IsSynchronised = True
            RaiseEvent Refresh()
        End With
ExitLabel:
        Exit Sub
ErrLabel:
        ' When gblnIgnoreSyncErrors is True, a field that fails to read is skipped and the
        ' remaining fields are still copied. Otherwise the error is raised again as vbObjectError
        ' + 13, with the original number and description.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, TypeName(Me) & ".RefreshMembers", _
            "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Sub

    ''' <summary>Adds the entry when it has no ActivityID yet, else writes it over its row.</summary>
    Public Function Update() As Boolean
        On Error GoTo ErrLabel
        If TableTemp Is Nothing OrElse TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            ' The table is opened with no record positioned, because both save paths position the
            ' cursor themselves.
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        ' An ActivityID of 0 means the entry was never saved, so it is added and AddNew fills in
        ' the ID.
        If mlngActivityID = 0 Then
            Update = (AddNew() <> 0)
        Else
            ' Find searches forward from the current row, so moving to the first row ensures that
            ' a row before the cursor is still found.
            TableTemp.MoveFirst()
            TableTemp.Find("ActivityID = " & mlngActivityID, 0, ADODB.SearchDirectionEnum.adSearchForward)
            ' If no row has this ID, nothing is written, IsDirty stays as it was, and Update
            ' returns its default of False.
            If Not TableTemp.EOF Then
                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                Update = True
            End If
        End If
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 10, TypeName(Me) & ".Update", _
           "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function

    ''' <summary>Adds a row and returns its new ActivityID.</summary>
    Public Function AddNew() As Integer
        On Error GoTo ErrLabel
        If TableTemp Is Nothing OrElse TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        TableTemp.AddNew()
        SaveMembers()
        TableTemp.Update()
        ' The ID is read back after the row is written, so it holds the value stored in the
        ' database, which AddNew both returns and keeps.
        mlngActivityID = GetField(TableTemp.Fields("ActivityID"), VariantType.Integer)
        AddNew = mlngActivityID
        IsDirty = False
        RaiseEvent Added()
ExitLabel:
        Exit Function
ErrLabel:
        Err.Raise(vbObjectError + 3, TypeName(Me) & ".AddNew", _
            "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitLabel
    End Function

    ''' <summary>
    ''' Writes every field except ActivityID into the row TableTemp is on. The caller must first
    ''' position the recordset on a new or found row and call TableTemp.Update afterwards for the
    ''' write to be committed.
    ''' </summary>
    Private Sub SaveMembers()
        With TableTemp
            PutField(.Fields("AccountID"), mlngAccountID, 0)
            PutField(.Fields("StatusID"), mlngStatusID, 0)
            PutField(.Fields("Action"), menuAction, 0)
            PutField(.Fields("Notes"), mstrNotes, 0)
            PutField(.Fields("UserLogin"), mstrUserLogin, 0)
            PutField(.Fields("IPAddress"), mstrIPAddress, 0)
            PutField(.Fields("Computer"), mstrComputer, 0)
            PutField(.Fields("TimeStamp"), mdteTimeStamp, 0)
            ' IsSynchronised is set here, before the caller's TableTemp.Update commits the row.
            IsSynchronised = True
        End With
    End Sub
End Class
