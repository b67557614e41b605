Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' Each instance holds one Accounts row in private members and works on it in two ways. Single-row
''' reads and writes go through the base class's TableTemp recordset, which is positioned with Find.
''' Bulk changes, deletes and locks run as SQL through gdbMain, and TableTemp is then requeried so
''' it shows those changes.
''' </summary>
Public Class Account
	Inherits EngineDataClassBase

    ''' <summary>
    ''' Passed to the base class as TableName, and also used as the key under which record locks are
    ''' written to and released from the registry.
    ''' </summary>
    Private Const cstTableName As String = "Accounts"
    ''' <summary>
    ''' The default query ends in WHERE, so any use of it needs a condition appended.
    ''' </summary>
    Private Const cstDefaultQuery As String = "SELECT * FROM Accounts WHERE "
    'Events
    Public Event Refresh()
    ''' <summary>
    ''' Raised by Load when the table has rows but none with the requested AccountID. An empty table
    ''' returns False without raising it.
    ''' </summary>
    Public Event NotFound()
    ''' <summary>
    ''' Raised by SaveChanges when the object is not synchronised with the table, in which case
    ''' nothing is written.
    ''' </summary>
    Public Event NotSaved()
    Public Event Loaded()
	Public Event Saved()
    Public Event Added()
	Public Event Deleted()
    Public Event Changed()

    'local variable(s) to hold property value(s)
    Private mblnLockedRecord As Boolean
    ''' <summary>
    ''' LockedBy, LockedOn and LockedAt are filled only by IsRecordLocked. They are blanked when the
    ''' row is not locked, so they describe the last lock check and not the loaded row.
    ''' </summary>
    Private mstrLockedBy As String
    Private mstrLockedOn As String
    Private mdteLockedAt As Date
    ''' <summary>
    ''' Zero means the account has not been saved yet; IsNew and Update depend on this. AddNew sets
    ''' it to the key read back from the inserted row.
    ''' </summary>
    Private mlngAccountID As Integer
	Private mlngBranchID As Integer
	Private mstrName As String
	Private mstrReference As String
	Private mlngStatusID As Integer
	Private mdteAccountDate As Date
	Private mblnCompleted As Boolean
	Private mdteLateDate As Date
	Private mstrCreator As String
	Private mstrAmendor As String
	Private mdteCreateDate As Date
	Private mdteAmendDate As Date
	Private mblnRecycled As Boolean
	Private mdteRecycledDate As Date
	Private mstrRecycledBy As String
    Private mstrNotes As String

    ''' <summary>
    ''' The line items of this account. It is filled by LoadAccountItems and compared with the
    ''' stored items by SaveAccountItems, which deletes any stored item that is no longer in it.
    ''' </summary>
    Public AccountItems As New AccountItems

    ''' <summary>
    ''' The base class learns the table name and default query here. The object starts clean and
    ''' unsynchronised, so SaveChanges refuses to write until a Load, RefreshMembers or SaveMembers
    ''' has run.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        IsDirty = False
        IsSynchronised = False
    End Sub

    ''' <summary>
    ''' Valid only after IsRecordLocked has run; loading an account does not read the lock columns.
    ''' </summary>
    Public Overloads ReadOnly Property LockedRecord() As Boolean
        Get
            'Return it to the user
            LockedRecord = mblnLockedRecord

        End Get
    End Property
    Public ReadOnly Property LockedBy() As String
        Get
            'Return it to the user
            LockedBy = mstrLockedBy

        End Get
    End Property
    Public ReadOnly Property LockedOn() As String
        Get
            'Return it to the user
            LockedOn = mstrLockedOn

        End Get
    End Property
    Public ReadOnly Property LockedAt() As Date
        Get
            'Return it to the user
            LockedAt = mdteLockedAt

        End Get
    End Property


    ''' <summary>
    ''' Setting any property marks the object dirty, which lets SaveChanges write it without
    ''' ForceUpdate. RefreshMembers writes the private members directly, so loading a row does not
    ''' mark the object dirty.
    ''' </summary>
    Public Overloads Property AccountID() As Integer
		Get
			'Return it to the user
			AccountID = mlngAccountID

		End Get
		Set(ByVal Value As Integer)
			'Set the value
			mlngAccountID = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property BranchID() As Integer
		Get
			'Return it to the user
			BranchID = mlngBranchID

		End Get
		Set(ByVal Value As Integer)
			'Set the value
			mlngBranchID = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property Name() As String
		Get
			'Return it to the user
			Name = mstrName

		End Get
		Set(ByVal Value As String)
			'Set the value
			mstrName = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property Reference() As String
		Get
			'Return it to the user
			Reference = mstrReference

		End Get
		Set(ByVal Value As String)
			'Set the value
			mstrReference = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property StatusID() As Integer
		Get
			'Return it to the user
			StatusID = mlngStatusID

		End Get
		Set(ByVal Value As Integer)
			'Set the value
			mlngStatusID = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property AccountDate() As Date
		Get
			'Return it to the user
			AccountDate = mdteAccountDate

		End Get
		Set(ByVal Value As Date)
			'Set the value
			mdteAccountDate = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property Completed() As Boolean
		Get
			'Return it to the user
			Completed = mblnCompleted

		End Get
		Set(ByVal Value As Boolean)
			'Set the value
			mblnCompleted = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property LateDate() As Date
		Get
			'Return it to the user
			LateDate = mdteLateDate

		End Get
		Set(ByVal Value As Date)
			'Set the value
			mdteLateDate = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property Creator() As String
		Get
			'Return it to the user
			Creator = mstrCreator

		End Get
		Set(ByVal Value As String)
			'Set the value
			mstrCreator = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property Amendor() As String
		Get
			'Return it to the user
			Amendor = mstrAmendor

		End Get
		Set(ByVal Value As String)
			'Set the value
			mstrAmendor = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property CreateDate() As Date
		Get
			'Return it to the user
			CreateDate = mdteCreateDate

		End Get
		Set(ByVal Value As Date)
			'Set the value
			mdteCreateDate = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property AmendDate() As Date
		Get
			'Return it to the user
			AmendDate = mdteAmendDate

		End Get
		Set(ByVal Value As Date)
			'Set the value
			mdteAmendDate = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property Recycled() As Boolean
		Get
			'Return it to the user
			Recycled = mblnRecycled

		End Get
		Set(ByVal Value As Boolean)
			'Set the value
			mblnRecycled = Value
			SetIsDirty(True)
		End Set
	End Property
	Public Overloads Property RecycledDate() As Date
		Get
			'Return it to the user
			RecycledDate = mdteRecycledDate

		End Get
		Set(ByVal Value As Date)
			'Set the value
			mdteRecycledDate = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property RecycledBy() As String
		Get
			'Return it to the user
			RecycledBy = mstrRecycledBy

		End Get
		Set(ByVal Value As String)
			'Set the value
			mstrRecycledBy = Value
			IsDirty = True
		End Set
	End Property
	Public Overloads Property Notes() As String
		Get
			'Return it to the user
			Notes = mstrNotes

		End Get
		Set(ByVal Value As String)
			'Set the value
			mstrNotes = Value
			SetIsDirty(True)
		End Set
	End Property

    ''' <summary>
    ''' True while AccountID is 0, so a loaded or just-added account is never new. An account
    ''' deleted elsewhere still counts as not new.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        Get
            'Return it to the user
            IsNew = IIf(mlngAccountID = 0, True, False)

        End Get
    End Property
    ''' <summary>
    ''' AccountID is ByRef. When a caller passes a variable holding 0, that variable comes back
    ''' holding the current mlngAccountID.
    ''' </summary>
    Public Overloads Function Load(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo LoadTblAccountErr

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            ' A closed or missing recordset is opened with no current record, which is why
            ' MoveFirst and Find are needed below before any row can be read.
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if tblAccount is closed
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Check for No Records Condition and return message if true
        If TableTemp.BOF And TableTemp.EOF Then
            ' An empty table leaves the result False and raises neither Loaded nor NotFound.
            Exit Function
        End If

        ' ADO Find searches forward from the current row, so the cursor is moved to the first row
        ' first. Otherwise a row before the current position would be missed.
        TableTemp.MoveFirst()
        ' A failed Find leaves the cursor at EOF, and the next line turns that into NoMatch.
        TableTemp.Find("AccountID = " & AccountID)

        'Set the NoMatch property based on the EOF property
        NoMatch = EOF()

        'Refresh this object
        If Not NoMatch Then

            ' Copies the found row into the members. The object is then marked synchronised and
            ' clean, so a later SaveChanges writes back to this same row.
            RefreshMembers()
            Load = True
            IsSynchronised = True
            IsDirty = False

            'Raise the Loaded event
            RaiseEvent Loaded()

        Else
            'Raise the NotFound event
            RaiseEvent NotFound()

            Load = False
            ' A failed load leaves the members as they were but marks them unsynchronised, so
            ' SaveChanges raises NotSaved until a successful load or save.
            IsSynchronised = False

        End If

LoadTblAccountExit:
        Exit Function

LoadTblAccountErr:
        ' The error is passed to the caller with the method as its source, and with the provider's
        ' number and text in the message.
        Err.Raise(vbObjectError + 8, "Account.Load", "Data Engine Misbehaved on " & "Load" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume LoadTblAccountExit

    End Function

    ''' <summary>
    ''' Runs its own query on gdbMain rather than using TableTemp, so the position of TableTemp and
    ''' the loaded members are not disturbed. It also sets NoMatch as a side effect.
    ''' </summary>
    Public Overloads Function Exists(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo ExistsErr

        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Open a separate recordset
        Dim rsTemp As Recordset = gdbMain.Execute("SELECT DISTINCT AccountID FROM Accounts WHERE AccountID = " & AccountID)

        'Check for No Records Condition and return message if true
        If rsTemp.BOF And rsTemp.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If

        'Update this object
        Exists = Not (NoMatch)

ExistsExit:
        'Close the Connection
        On Error Resume Next
        ' Closing is attempted under Resume Next, so a failure to close never replaces the result.
        rsTemp.Close()
        rsTemp.dispose()
        Exit Function

ExistsErr:
        Err.Raise(vbObjectError + 18, "Account.Exists", "Data Engine Misbehaved on " & "Exists" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExistsExit

    End Function

    ''' <summary>
    ''' Reads the row at the current TableTemp position into the members. At BOF or EOF it returns
    ''' without changing anything and without raising Refresh.
    ''' </summary>
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)

        On Error GoTo RefreshMembersErr

        Dim rsTemp As Recordset

        'Check for EOF or BOF in the recordset
        If TableTemp.BOF Or TableTemp.EOF Then Exit Sub

        'Get the data from the recordset
        rsTemp = TableTemp
        ' Each column goes through GetField with the VB type constant of its member. AccountID is
        ' read here, so after any refresh the object points at the row it came from.
        mlngAccountID = GetField(rsTemp.Fields("AccountID"), vbInteger)
        mlngBranchID = GetField(rsTemp.Fields("BranchID"), vbInteger)
        mstrName = GetField(rsTemp.Fields("Name"), vbString)
        mstrReference = GetField(rsTemp.Fields("Reference"), vbString)
        mlngStatusID = GetField(rsTemp.Fields("StatusID"), vbInteger)
        mdteAccountDate = GetField(rsTemp.Fields("AccountDate"), vbDate)
        mblnCompleted = GetField(rsTemp.Fields("Completed"), vbBoolean)
        mdteLateDate = GetField(rsTemp.Fields("LateDate"), vbDate)
        mstrCreator = GetField(rsTemp.Fields("Creator"), vbString)
        mstrAmendor = GetField(rsTemp.Fields("Amendor"), vbString)
        mdteCreateDate = GetField(rsTemp.Fields("CreateDate"), vbDate)
        mdteAmendDate = GetField(rsTemp.Fields("AmendDate"), vbDate)
        mblnRecycled = GetField(rsTemp.Fields("Recycled"), vbBoolean)
		mdteRecycledDate = GetField(rsTemp.Fields("RecycledDate"), vbDate)
		mstrRecycledBy = GetField(rsTemp.Fields("RecycledBy"), vbString)
        mstrNotes = GetField(rsTemp.Fields("Notes"), vbString)
        rsTemp = Nothing

        IsSynchronised = True

        RaiseEvent Refresh()

RefreshMembersExit:
        Exit Sub

RefreshMembersErr:
        'Clean up
        If gblnIgnoreSyncErrors Then
            ' With gblnIgnoreSyncErrors set, a column that fails to read is skipped and the
            ' remaining columns are still read. The object then still ends up marked synchronised.
            Resume Next
        End If
        Err.Raise(vbObjectError + 13, "Account.RefreshMembers", "Data Engine Misbehaved on " & "RefreshMembers" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume RefreshMembersExit

    End Sub

    ''' <summary>
    ''' New accounts are inserted and existing ones are written with a forced save that first finds
    ''' the row by mlngAccountID.
    ''' </summary>
    Public Overloads Function Update() As Boolean

        On Error GoTo UpdateErr

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if tblAccount is closed
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If IsNew() Then
            ' The result is True when AddNew returns a nonzero key.
            Update = AddNew() <> 0
        Else
            ' Marking the object synchronised lets SaveChanges pass its guard even when no Load
            ' has run, for example after the properties were filled by hand for an existing
            ' AccountID.
            IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If

UpdateExit:
        Exit Function

UpdateErr:
        Err.Raise(vbObjectError + 10, "Fee.Update", "Data Engine Misbehaved on " & "Update" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume UpdateExit

    End Function

    ''' <summary>
    ''' Deletes through SQL rather than through the recordset, so the row goes even if TableTemp was
    ''' never opened. Line items are not touched here; DeleteAccount does that.
    ''' </summary>
    Public Overloads Function Delete(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo DeleteErr

        Dim lngRecordCount As Integer

        'Check for an AccountID
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Delete the record
        gdbMain.Execute("DELETE FROM Accounts WHERE AccountID = " & AccountID, lngRecordCount)

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            If TableTemp.State = ObjectStateEnum.adStateOpen Then
                ' Requerying drops the deleted row from the cached recordset, so later Find calls
                ' cannot land on it.
                TableTemp.Requery()
            End If
        End If

        ' The result is True only when exactly one row was removed. A missing AccountID gives 0
        ' rows, so the result is False and no Deleted event is raised.
        If lngRecordCount = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If

DeleteExit:
        Exit Function

DeleteErr:
        Err.Raise(vbObjectError + 10, "Account.Delete", "Data Engine Misbehaved on " & "Delete" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteExit

    End Function

    ''' <summary>
    ''' Removes every account, recycled or not, and leaves the line items. The result is True when
    ''' at least one row was deleted.
    ''' </summary>
    Public Overloads Function DeleteAll() As Boolean

        On Error GoTo DeleteAllErr

        Dim lngRecordCount As Integer

        'Delete all the records
        gdbMain.Execute("DELETE FROM Accounts", lngRecordCount)

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            If TableTemp.State = ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If
        If lngRecordCount > 0 Then
            DeleteAll = True
        End If

DeleteAllExit:
        Exit Function

DeleteAllErr:
        Err.Raise(vbObjectError + 10, "Account.DeleteAll", "Data Engine Misbehaved on " & "DeleteAll" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteAllExit

    End Function

    ''' <summary>
    ''' Deletes through the open recordset instead of SQL. It finds the row the same way Load does
    ''' and deletes the row under the cursor.
    ''' </summary>
    Public Overloads Function Kill(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo KillErr

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Check for No Records Condition and return message if true
        If TableTemp.BOF And TableTemp.EOF Then
            ' An empty table returns False without raising Deleted.
            Exit Function
        End If

        TableTemp.MoveFirst()
        TableTemp.Find("AccountID = " & AccountID)

        If Not EOF() Then
            TableTemp.Delete()
            Kill = True
            RaiseEvent Deleted()
        End If

KillExit:
        Exit Function

KillErr:
        Err.Raise(vbObjectError + 10, "Account.Kill", "Data Engine Misbehaved on " & "Kill" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume KillExit

    End Function

    ''' <summary>
    ''' Inserts a new row from the current members and returns the key the database gave it. Update
    ''' and SaveAccount both insert this way.
    ''' </summary>
    Public Function AddNew() As Integer

        On Error GoTo AddNewErr

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if tblAccount is closed
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        TableTemp.AddNew()

        ' SaveMembers writes every column except AccountID, so the key comes from the database
        ' rather than from the object.
        SaveMembers()

        TableTemp.Update()

        ' The key is read back only after Update has committed the row. Later activity entries and
        ' line items are stored under this value.
        mlngAccountID = GetField(TableTemp.Fields("AccountID"), vbInteger)

        AddNew = mlngAccountID
        ' The insert is marked clean. SaveMembers has already marked it synchronised, so a
        ' following SaveChanges can write to the same row.
        IsDirty = False
        RaiseEvent Saved()
        RaiseEvent Added()

AddNewExit:
        Exit Function

AddNewErr:
        Err.Raise(vbObjectError + 3, "Account.AddNew", "Data Engine Misbehaved on " & "AddNew" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume AddNewExit

    End Function

    ''' <summary>
    ''' Writes the members to the current TableTemp row. Without ForceUpdate it writes only when the
    ''' object is dirty, and it writes to whatever row the cursor is on. With ForceUpdate it first
    ''' finds the row by mlngAccountID.
    ''' </summary>
    Public Overloads Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)

        On Error GoTo SaveChangesErr

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if tblAccount is closed
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        ' An unsynchronised object is never written; the caller is told through NotSaved instead
        ' of an error.
        If Not (IsSynchronised) Then
            'Raise the NotSaved event
            RaiseEvent NotSaved()
            'Check for values that need to be updated and update if required
        ElseIf IsDirty Or ForceUpdate Then
            'Find the required record
            If ForceUpdate Then
                ' Same MoveFirst-then-Find pattern as Load, because Find only searches forward.
                TableTemp.MoveFirst()
                TableTemp.Find("AccountID = " & mlngAccountID)
                'Check for No Records Condition and return message if true
            End If
            ' Checked even without ForceUpdate. A cursor left at EOF by an earlier failed Find
            ' therefore blocks the write silently.
            NoMatch = EOF()
            If Not NoMatch Then
                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                'Raise the Saved event
                RaiseEvent Saved()
            End If
        End If

SaveChangesExit:
        Exit Sub

SaveChangesErr:
        Err.Raise(vbObjectError + 4, "Account.SaveChanges", "Data Engine Misbehaved on " & "SaveChanges" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SaveChangesExit

    End Sub

    ''' <summary>
    ''' Copies the members into the fields of the current TableTemp row but does not commit them.
    ''' Callers must call TableTemp.Update afterwards, as AddNew and SaveChanges do.
    ''' </summary>
    Private Sub SaveMembers()

        'Error traps will cause the control to fire off on a false condition
        On Error GoTo SaveMembersErr


        'Save the data to the recordset.
        With TableTemp
			' The lock columns and AccountID are not written here, so saving an account never
			' changes its lock state or its key.
			PutField(.Fields("BranchID"), mlngBranchID, 0)
			PutField(.Fields("Name"), mstrName, 0)
			PutField(.Fields("Reference"), mstrReference, 0)
			PutField(.Fields("StatusID"), mlngStatusID, 0)
			PutField(.Fields("AccountDate"), mdteAccountDate, 0)
			PutField(.Fields("Completed"), mblnCompleted, 0)
			PutField(.Fields("LateDate"), mdteLateDate, 0)
			PutField(.Fields("Creator"), mstrCreator, 0)
			PutField(.Fields("Amendor"), mstrAmendor, 0)
			PutField(.Fields("CreateDate"), mdteCreateDate, 0)
			PutField(.Fields("AmendDate"), mdteAmendDate, 0)
			PutField(.Fields("Recycled"), mblnRecycled, 0)
			PutField(.Fields("RecycledDate"), mdteRecycledDate, 0)
			PutField(.Fields("RecycledBy"), mstrRecycledBy, 0)
            PutField(.Fields("Notes"), mstrNotes, 0)
        End With

        IsSynchronised = True

SaveMembersExit:
        Exit Sub

SaveMembersErr:
        If gblnIgnoreSyncErrors Then
            ' With gblnIgnoreSyncErrors set, a field that fails to write is skipped. The caller's
            ' Update still commits the fields that were written.
            Resume Next
        End If
        Err.Raise(vbObjectError + 19, "Account.SaveMembers", "Data Engine Misbehaved on " & "SaveMembers" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SaveMembersExit

    End Sub
    ''' <summary>
    ''' The items are loaded only when the account itself was found. If the account is missing, the
    ''' result is False and AccountItems is left as it was.
    ''' </summary>
    Public Function LoadAccount(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo LoadAccountErr

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Load the Account
        If Load(AccountID) Then

            'Load the AccountItems
            LoadAccountItems(AccountID)

            LoadAccount = True

        End If

LoadAccountExit:
        Exit Function

LoadAccountErr:
        Err.Raise(vbObjectError + 10, "Account.LoadAccount", "Data Engine Misbehaved on " & "LoadAccount" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume LoadAccountExit

    End Function

    ''' <summary>
    ''' AccountItems is recreated if it has been set to Nothing. The load is then delegated to it,
    ''' passing 0 as its second argument.
    ''' </summary>
    Public Function LoadAccountItems(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo LoadAccountItemsErr

        If AccountItems Is Nothing Then
            AccountItems = New AccountItems
        End If

        'Load the Account Items for the Account
        LoadAccountItems = AccountItems.LoadAccount(AccountID, 0)

LoadAccountItemsExit:
        Exit Function

LoadAccountItemsErr:
        Err.Raise(vbObjectError + 10, "Account.LoadAccountItems", "Data Engine Misbehaved on " & "LoadAccountItems" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume LoadAccountItemsExit

    End Function
    ''' <summary>
    ''' Entry point for a full save. It decides between insert and edit with a fresh Exists query,
    ''' stamps who and when, records an activity, then saves the line items. The order matters,
    ''' because the activity and items need the key that an insert creates.
    ''' </summary>
    Public Function SaveAccount(Optional ByRef AccountID As Integer = 0, Optional ByRef NoActivity As Boolean = False) As Boolean

        On Error GoTo SaveAccountErr

        Dim blnNewRecord As Boolean
        Dim enuAction As AccountActivity.AccountActions
        Dim clsStatusCode As New StatusCode

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        ' Checks the database rather than IsNew. An account whose AccountID is set but whose row
        ' is gone is therefore inserted again as new, and gets a new key.
        blnNewRecord = Not Exists(AccountID)

        If blnNewRecord Then
            'This is the start of the lifecyle
            mstrCreator = GetAuthenticatedUser()
            mdteCreateDate = Now()

            enuAction = AccountActivity.AccountActions.Account_Created

            ' A new account always starts at whatever status SelectFirstStatusCode picks, whatever
            ' StatusID was set before.
            clsStatusCode.SelectFirstStatusCode()
            mlngStatusID = clsStatusCode.StatusID

            'Save it
            AccountID = AddNew()

        Else
            IsSynchronised = True
            mstrAmendor = GetAuthenticatedUser()
            mdteAmendDate = Now()

            enuAction = AccountActivity.AccountActions.Account_Edited
            ' A forced save, so the row is found by mlngAccountID even if the object is not dirty.
            ' Synchronised is set first so the save is not refused.
            SaveChanges(True)

        End If

        'Write activities
        If Not (NoActivity) Then
            ' The activity entry is stamped with mlngAccountID, which is why it is written after
            ' AddNew has set it.
            WriteAccountActivity(enuAction, mlngStatusID, "")
        End If

        SaveAccountItems(AccountID)

        SaveAccount = True

SaveAccountExit:
        Exit Function

SaveAccountErr:
        Err.Raise(vbObjectError + 10, "Account.SaveAccount", "Data Engine Misbehaved on " & "SaveAccount" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SaveAccountExit

    End Function

    ''' <summary>
    ''' Brings the stored items into line with the in-memory AccountItems. Stored items whose ItemID
    ''' is missing from memory are deleted one by one, then the whole in-memory collection is saved
    ''' under AccountID.
    ''' </summary>
    Public Overloads Function SaveAccountItems(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo SaveAccountItemsErr

        Dim blnFound As Boolean
        Dim cltAccountItems As AccountItems
        Dim cAccountItemCached As AccountItem
        Dim cAccountItemCurrent As AccountItem

        'Check we have somewhere to put the items
        If AccountItems Is Nothing Then
            AccountItems = New AccountItems
        End If

        'We are only interested in cached Account Items that don't exist in the current AccountItems
        'Populate cltAccountItems (cached)
        cltAccountItems = New AccountItems
        ' A second collection is loaded from the database so it can be compared by ItemID with the
        ' in-memory one.
        cltAccountItems.LoadAccount(AccountID, 0)

        'Delete specific AccountItems (cached)
        For Each cAccountItemCached In cltAccountItems
            For Each cAccountItemCurrent In AccountItems
                ' Example: stored items 5, 6 and 7 against in-memory items 5 and 7 leave only item
                ' 6 unmatched, and it is deleted.
                If cAccountItemCached.ItemID = cAccountItemCurrent.ItemID Then
                    blnFound = True
                    Exit For
                Else
                    blnFound = False
                End If
            Next cAccountItemCurrent
            'If cAccountItem(cached) is not an element of AccountItems then delete it
            If Not (blnFound) Then
                cAccountItemCached.Delete(cAccountItemCached.ItemID)
            End If
        Next

        'Save all AccountItems
        AccountItems.Save(AccountID)

SaveAccountItemsExit:
        Exit Function

SaveAccountItemsErr:
        Err.Raise(vbObjectError + 10, "Account.SaveAccountItems", "Data Engine Misbehaved on " & "SaveAccountItems" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SaveAccountItemsExit

    End Function
	''' <summary>
	''' Adds one AccountActivity row for the current account. The row records the action, the time,
	''' the status passed in, the authenticated user, and the machine name and IP address of the
	''' caller.
	''' </summary>
	Public Sub WriteAccountActivity(ByRef enuAction As AccountActivity.AccountActions, ByRef StatusID As Integer, Optional ByRef strNotes As String = "")

        On Error GoTo WriteAccountActivityErr

        Dim cltAccountActivity As New AccountActivity
        Dim sComputer As String
        Dim sIPAddress As String
        Dim aryIPAddress() As String

        'Get PC name and IP Address
        sComputer = GetMachineName()
        ' GetIPAddress can return several addresses on separate lines; only the first line is
        ' kept.
        aryIPAddress = Split(GetIPAddress(sComputer), vbNewLine)
        If UBound(aryIPAddress) > 0 Then
            sIPAddress = aryIPAddress(0)
        Else
            sIPAddress = aryIPAddress(0)
        End If

        With cltAccountActivity
            .Action = enuAction
            .TimeStamp = Now()
            ' Uses the member rather than a parameter, so this must run after the account has a
            ' key, or the entry is stored under AccountID 0.
            .AccountID = mlngAccountID
            .StatusID = StatusID
            .UserLogin = GetAuthenticatedUser()
            .Computer = sComputer
            .IPAddress = sIPAddress
            .Notes = strNotes

            .AddNew()
        End With

WriteAccountActivityExit:
        Exit Sub

WriteAccountActivityErr:
        Err.Raise(vbObjectError + 10, "Account.WriteAccountActivity", "Data Engine Misbehaved on " & "WriteAccountActivity" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume WriteAccountActivityExit

    End Sub
    ''' <summary>
    ''' Line items are deleted only when the account row itself was deleted. A missing account
    ''' leaves its items and returns False.
    ''' </summary>
    Public Function DeleteAccount(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo DeleteAccountErr

        'Check for AccountID
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Delete the Account
        If Delete(AccountID) Then

            'Delete the Account Items
            DeleteAccountItems(AccountID)

            DeleteAccount = True

        End If

DeleteAccountExit:
        Exit Function

DeleteAccountErr:
        Err.Raise(vbObjectError + 10, "Account.DeleteAccount", "Data Engine Misbehaved on " & "DeleteAccount" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteAccountExit

    End Function

    ''' <summary>
    ''' Delegates to AccountItems.Delete, which is passed the account key, and returns its result.
    ''' </summary>
    Public Function DeleteAccountItems(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo DeleteAccountItemsErr

        If AccountItems Is Nothing Then
            AccountItems = New AccountItems
        End If

        'Delete the AccountItems
        DeleteAccountItems = AccountItems.Delete(AccountID)

DeleteAccountItemsExit:
        Exit Function

DeleteAccountItemsErr:
        Err.Raise(vbObjectError + 10, "Account.DeleteAccountItems", "Data Engine Misbehaved on " & "DeleteAccountItems" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteAccountItemsExit

    End Function
    ''' <summary>
    ''' Permanently removes every recycled account in one statement, with no branch filter.
    ''' </summary>
    Public Function DeleteRecycled() As Boolean

        On Error GoTo DeleteRecycledErr

        Dim lngRecordCount As Integer

        'Delete all the recycled records
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("DELETE FROM Accounts WHERE Recycled = " & CInt(True), lngRecordCount)
        Else
            gdbMain.Execute("DELETE FROM Accounts WHERE Recycled = " & CByte(1), lngRecordCount)
        End If

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            If TableTemp.State = ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If
        If lngRecordCount > 0 Then
            DeleteRecycled = True
        End If

DeleteRecycledExit:
        Exit Function

DeleteRecycledErr:
        Err.Raise(vbObjectError + 10, "Account.DeleteRecycled", "Data Engine Misbehaved on " & "DeleteRecycled" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteRecycledExit

    End Function
    ''' <summary>
    ''' Reads only the lock columns with its own query and stores them in the lock members. It
    ''' returns the flag, and blanks the other lock members whenever the flag is off or the row is
    ''' missing.
    ''' </summary>
    Public Function IsRecordLocked(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo IsRecordLockedErr

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Open a separate recordset
        Dim rsTemp As Recordset = gdbMain.Execute("SELECT DISTINCT AccountID, LockedRecord, LockedBy, LockedOn, LockedAt FROM Accounts WHERE AccountID = " & AccountID)

        'Check for No Records Condition and return message if true
        If rsTemp.BOF And rsTemp.EOF Then
            ' A missing account counts as unlocked.
            mblnLockedRecord = False
        Else
            mblnLockedRecord = GetField(rsTemp.Fields("LockedRecord"), vbBoolean)
            mstrLockedBy = GetField(rsTemp.Fields("LockedBy"), vbString)
            mstrLockedOn = GetField(rsTemp.Fields("LockedOn"), vbString)
            mdteLockedAt = GetField(rsTemp.Fields("LockedAt"), vbDate)
        End If

        'Update this object / Return the LockedRecord value
        If mblnLockedRecord Then
            IsRecordLocked = True
        Else
            IsRecordLocked = False
            mstrLockedBy = ""
            mstrLockedOn = ""
            ' The OLE Automation zero date serves as the empty LockedAt.
            mdteLockedAt = Date.FromOADate(0)
        End If

IsRecordLockedExit:
        'Close the Connection
        On Error Resume Next
        rsTemp.Close()
        rsTemp.Dispose()
        Exit Function

IsRecordLockedErr:
        Err.Raise(vbObjectError + 18, "Account.IsRecordLocked", "Data Engine Misbehaved on " & "IsRecordLocked" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume IsRecordLockedExit

    End Function

    ''' <summary>
    ''' Marks the row as locked and records the user, the machine with its IP address, and the
    ''' database's current time. The lock is also noted in the registry, so UnLockAllRecords can
    ''' clear registry entries later.
    ''' </summary>
    Public Function LockRecord(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo LockRecordErr

        Dim lngRecordCount As Integer
        Dim sComputer As String
        Dim sIPAddress As String
        Dim aryIPAddress() As String

        'Get PC name and IP Address
        sComputer = GetMachineName()
        ' The IP address is picked the same way as in WriteAccountActivity.
        aryIPAddress = Split(GetIPAddress(sComputer), vbNewLine)
        If UBound(aryIPAddress) > 0 Then
            sIPAddress = aryIPAddress(0)
        Else
            sIPAddress = aryIPAddress(0)
        End If

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Set a LockedRecord flag, and record who locked it and when
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Accounts SET LockedRecord = " & CInt(True) & ", LockedBy = '" & Replace(GetAuthenticatedUser(), "'", "''") & "', LockedOn = '" & Replace(sComputer, "'", "''") & " [" & Replace(sIPAddress, "'", "''") & "]', LockedAt = Now() WHERE AccountID = " & AccountID, lngRecordCount)
        Else
            gdbMain.Execute("UPDATE Accounts SET LockedRecord = " & CByte(1) & ", LockedBy = '" & Replace(GetAuthenticatedUser(), "'", "''") & "', LockedOn = '" & Replace(sComputer, "'", "''") & " [" & Replace(sIPAddress, "'", "''") & "]', LockedAt = CURRENT_TIMESTAMP WHERE AccountID = " & AccountID, lngRecordCount)
        End If

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            TableTemp.Requery()

        End If

        ' The registry entry is written only when exactly one row changed, so an unknown AccountID
        ' returns False and leaves no registry trace.
        If lngRecordCount = 1 Then
            WriteRecordLockToRegistry(cstTableName, AccountID)
            LockRecord = True
        End If

LockRecordExit:
        Exit Function

LockRecordErr:
        Err.Raise(vbObjectError + 18, "Account.LockRecord", "Data Engine Misbehaved on " & "LockRecord" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume LockRecordExit

    End Function

    ''' <summary>
    ''' Clears only the flag. LockedBy, LockedOn and LockedAt keep their old values, and
    ''' IsRecordLocked blanks them because the flag is off.
    ''' </summary>
    Public Function UnLockRecord(Optional ByRef AccountID As Integer = 0) As Boolean

        On Error GoTo UnLockRecordErr

        Dim lngRecordCount As Integer

        'Check to see if an optional AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Clear the LockedRecord flag
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Accounts SET LockedRecord = " & CInt(False) & " WHERE AccountID = " & AccountID, lngRecordCount)
        Else
            gdbMain.Execute("UPDATE Accounts SET LockedRecord = " & CByte(0) & " WHERE AccountID = " & AccountID, lngRecordCount)
        End If

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            TableTemp.Requery()

        End If

        ' The registry entry is released only when exactly one row was updated.
        If lngRecordCount = 1 Then
            ReleaseRecordLockFromRegistry(cstTableName, AccountID)
            UnLockRecord = True
        End If

UnLockRecordExit:
        Exit Function

UnLockRecordErr:
        Err.Raise(vbObjectError + 18, "Account.UnLockRecord", "Data Engine Misbehaved on " & "UnLockRecord" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume UnLockRecordExit

    End Function

    ''' <summary>
    ''' Clears every locked account in one statement. The registry locks are deleted only when at
    ''' least one row was actually unlocked.
    ''' </summary>
    Public Function UnLockAllRecords() As Boolean

        On Error GoTo UnLockAllRecordsErr

        Dim lngRecordCount As Integer

        'Clear the LockedRecord flag on all locked records
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Accounts SET LockedRecord = " & CInt(False) & " WHERE LockedRecord = " & CInt(True), lngRecordCount)
        Else
            gdbMain.Execute("UPDATE Accounts SET LockedRecord = " & CByte(0) & " WHERE LockedRecord = " & CByte(1), lngRecordCount)
        End If

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            TableTemp.Requery()

        End If

        If lngRecordCount > 0 Then
            DeleteAllRecordLocksFromRegistry()
            UnLockAllRecords = True
        End If

UnLockAllRecordsExit:
        Exit Function

UnLockAllRecordsErr:
        Err.Raise(vbObjectError + 18, "Account.UnLockAllRecords", "Data Engine Misbehaved on " & "UnLockAllRecords" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume UnLockAllRecordsExit

    End Function

	''' <summary>
	''' Sets the base class's SQL to the accounts not in the recycle bin, highest AccountID first. A
	''' BranchID of 0 means all branches; any other value restricts the list to that branch.
	''' </summary>
	Public Overloads Function SelectAll() As Boolean

		'Error traps will cause the control to fire off on a false condition
		On Error GoTo SelectAllErr

		'Set the properties to select all the records
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CInt(False) & " ORDER BY AccountID DESC;"
            Else
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CInt(False) & " AND BranchID = " & mlngBranchID & " ORDER BY AccountID DESC;"
            End If
        Else
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CByte(0) & " ORDER BY AccountID DESC;"
            Else
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CByte(0) & " AND BranchID = " & mlngBranchID & " ORDER BY AccountID DESC;"
            End If
        End If

        'Check for No Records Condition and return message if true
        NoMatch = EOF()

        'Check for values that need to be updated and update if required
        If Not NoMatch Then
            ' Moving to the first row with Refresh_All loads that account into the members, so the
            ' object holds the first listed account on success.
            MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        End If

        SelectAll = Not (NoMatch)

SelectAllExit:
		Exit Function

SelectAllErr:
		Err.Raise(vbObjectError + 10, "Account.SelectAll", "Data Engine Misbehaved on " & "Select" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume SelectAllExit

	End Function

	''' <summary>
	''' Same as SelectAll but lists only accounts that are in the recycle bin, using the true value
	''' for the provider.
	''' </summary>
	Public Overloads Function SelectRecycled() As Boolean

		'Error traps will cause the control to fire off on a false condition
		On Error GoTo SelectRecycledErr

		'Set the properties to select all the records
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CInt(True) & " ORDER BY AccountID DESC;"
            Else
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CInt(True) & " AND BranchID = " & mlngBranchID & " ORDER BY AccountID DESC;"
            End If
        Else
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CByte(1) & " ORDER BY AccountID DESC;"
            Else
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CByte(1) & " AND BranchID = " & mlngBranchID & " ORDER BY AccountID DESC;"
            End If
        End If

        'Check for No Records Condition and return message if true
        NoMatch = EOF()

        'Check for values that need to be updated and update if required
        If Not NoMatch Then
            MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        End If

        SelectRecycled = Not (NoMatch)

SelectRecycledExit:
		Exit Function

SelectRecycledErr:
		Err.Raise(vbObjectError + 10, "Account.SelectRecycled", "Data Engine Misbehaved on " & "Select" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume SelectRecycledExit

    End Function
    ''' <summary>
    ''' Same branch rule as SelectAll, further restricted to one StatusID and excluding recycled
    ''' accounts.
    ''' </summary>
    Public Overloads Function SelectByStatus(ByRef StatusID As Integer) As Boolean

        On Error GoTo SelectByStatusErr

        'Set the properties to select the records
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CInt(False) & " AND StatusID = " & StatusID & " ORDER BY AccountID DESC;"
            Else
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CInt(False) & " AND StatusID = " & StatusID & " AND BranchID = " & mlngBranchID & " ORDER BY AccountID DESC;"
            End If
        Else
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CByte(0) & " AND StatusID = " & StatusID & " ORDER BY AccountID DESC;"
            Else
                SQL = "SELECT * FROM Accounts WHERE Recycled = " & CByte(0) & " AND StatusID = " & StatusID & " AND BranchID = " & mlngBranchID & " ORDER BY AccountID DESC;"
            End If
        End If

        'Check for No Records Condition and return message if true
        NoMatch = EOF()

        'Check for values that need to be updated and update if required
        If Not NoMatch Then
            MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        End If

        SelectByStatus = Not (NoMatch)

SelectByStatusExit:
        Exit Function

SelectByStatusErr:
        Err.Raise(vbObjectError + 10, "Account.SelectByStatus", "Data Engine Misbehaved on " & "Select" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SelectByStatusExit

    End Function
    ''' <summary>
    ''' A soft delete that sets the Recycled flag, stamps the date and user, and leaves the row and
    ''' its items in place. SelectAll and SelectByStatus then stop listing the account, and
    ''' DeleteRecycled can remove it for good.
    ''' </summary>
    Public Function Recycle(ByRef AccountID As Integer) As Boolean

        On Error GoTo RecycleErr

        Dim lngRecordCount As Integer

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if tblAccount is closed
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if an AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Update the record
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Accounts SET Recycled = " & CInt(True) & ", RecycledDate = Now(), RecycledBy = '" & Replace(GetAuthenticatedUser(), "'", "''") & "' WHERE AccountID = " & AccountID, lngRecordCount)
        Else
            gdbMain.Execute("UPDATE Accounts SET Recycled = " & CByte(1) & ", RecycledDate = CURRENT_TIMESTAMP, RecycledBy = '" & Replace(GetAuthenticatedUser(), "'", "''") & "' WHERE AccountID = " & AccountID, lngRecordCount)
        End If

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            TableTemp.Requery()

        End If

        ' Changed is raised only when exactly one row was updated, so an unknown AccountID returns
        ' False without an event.
        If lngRecordCount = 1 Then
            Recycle = True
            RaiseEvent Changed()
        End If

RecycleExit:
        Exit Function

RecycleErr:
        Err.Raise(vbObjectError + 10, "Account.Recycle", "Data Engine Misbehaved on " & "Recycle" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume RecycleExit

    End Function

    ''' <summary>
    ''' Clears only the Recycled flag, so RecycledDate and RecycledBy keep the values from the last
    ''' Recycle.
    ''' </summary>
    Public Function Restore(ByRef AccountID As Integer) As Boolean

        On Error GoTo RestoreErr

        Dim lngRecordCount As Integer

        'Check to see if tblAccount is open
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if tblAccount is closed
        If TableTemp.State = ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'Check to see if an AccountID has been supplied, otherwise, assume current record
        If AccountID = 0 Then
            AccountID = mlngAccountID
        End If

        'Update the record
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Accounts SET Recycled = " & CInt(False) & " WHERE AccountID = " & AccountID, lngRecordCount)
        Else
            gdbMain.Execute("UPDATE Accounts SET Recycled = " & CByte(0) & " WHERE AccountID = " & AccountID, lngRecordCount)
        End If

        If Not (TableTemp Is Nothing) Then
            'Update the Recordset
            TableTemp.Requery()

        End If

        ' As in Recycle, the result and the Changed event depend on exactly one row having been
        ' updated.
        If lngRecordCount = 1 Then
            Restore = True
            RaiseEvent Changed()
        End If

RestoreExit:
        Exit Function

RestoreErr:
        Err.Raise(vbObjectError + 10, "Account.Restore", "Data Engine Misbehaved on " & "Restore" & ", Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume RestoreExit

    End Function

End Class
