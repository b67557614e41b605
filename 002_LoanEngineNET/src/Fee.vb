Option Strict Off
Option Explicit On
''' <summary>
''' Constructor and property setters only change in-memory state, which the database-facing methods
''' below read and write through the base class's TableTemp recordset and the Globals.gdbMain
''' connection.
''' </summary>
Public Class Fee
	Inherits LoanEngineNET.EngineDataClassBase
	
	''' <summary>
	''' Passed to the base class through TableName in the constructor.
	''' </summary>
	Const cstTableName As String = "Fees"
	''' <summary>
	''' Ends with "WHERE ", so it is only a prefix that needs a condition appended before it can
	''' run.
	''' </summary>
	Const cstDefaultQuery As String = "SELECT * FROM Fees WHERE "
	
    ''' <summary>
    ''' Load raises Loaded or NotFound, RefreshMembers raises Refresh, SaveChanges raises Saved,
    ''' AddNew raises Saved and Added, and Delete and Kill raise Deleted, each only on its
    ''' success path.
    ''' </summary>
    Public Event Refresh()
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()
	
	'local variable(s) to hold property value(s)
	Private mlngFeeID As Integer 'local copy
	Private mlngLoanID As Integer 'local copy
	Private mlngCustomerID As Integer 'local copy
	Private mstrName As String 'local copy
	Private mcurCharge As Decimal 'local copy
	Private mlngPeriod As Integer 'local copy
	Private mlngSpread As Integer 'local copy
	''' <summary>
	''' Held as Loan.PaidWhenEnum in memory but read from the PaidWhen column as an integer and
	''' written back as the enum value.
	''' </summary>
	Private menuPaidWhen As Loan.PaidWhenEnum
	
	Public Sub New()
		MyBase.New()
		
		' The table name and default query are handed to the base class before any OpenTable call
		' can use them.
		TableName = cstTableName
		DefaultQuery = cstDefaultQuery
		
		IsDirty = False
		' Starting unsynchronised means SaveChanges raises NotSaved until Load, RefreshMembers or
		' SaveMembers has set IsSynchronised to True.
		IsSynchronised = False
		
	End Sub
	
	
    Public Property FeeId() As Integer
        Get
            FeeId = mlngFeeID
        End Get
        Set(ByVal Value As Integer)
            ' SaveMembers never writes FeeId, so changing it does not alter a stored row; it only
            ' changes which row Load, Kill, Delete and SaveChanges(True) target, and what IsNew
            ' reports.
            mlngFeeID = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property LoanID() As Integer
        Get
            LoanID = mlngLoanID
        End Get
        Set(ByVal Value As Integer)
            mlngLoanID = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property CustomerID() As Integer
        Get
            CustomerID = mlngCustomerID
        End Get
        Set(ByVal Value As Integer)
            mlngCustomerID = Value
            ' Sets IsDirty directly, where the other setters go through SetIsDirty.
            IsDirty = True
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

    Public Property Charge() As Decimal
        Get
            Charge = mcurCharge
        End Get
        Set(ByVal Value As Decimal)
            mcurCharge = Value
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
            ' A zero id means the fee has no row yet; for example a freshly constructed Fee
            ' reports True, so Update sends it through AddNew, and AddNew replaces the zero with
            ' the id read back from the table.
            IsNew = IIf(mlngFeeID = 0, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Copies the passed Fee's values into this instance's fields, including its FeeId, without
    ''' touching IsDirty or IsSynchronised.
    ''' </summary>
    Private Sub CopyProperties(ByRef objCopy As Fee)
        On Error GoTo PROC_ERR

        With objCopy

            'copy over the values from the current object
            mlngFeeID = .FeeId
            mlngLoanID = .LoanID
            mlngCustomerID = .CustomerID
            mstrName = .Name
            mcurCharge = .Charge
            menuPaidWhen = .PaidWhen
            mlngPeriod = .Period
            mlngSpread = .Spread

        End With

PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Any failure while reading objCopy is reported as vbObjectError + 10, with the original
        ' number and description folded into the message.
        Err.Raise(vbObjectError + 10, _
            "Fee.CopyProperties", _
            "Data Engine Misbehaved on CopyProperties, Error Number: [" & _
            Err.Number & "]" & vbNewLine & _
            "Description: " & Err.Description)
        Resume PROC_EXIT

    End Sub
	
	Public Function Load(Optional ByRef FeeId As Integer = 0) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : Load
		' DateTime  : 2/28/2003
		' Aim       : Pass in an appropriate id and the class will be populated
		'             from the database
		' Pre       : none
		' Post      : use SaveChanges to maintain the values within the database
		'---------------------------------------------------------------------------------------
		'
		
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			' Opens the table with a non-indexed cursor and no positioned record, so the Find
			' below has to walk the rows itself.
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		'- If the open has failed then open table will
		'  already have raised an error
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		
		'- If Argument not passed in then use self id
		If FeeId = 0 Then FeeId = mlngFeeID
		
		'- Startup the recordset to match current object
		With TableTemp
			
			'- If there are no records then get the hell out!
			If .BOF And .EOF Then Exit Function
			
			'- Rewind our cursor before firing into the search
			.MoveFirst()
			
			'- Find record matching ID passed in
			.Find("FeeId = " & FeeId, 0, ADODB.SearchDirectionEnum.adSearchForward)
			
			' NoMatch is set from the base class's EOF result after Find, which leaves the cursor
			' past the last row when no FeeId matches.
			NoMatch = EOF()
			
			If Not NoMatch Then
				'- Build our own class variables from our data source
				RefreshMembers(False)
				' Because FeeId is ByRef, a caller who passes a variable holding 0 gets it
				' overwritten with this object's own id.
				Load = True
				
				'- Flag our syncronisation status
				IsSynchronised = True
				
				' RefreshMembers writes the fields directly, so any earlier unsaved edits are
				' discarded and the object is marked clean.
				IsDirty = False
				
				RaiseEvent Loaded()
			Else
				' An empty table leaves through the BOF/EOF check above before this point, so it
				' returns False without raising NotFound.
				RaiseEvent NotFound()
				Load = False
				
				'- Flag our syncronisation status
				IsSynchronised = False
			End If
			
		End With
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 8, "Fee.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	
	Public Function Exists(Optional ByRef FeeId As Integer = 0) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : Exists
		' DateTime  : 2/27/2003
		' Aim       : Checks to see whether the passed value exists, if no value is
		'             passed then it checks for the class instance's current id(s)
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		Dim tb As ADODB.Recordset
		
		On Error GoTo PROC_ERR
		
		'- If Argument not passed in then use self id
		If FeeId = 0 Then FeeId = mlngFeeID
		
		' Queries the connection directly rather than TableTemp, so the answer reflects the
		' database even when the open recordset is stale; with no argument and an id of 0 it looks
		' for FeeId = 0.
		tb = Globals.gdbMain.Execute("SELECT DISTINCT FeeId FROM Fees WHERE FeeId = " & FeeId)
		
		If tb.BOF And tb.EOF Then
			NoMatch = True
		Else
			NoMatch = False
		End If
		
		' For example, Exists(42) returns True when one or more rows have FeeId 42, and sets
		' NoMatch to False as a side effect.
		Exists = Not NoMatch
		
PROC_EXIT: 
		'- only need to kill our locally created recordset
		On Error Resume Next 'just in case we fell over during open
		' The success path also falls through to here, so the local recordset is closed on every
		' exit, and On Error Resume Next covers a tb that was never assigned.
		tb.Close()
		''this destroys the recordset object, should be doing this as a matter of course.
		CObj(tb).Dispose()
		
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 18, "Fee.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	
	''' <summary>
	''' Copies the row under TableTemp's cursor into the fields; the caller must position the cursor
	''' first, as Load does with Find.
	''' </summary>
	Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
		
		On Error GoTo PROC_ERR
		
		With TableTemp
			
			' With the cursor off either end nothing is read, IsSynchronised keeps its old value
			' and Refresh is not raised.
			If .BOF Or .EOF Then Exit Sub
			
			mlngFeeID = ADOMOD.GetField(.Fields("FeeId"), FieldType.cLng)
			mlngLoanID = ADOMOD.GetField(.Fields("LoanID"), FieldType.cLng)
			mlngCustomerID = ADOMOD.GetField(.Fields("CustomerID"), FieldType.cLng)
			mstrName = ADOMOD.GetField(.Fields("Name"), FieldType.cStr)
			mcurCharge = ADOMOD.GetField(.Fields("Charge"), FieldType.cCur)
			' PaidWhen is read as an integer and converted to the enum implicitly, which Option
			' Strict Off allows.
			menuPaidWhen = ADOMOD.GetField(.Fields("PaidWhen"), FieldType.cInt)
			mlngPeriod = ADOMOD.GetField(.Fields("Period"), FieldType.cLng)
			mlngSpread = ADOMOD.GetField(.Fields("Spread"), FieldType.cLng)
			
		End With
		
		'- Flag our syncronisation status
		IsSynchronised = True
		
		RaiseEvent Refresh()
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
		' With the global ignore flag set, Resume Next skips only the field that failed, leaving
		' that member at its previous value, and carries on with the rest.
		If Globals.gblnIgnoreSyncErrors Then
			Resume Next
		End If
		Err.Raise(vbObjectError + 13, "Fee.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Sub
	
	
	Public Function Update() As Boolean
		Dim blnRtn As Boolean
		
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		
		If IsNew Then
			' The new id is converted to Boolean, so an added row with id 57 returns True.
			blnRtn = CBool(AddNew())
		Else
			' IsSynchronised is forced on so SaveChanges does not refuse with NotSaved, and
			' ForceUpdate makes it locate the row by mlngFeeID instead of trusting the cursor;
			' the result is True when that row was found and written.
			IsSynchronised = True
			SaveChanges(True)
			blnRtn = Not NoMatch
		End If
		
PROC_EXIT: 
		Update = blnRtn
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "Fee.Update", "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	
	Public Function Delete(Optional ByRef FeeId As Integer = 0) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : Delete
		' DateTime  : 4/16/2003
		' Aim       : Deletes the current record from this class & database
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		Dim intNoRecs As Integer
		
		On Error GoTo PROC_ERR
		
		'- If Argument not passed in then use self id
		If FeeId = 0 Then FeeId = mlngFeeID
		
		' The second argument receives the number of rows the command affected.
		Globals.gdbMain.Execute("DELETE FROM Fees WHERE FeeId = " & FeeId, intNoRecs)
		
		If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                ' Requery makes the shared recordset drop the deleted row so later Find calls on
                ' TableTemp do not see it.
                TableTemp.Requery()
            End If
		End If
		
		' Only exactly one deleted row counts as success; zero rows returns False and raises no
		' event, and the member fields, including mlngFeeID, are left as they were.
		If intNoRecs = 1 Then
			Delete = True
			RaiseEvent Deleted()
		End If
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "Fee.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	
	Public Function DeleteAll() As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : Delete All
		' DateTime  : 13/04/2005
		' Aim       : Deletes all the records in the Fees table
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		Dim intNoRecs As Integer
		
		On Error GoTo PROC_ERR
		
		' make sure we are openned
		
		If TableTemp Is Nothing Then
			' Unlike the other methods, a recordset that exists but is closed is not reopened
			' here; it is simply not requeried below.
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		
        Globals.gdbMain.Execute("DELETE FROM Fees", intNoRecs)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        ' True when one or more rows were removed; an already empty table returns False, and no
        ' Deleted event is raised either way.
        If intNoRecs > 0 Then
            DeleteAll = True
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 10, "Fee.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT

    End Function
	
	
	''' <summary>
	''' Deletes through the open recordset's cursor rather than an SQL command, so it works only on
	''' rows TableTemp currently holds.
	''' </summary>
	Public Function Kill(Optional ByRef FeeId As Integer = 0) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : Kill
		' DateTime  : 7/20/2001
		' Aim       : Deletes the current record completely leaving no tracks
		' Pre       : class must be opened with cursortype static or undefined
		' Post      : none
		'---------------------------------------------------------------------------------------
		'
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		
		'- If Argument not passed in then use self id
		If FeeId = 0 Then FeeId = mlngFeeID
		
		'- Punt away on finding no records
		If TableTemp.BOF And TableTemp.EOF Then Exit Function
		
		'- Rewind the Cursor before we go in search of the record that matches the FeeID
		TableTemp.MoveFirst()
		
		' The search always starts from the first row because of the MoveFirst above, so the
		' cursor's earlier position does not matter.
		TableTemp.Find("FeeId = " & FeeId, 0, ADODB.SearchDirectionEnum.adSearchForward)
		
		' When no row matches, it returns False without raising any event.
		If Not EOF() Then
			TableTemp.Delete()
			
			Kill = True
			RaiseEvent Deleted()
		End If
		
PROC_EXIT: 
        Exit Function
		
PROC_ERR: 
        Err.Raise(vbObjectError + 10, "Fee.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	
	Public Function AddNew() As Integer
		'---------------------------------------------------------------------------------------
		' Procedure : AddNew
		' DateTime  : 2/28/2003
		' Aim       : Add a new record to the database
		'             we also update our own member variables to reflect this new record
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		'
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		
		'- spurn our created and saved events
		TableTemp.AddNew()

        ' Fills the new row's buffer from the fields; an add raises Saved before Added.
        SaveMembers()
		
		TableTemp.Update()
		
		' ### TEMP FIX !!! This solves a nasty one to do with missing values in the
		' table and different data types between access versions.
        mlngFeeID = ADOMOD.GetField(TableTemp.Fields("FeeId"), FieldType.cLng)

        AddNew = mlngFeeID

        IsDirty = False

        RaiseEvent Saved()
        RaiseEvent Added()

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 3, "Fee.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT

    End Function
	
	
	Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
		'---------------------------------------------------------------------------------------
		' Procedure : SaveChanges
		' DateTime  : 2/28/2003
		' Aim       : Save any changes to the database
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		'
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		
		'- If this class is out of sync with its original dataclass, then
		'  we cannot update it and must raise an error.
		If Not IsSynchronised Then
            ' Nothing is written when unsynchronised; this is the case for a newly constructed Fee
            ' that was never loaded.
            RaiseEvent NotSaved()
		Else
			
			If IsDirty Or ForceUpdate Then
				
				' Without ForceUpdate the write goes to whatever row the cursor is on, so callers
				' must have positioned it, as Load does.
				If ForceUpdate Then
					
					' MoveFirst on an empty recordset fails in ADO, and that failure is reported
					' as vbObjectError + 4.
					TableTemp.MoveFirst()
					TableTemp.Find("FeeId = " & mlngFeeID, 0, ADODB.SearchDirectionEnum.adSearchForward)
					
				End If
				
				' When ForceUpdate is off, this tests the cursor's existing position instead of a
				' fresh Find.
				NoMatch = EOF()
				
				If Not NoMatch Then
					
					SaveMembers()
					
					TableTemp.Update()
					IsDirty = False
					RaiseEvent Saved()
				End If
				
			End If
			
		End If
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
		Err.Raise(vbObjectError + 4, "Fee.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Sub
	
	
	''' <summary>
	''' Writes every field except FeeId into the current row's buffer; callers must follow it with
	''' TableTemp.Update, as AddNew and SaveChanges do, for the values to reach the table.
	''' </summary>
	Private Sub SaveMembers()
		'---------------------------------------------------------------------------------------
		' Procedure : SaveMembers
		' DateTime  : 2/28/2003
		' Aim       : Writes our local objects members to the buffer
		' Pre       : Table temp must be valid
		' Post      : none
		'---------------------------------------------------------------------------------------
		'
		
		On Error GoTo PROC_ERR
		
		With TableTemp
			
			ADOMOD.PutField(.Fields("LoanID"), mlngLoanID, 0)
			ADOMOD.PutField(.Fields("CustomerID"), mlngCustomerID, 0)
			ADOMOD.PutField(.Fields("Name"), mstrName, 0)
			ADOMOD.PutField(.Fields("Charge"), mcurCharge, 0)
			ADOMOD.PutField(.Fields("PaidWhen"), menuPaidWhen, 0)
			ADOMOD.PutField(.Fields("Period"), mlngPeriod, 0)
			ADOMOD.PutField(.Fields("Spread"), mlngSpread, 0)
			
		End With
		
		'- Flag our syncronisation status
		IsSynchronised = True
		
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
		' As in RefreshMembers, a field that fails to write is skipped while the ignore flag is
		' set, so the row can be saved with that column unchanged.
		If Globals.gblnIgnoreSyncErrors Then
			Resume Next
		End If
		Err.Raise(vbObjectError + 19, "Fee.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
    End Sub
	
	
	Public Function SelectFees(ByRef LoanID As Integer) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : Select
		' DateTime  : 08/04/2005
		' Aim       : Selects all fees aligned to the LoanID passed
		'             Always calls Move First.
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		'
		
		On Error GoTo PROC_ERR
		
		' Rows come highest FeeID first, and the id is concatenated into the text as a plain
		' number.
		SQL = "SELECT * FROM Fees WHERE LoanID = " & LoanID & " ORDER BY FeeID DESC;"

        NoMatch = EOF()

        If Not NoMatch Then
            ' Refresh_All is passed so that, when a row exists, the base class's MoveFirst can
            ' populate the fields from the first fee of the loan.
            MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        End If

        ' Returns the inverse of the base class's EOF result taken after the query text is
        ' assigned.
        SelectFees = Not NoMatch

PROC_EXIT: 
        Exit Function

PROC_ERR: 
        Err.Raise(vbObjectError + 10, "Fee.SelectFees", "Data Engine Misbehaved on Select, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT

    End Function
	
	
	Public Function DeleteFees(Optional ByRef LoanID As Integer = 0) As Boolean
		'---------------------------------------------------------------------------------------
		' Procedure : DeleteFees
		' DateTime  : 16/03/2005
		' Aim       : Deletes all records from the table which match the loanID
		' Pre       : none
		' Post      : none
		'---------------------------------------------------------------------------------------
		Dim intNoRecs As Integer
		
		On Error GoTo PROC_ERR
		
		' Unlike Delete, a missing argument does not fall back to this object's LoanID, so calling
		' it with no argument targets rows whose LoanID is 0.
		Globals.gdbMain.Execute("DELETE FROM Fees WHERE LoanID = " & LoanID, intNoRecs)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        ' True when any fee of that loan was removed, for example three rows deleted returns True;
        ' no Deleted event is raised.
        If intNoRecs > 0 Then
            DeleteFees = True
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 10, "Fee.DeleteFees", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT

    End Function
End Class
