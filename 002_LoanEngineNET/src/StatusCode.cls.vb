Option Strict Off
Option Explicit On
''' <summary>
''' Maps one row of the StatusCodes table onto private fields, with the shared recordset TableTemp
''' as the working cursor. Load and Kill find a row by StatusID, RefreshMembers copies that row's
''' fields into memory, and SaveMembers writes them back. Update inserts through AddNew when
''' StatusID is 0 and otherwise saves through SaveChanges. Delete and DeleteAll run SQL straight
''' through gdbMain and then requery an open TableTemp. IsDirty and IsSynchronised decide whether
''' SaveChanges writes or raises NotSaved.
''' </summary>
Public Class StatusCode
Inherits EngineDataClassBase
	
	'Database Specific constants
Private Const cstTableName As String = "StatusCodes"
''' <summary>
''' Ends in WHERE, so it is only a complete statement once a condition is appended.
''' </summary>
Private Const cstDefaultQuery As String = "SELECT * FROM StatusCodes WHERE "
	
	'Public Events
	Public Event Refresh()
	''' <summary>
	''' Raised only by Load, and only when the table has rows but none has the requested StatusID.
	''' </summary>
	Public Event NotFound()
	''' <summary>
	''' Raised by SaveChanges when the object has not been loaded or synchronised, in which case
	''' nothing is written.
	''' </summary>
	Public Event NotSaved()
	Public Event Loaded()
	Public Event Saved()
	Public Event Added()
	Public Event Deleted()
	Public Event Changed()
	
	'local variable(s) to hold property value(s)
	Private mlngStatusID As Integer 'local copy
	Private mstrStatusName As String 'local copy
	Private mlngStepNumber As Integer 'local copy
	Private mlngTimescale As Integer 'local copy
	''' <summary>
	''' Short to match the adSmallInt read in RefreshMembers.
	''' </summary>
	Private mintPercentCompleted As Short 'local copy
	''' <summary>
	''' The five progress flags are independent Booleans, and nothing in this class stops several
	''' from being True at once.
	''' </summary>
	Private mblnNotStarted As Boolean 'local copy
	Private mblnInProgress As Boolean 'local copy
	Private mblnCompleted As Boolean 'local copy
	Private mblnWaiting As Boolean 'local copy
	Private mblnDeferred As Boolean 'local copy
	Private mstrNotes As String 'local copy
	Private mstrCreator As String 'local copy
	Private mstrAmendor As String 'local copy
	Private mdteCreateDate As Date 'local copy
	Private mdteAmendDate As Date 'local copy
	
	''' <summary>
	''' Sets the table name and query before any method can open TableTemp. IsSynchronised starts
	''' False, so SaveChanges refuses to write until a Load, RefreshMembers or SaveMembers call
	''' succeeds.
	''' </summary>
	Public Sub New()
		TableName = cstTableName
		DefaultQuery = cstDefaultQuery
		
		
		IsDirty = False
		IsSynchronised = False
	End Sub
	
	''' <summary>
	''' Changing StatusID also changes IsNew, so setting it to 0 makes the next Update insert a new
	''' row.
	''' </summary>
	Public Property StatusID() As Integer
		Get
			StatusID = mlngStatusID
		End Get
		Set(ByVal Value As Integer)
			mlngStatusID = Value
			' Every setter marks the object dirty, even when the new value equals the old one.
			IsDirty = True
		End Set
	End Property
	
	Public Property StatusName() As String
		Get
			StatusName = mstrStatusName
		End Get
		Set(ByVal Value As String)
			mstrStatusName = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property StepNumber() As Integer
		Get
			StepNumber = mlngStepNumber
		End Get
		Set(ByVal Value As Integer)
			mlngStepNumber = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Timescale() As Integer
		Get
			Timescale = mlngTimescale
		End Get
		Set(ByVal Value As Integer)
			mlngTimescale = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property PercentCompleted() As Short
		Get
			PercentCompleted = mintPercentCompleted
		End Get
		Set(ByVal Value As Short)
			mintPercentCompleted = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property NotStarted() As Boolean
		Get
			NotStarted = mblnNotStarted
		End Get
		Set(ByVal Value As Boolean)
			mblnNotStarted = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property InProgress() As Boolean
		Get
			InProgress = mblnInProgress
		End Get
		Set(ByVal Value As Boolean)
			mblnInProgress = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Completed() As Boolean
		Get
			Completed = mblnCompleted
		End Get
		Set(ByVal Value As Boolean)
			mblnCompleted = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Waiting() As Boolean
		Get
			Waiting = mblnWaiting
		End Get
		Set(ByVal Value As Boolean)
			mblnWaiting = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Deferred() As Boolean
		Get
			Deferred = mblnDeferred
		End Get
		Set(ByVal Value As Boolean)
			mblnDeferred = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Notes() As String
		Get
			Notes = mstrNotes
		End Get
		Set(ByVal Value As String)
			mstrNotes = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Creator() As String
		Get
			Creator = mstrCreator
		End Get
		Set(ByVal Value As String)
			mstrCreator = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property Amendor() As String
		Get
			Amendor = mstrAmendor
		End Get
		Set(ByVal Value As String)
			mstrAmendor = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property CreateDate() As Date
		Get
			CreateDate = mdteCreateDate
		End Get
		Set(ByVal Value As Date)
			mdteCreateDate = Value
			IsDirty = True
		End Set
	End Property
	
	Public Property AmendDate() As Date
		Get
			AmendDate = mdteAmendDate
		End Get
		Set(ByVal Value As Date)
			mdteAmendDate = Value
			IsDirty = True
		End Set
	End Property
	
	Public ReadOnly Property IsNew() As Boolean
		Get
			' A zero StatusID means the row has not been inserted yet. After AddNew stores, say,
			' 42 from the new row, IsNew becomes False.
			IsNew = IIf(mlngStatusID = 0, True, False)
		End Get
	End Property
	
	''' <summary>
	''' StatusID is ByRef, so when the caller passes a variable holding 0 it is overwritten with the
	''' current mlngStatusID.
	''' </summary>
	Public Function Load(Optional ByRef StatusID As Integer = 0) As Boolean
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable(, , , Structures.CursorPosition.NoRecord)
		End If
		
		If StatusID = 0 Then StatusID = mlngStatusID
		
		' On an empty table the function returns False with no event, and IsSynchronised is left
		' as it was.
		If TableTemp.BOF And TableTemp.EOF Then Exit Function
		
		' Find searches forward from the current row, so rewinding first ensures rows before the
		' cursor are not skipped.
		TableTemp.MoveFirst()
		TableTemp.Find("StatusID = " & StatusID,  , ADODB.SearchDirectionEnum.adSearchForward)
		' A failed Find leaves the cursor at EOF, and that is what NoMatch records.
		NoMatch = EOF()
		
		If NoMatch = False Then
			RefreshMembers()
			Load = True
			IsSynchronised = True
			IsDirty = False
			RaiseEvent Loaded()
		Else
			RaiseEvent NotFound()
			Load = False
			IsSynchronised = False
		End If
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 8, "StatusCode.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' Queries the database directly rather than TableTemp, so it sees rows added elsewhere since
	''' TableTemp was opened. It also sets NoMatch as a side effect.
	''' </summary>
	Public Function Exists(Optional ByRef StatusID As Integer = 0) As Boolean
		Dim rst As ADODB.Recordset
		On Error GoTo PROC_ERR
		
		If StatusID = 0 Then StatusID = mlngStatusID
		
		rst = gdbMain.Execute("SELECT DISTINCT StatusID FROM StatusCodes WHERE StatusID = " & StatusID)
		If rst.BOF And rst.EOF Then
			NoMatch = True
		Else
			NoMatch = False
		End If
		
		Exists = Not NoMatch
PROC_EXIT: 
		' Cleanup must not raise, because rst may never have been assigned if Execute failed.
		On Error Resume Next
		
		rst.Close()
		rst.dispose()
		
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 18, "StatusCode.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' Copies whichever row TableTemp's cursor is on. At BOF or EOF nothing changes and no Refresh
	''' event is raised.
	''' </summary>
	Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
		On Error GoTo PROC_ERR
		
		If TableTemp.BOF Or TableTemp.EOF Then
			Exit Sub
		End If
		
		With TableTemp
			
			mlngStatusID = GetField(.Fields.Item("StatusID"), ADODB.DataTypeEnum.adInteger)
			mstrStatusName = GetField(.Fields.Item("StatusName"), ADODB.DataTypeEnum.adBSTR)
			mlngStepNumber = GetField(.Fields.Item("StepNumber"), ADODB.DataTypeEnum.adInteger)
			mlngTimescale = GetField(.Fields.Item("Timescale"), ADODB.DataTypeEnum.adInteger)
			mintPercentCompleted = GetField(.Fields.Item("PercentCompleted"), ADODB.DataTypeEnum.adSmallInt)
			mblnNotStarted = GetField(.Fields.Item("NotStarted"), ADODB.DataTypeEnum.adBoolean)
			mblnInProgress = GetField(.Fields.Item("InProgress"), ADODB.DataTypeEnum.adBoolean)
			mblnCompleted = GetField(.Fields.Item("Completed"), ADODB.DataTypeEnum.adBoolean)
			mblnWaiting = GetField(.Fields.Item("Waiting"), ADODB.DataTypeEnum.adBoolean)
			mblnDeferred = GetField(.Fields.Item("Deferred"), ADODB.DataTypeEnum.adBoolean)
			mstrNotes = GetField(.Fields.Item("Notes"), ADODB.DataTypeEnum.adBSTR)
			mstrCreator = GetField(.Fields.Item("Creator"), ADODB.DataTypeEnum.adBSTR)
			mstrAmendor = GetField(.Fields.Item("Amendor"), ADODB.DataTypeEnum.adBSTR)
			mdteCreateDate = GetField(.Fields.Item("CreateDate"), ADODB.DataTypeEnum.adDate)
			mdteAmendDate = GetField(.Fields.Item("AmendDate"), ADODB.DataTypeEnum.adDate)
			
		End With
		
		IsSynchronised = True
		RaiseEvent Refresh()
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
		' With this flag set, the failing field is skipped and the rest are still read, so the
		' members can end up part old and part new.
		If gblnIgnoreSyncErrors Then
			Resume Next
		End If
		Err.Raise(vbObjectError + 13, "StatusCode.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Sub
	
	''' <summary>
	''' Inserts when IsNew and otherwise forces a save of the row whose StatusID matches. For an
	''' insert, CBool turns a returned ID of 42 into True and 0 into False.
	''' </summary>
	Public Function Update() As Boolean
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable(, , , Structures.CursorPosition.NoRecord)
		End If
		
		If IsNew Then
			Update = CBool(AddNew())
		Else
			' Forced True so SaveChanges does not refuse. The return value reports whether the
			' row was found and saved.
			IsSynchronised = True
			SaveChanges(True)
			Update = Not NoMatch
		End If
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "StatusCode.Update", "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' lngReturnVal receives the number of rows affected. The result is True only when exactly one
	''' row is removed, and zero rows gives False with no event.
	''' </summary>
	Public Function Delete(Optional ByRef StatusID As Integer = 0) As Boolean
		Dim lngReturnVal As Integer
		
		On Error GoTo PROC_ERR
		
		If StatusID = 0 Then StatusID = mlngStatusID
		
		gdbMain.Execute("DELETE FROM StatusCodes WHERE StatusID = " & StatusID, lngReturnVal)
		
		' Requerying keeps an open TableTemp from still showing the deleted row.
		If TableTemp Is Nothing = False Then
			If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
				TableTemp.Requery()
			End If
		End If
		
		If lngReturnVal = 1 Then
			Delete = True
			RaiseEvent Deleted()
		End If
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "StatusCode.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' Returns True when at least one row was removed, so an already empty table gives False. No
	''' Deleted event is raised.
	''' </summary>
	Public Function DeleteAll() As Boolean
		Dim lngReturnVal As Integer
		
		On Error GoTo PROC_ERR
		
		gdbMain.Execute("DELETE FROM StatusCodes", lngReturnVal)
		
		If TableTemp Is Nothing = False Then
			If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
				TableTemp.Requery()
			End If
		End If
		
		If lngReturnVal > 0 Then DeleteAll = True
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "StatusCode.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' Deletes through the recordset's current row rather than through SQL, after the same
	''' rewind-and-Find used by Load.
	''' </summary>
	Public Function Kill(Optional ByRef StatusID As Integer = 0) As Boolean
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable(, , , Structures.CursorPosition.NoRecord)
		End If
		
		If StatusID = 0 Then StatusID = mlngStatusID
		
		' An empty recordset returns False without searching.
		If TableTemp.BOF And TableTemp.EOF Then Exit Function
		
		TableTemp.MoveFirst()
		TableTemp.Find("StatusID = " & StatusID,  , ADODB.SearchDirectionEnum.adSearchForward)
		
		If EOF() = False Then
			TableTemp.Delete(ADODB.AffectEnum.adAffectCurrent)
			Kill = True
			RaiseEvent Deleted()
		End If
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "StatusCode.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' The steps must run in this order: AddNew opens a blank row, SaveMembers fills it, and Update
	''' commits it. Only after that can the StatusID be read back from the new row.
	''' </summary>
	Public Function AddNew() As Integer
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable(, , , Structures.CursorPosition.NoRecord)
		End If
		
		TableTemp.AddNew()
		
		' StatusID is never written here, so its value comes from the committed row. An insert
		' raises both Saved and Added.
		SaveMembers()
		
		TableTemp.Update()
		
		mlngStatusID = GetField(TableTemp.Fields.Item("StatusID"), ADODB.DataTypeEnum.adInteger)
		
		AddNew = mlngStatusID
		
		IsDirty = False
		RaiseEvent Saved()
		RaiseEvent Added()
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 3, "StatusCode.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' Without ForceUpdate it writes to whatever row the cursor is on, so it depends on a prior
	''' Load positioning it. With ForceUpdate it first finds the row by mlngStatusID.
	''' </summary>
	Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable(, , , Structures.CursorPosition.NoRecord)
		End If
		
		If IsSynchronised = False Then
			RaiseEvent NotSaved()
		Else
			' When the object is clean and no force is asked for, nothing is written and no event
			' is raised.
			If IsDirty Or ForceUpdate Then
				If ForceUpdate Then
					TableTemp.MoveFirst()
					TableTemp.Find("StatusID = " & mlngStatusID,  , ADODB.SearchDirectionEnum.adSearchForward)
				End If
				
				' If the cursor is at EOF, for example because a forced Find matched nothing, the
				' save is skipped silently.
				NoMatch = EOF()
				
				If NoMatch = False Then
					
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
		Err.Raise(vbObjectError + 4, "StatusCode.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Sub
	
	''' <summary>
	''' Writes every field except StatusID into TableTemp's current row. The caller must already be
	''' positioned on a row or in AddNew, and must call Update afterwards to commit.
	''' </summary>
	Private Sub SaveMembers()
		On Error GoTo PROC_ERR
		
		With TableTemp
			
			PutField(.Fields.Item("StatusName"), mstrStatusName, 0)
			PutField(.Fields.Item("StepNumber"), mlngStepNumber, 0)
			PutField(.Fields.Item("Timescale"), mlngTimescale, 0)
			PutField(.Fields.Item("PercentCompleted"), mintPercentCompleted, 0)
			PutField(.Fields.Item("NotStarted"), mblnNotStarted, 0)
			PutField(.Fields.Item("InProgress"), mblnInProgress, 0)
			PutField(.Fields.Item("Completed"), mblnCompleted, 0)
			PutField(.Fields.Item("Waiting"), mblnWaiting, 0)
			PutField(.Fields.Item("Deferred"), mblnDeferred, 0)
			PutField(.Fields.Item("Notes"), mstrNotes, 0)
			PutField(.Fields.Item("Creator"), mstrCreator, 0)
			PutField(.Fields.Item("Amendor"), mstrAmendor, 0)
			PutField(.Fields.Item("CreateDate"), mdteCreateDate, 0)
			PutField(.Fields.Item("AmendDate"), mdteAmendDate, 0)
			
		End With
		
		' Marks the object synchronised before the caller's Update commits, so a failed Update
		' still leaves it set.
		IsSynchronised = True
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
		If gblnIgnoreSyncErrors Then
			Resume Next
		End If
		Err.Raise(vbObjectError + 19, "StatusCode.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Sub
	
	Public Function SelectFirstStatusCode() As Boolean
		On Error GoTo PROC_ERR
		
		' Selects rows whose StepNumber is 1 with the highest StatusID first, so MoveFirst lands
		' on the highest-numbered step-one row. The function returns False when no row matches.
		SQL = "SELECT * FROM StatusCodes WHERE StepNumber = 1 ORDER BY StatusID DESC;"
		NoMatch = EOF()
		
		If NoMatch = False Then
			MoveFirst()
		End If
		
		SelectFirstStatusCode = Not NoMatch
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
		Err.Raise(vbObjectError + 10, "StatusCode.SelectFirstStatusCode", "Data Engine Misbehaved on Select, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
End Class
