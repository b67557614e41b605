Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB

Partial Public Class Installment
	'Inherits the base class
	Inherits LoanEngineNET.EngineDataClassBase

	''' <summary>
	''' Table name handed to the base class; the SQL strings below spell out Installments literally,
	''' so changing this constant alone would not change Exists, Delete, DeleteAll, LoadAll,
	''' SelectInstallments or DeleteInstallments.
	''' </summary>
	Private Const cstTableName As String = "Installments"

	'Default query template
	Private Const cstDefaultQuery As String = "SELECT * FROM Installments WHERE "

	''' <summary>
	''' Values count from zero in declaration order (Credit 0, Fee 1, Insurance 2), and SaveMembers
	''' stores that number in the InstallmentType column, so reordering or inserting members changes
	''' the meaning of saved rows.
	''' </summary>
	Public Enum InstallmentTypeEnum

		Credit

		Fee

		Insurance

	End Enum

	'Module level variable, to hold the value of the member properties

	Dim mlngInstallmentId As Int32
	''' <summary>
	''' Key of the owning loan; SelectInstallments and DeleteInstallments filter rows on this
	''' column.
	''' </summary>
	Dim mlngLoanID As Int32
	Dim mlngCustomerID As Int32
	Dim mstrName As String
	Dim mlngPeriod As Int32
	Dim mcurAmount As Decimal
	Dim mcurInterest As Decimal
	Dim menuInstallmentType As InstallmentTypeEnum
	Dim mdteDueDate As Date

	' events
	Public Event Refresh()
	''' <summary>
	''' Raised by Load when no row has the requested key.
	''' </summary>
	Public Event NotFound()

	''' <summary>
	''' Raised by SaveChanges when the object is not synchronised with a row, in which case nothing
	''' is written.
	''' </summary>
	Public Event NotSaved()

	Public Event Loaded()
	''' <summary>
	''' Raised by SaveChanges once the row is written, and by AddNew once before Added.
	''' </summary>
	Public Event Saved()
	Public Event Added()
	''' <summary>
	''' Raised by Delete only when exactly one row went, and by Kill when the row was found;
	''' DeleteAll and DeleteInstallments do not raise it.
	''' </summary>
	Public Event Deleted()

	Public Event Changed()

	''' <summary>
	''' The object starts unsynchronised, and SaveChanges refuses to write until Load,
	''' RefreshMembers or SaveMembers sets IsSynchronised.
	''' </summary>
	Public Sub New()
		MyBase.New()

		'Assign values to the inherited members 
		TableName = cstTableName
		' DefaultQuery ends in "WHERE ", so any text appended to it must be a condition.
		DefaultQuery = cstDefaultQuery

		'Define the status of the class
		IsDirty = False
		IsSynchronised = False

		'No need to raise an Added event here
		'since we just wanted to initialize the
		'object reference, not create a new record
	End Sub

	''' <summary>
	''' The stored id is the default target of Load, Exists, Delete and Kill, and the row
	''' SaveChanges(True) looks for; setting it to 0 makes IsNew true, so Update would insert a new
	''' row.
	''' </summary>
	Public Property InstallmentId() As Int32
		Get
			Return mlngInstallmentId
		End Get
		Set(ByVal Value As Int32)
			mlngInstallmentId = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property LoanID() As Int32
		Get
			Return mlngLoanID
		End Get
		Set(ByVal Value As Int32)
			mlngLoanID = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property CustomerID() As Int32
		Get
			Return mlngCustomerID
		End Get
		Set(ByVal Value As Int32)
			mlngCustomerID = Value
			IsDirty = True
		End Set
	End Property

	Public Property Name() As String
		Get
			Return mstrName
		End Get
		Set(ByVal Value As String)
			mstrName = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property Period() As Int32
		Get
			Return mlngPeriod
		End Get
		Set(ByVal Value As Int32)
			mlngPeriod = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property InstallmentType() As InstallmentTypeEnum
		Get
			Return menuInstallmentType
		End Get
		Set(ByVal Value As InstallmentTypeEnum)
			menuInstallmentType = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property Amount() As Decimal
		Get
			Return mcurAmount
		End Get
		Set(ByVal Value As Decimal)
			mcurAmount = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property Interest() As Decimal
		Get
			Return mcurInterest
		End Get
		Set(ByVal Value As Decimal)
			mcurInterest = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property DueDate() As Date
		Get
			Return mdteDueDate
		End Get
		Set(ByVal Value As Date)
			mdteDueDate = Value
			SetIsDirty(True)
		End Set
	End Property

	Public ReadOnly Property IsNew() As Boolean
		Get
			' An id of 0 means the object has no row yet; AddNew replaces the 0 with the key read
			' back from the table.
			Return IIf(mlngInstallmentId = 0, True, False)
		End Get
	End Property

	''' <summary>
	''' Because the id is ByRef, a caller variable holding 0 receives mlngInstallmentId. Load
	''' searches the shared TableTemp cursor and leaves it on the found row, which SaveChanges later
	''' writes to.
	''' </summary>
	Public Function Load(Optional ByRef InstallmentId As Int32 = Nothing) As Boolean
		On Error GoTo ErrorHandler

		' Opens TableTemp if it has never been created or is closed (State 0); Update, Kill,
		' AddNew and SaveChanges use the same two checks.
		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		'Default value to the InstallmentId variable
		If InstallmentId = 0 Then InstallmentId = mlngInstallmentId

		' An empty table has BOF and EOF both true and MoveFirst would fail on it, so this returns
		' False without raising NotFound.
		If TableTemp.BOF And TableTemp.EOF Then Return False

		'move to the first record
		TableTemp.MoveFirst()

		'find the record which matche the primary key
		TableTemp.Find("InstallmentId = " & CStr(InstallmentId), , SearchDirectionEnum.adSearchForward)

		'Setting the NoMatch Property
		NoMatch = EOF()

		'return a value
		If Not NoMatch Then
			'populate the members with the record values
			RefreshMembers(False)

			' Members are filled from the row first, then marked synchronised and clean, so the
			' Loaded handler sees the final state.
			Load = True

			'Initialize the status of the class
			IsSynchronised = True
			IsDirty = False

			RaiseEvent Loaded()
		Else
			RaiseEvent NotFound()
			Load = False
			IsSynchronised = False
		End If

ExitHere:
		Exit Function

ErrorHandler:
		' Any ADO error is rethrown with code vbObjectError + 8 and the original number and
		' description in the message; every method here uses its own offset.
		Err.Raise(vbObjectError + 8, "Installment.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

	''' <summary>
	''' Exists queries the database directly instead of moving TableTemp, so the cursor position and
	''' the members stay as they were. Exists(5) runs SELECT DISTINCT InstallmentId FROM
	''' Installments WHERE InstallmentId = 5 and returns True when a row comes back.
	''' </summary>
	Public Function Exists(Optional ByRef InstallmentId As Int32 = Nothing) As Boolean
		Dim rsTemp As Recordset

		On Error GoTo ErrorHandler

		'Default value to the Installment Id variable
		If InstallmentId = 0 Then InstallmentId = mlngInstallmentId

		'The easiest way to find whether an object exists is by executing a
		'SELECT SQL statement base on the primary key
		'Open a rsTemp set
		rsTemp = gdbMain.Execute("SELECT DISTINCT InstallmentId FROM Installments WHERE InstallmentId = " & CStr(InstallmentId))

		'Setting the NoMatch property
		If rsTemp.BOF And rsTemp.EOF Then NoMatch = True Else NoMatch = False

		Exists = Not NoMatch

		' Both success and error paths reach CleanUp, and On Error Resume Next there stops a
		' failing Close from raising again.
		GoTo CleanUp
CleanUp:
		'ensure the recordset is closed
		On Error Resume Next
		rsTemp.Close()

		'release the reference
		rsTemp.dispose()
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 18, "Installment.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume CleanUp
	End Function

	''' <summary>
	''' Copies the current TableTemp row into the members; it does nothing at BOF or EOF, so the
	''' cursor must already be positioned, as Load does with Find.
	''' </summary>
	Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = Nothing)
		On Error GoTo ErrorHandler

		If TableTemp.BOF Or TableTemp.EOF Then Exit Sub

		With TableTemp
			'populate the members with the record values
			mlngInstallmentId = GetField(.Fields("InstallmentId"), 3)
			mlngLoanID = GetField(.Fields("LoanID"), 3)
			mlngCustomerID = GetField(.Fields("CustomerID"), 3)
			mstrName = GetField(.Fields("Name"), 8)
			mlngPeriod = GetField(.Fields("Period"), 2)
			mcurAmount = GetField(.Fields("Amount"), 14)
			mcurInterest = GetField(.Fields("Interest"), 14)
			mdteDueDate = GetField(.Fields("DueDate"), 7)
			menuInstallmentType = GetField(.Fields("InstallmentType"), 2)
		End With

		' After the copy the object matches a row, which SaveChanges requires before it writes.
		IsSynchronised = True

		' fired event
		RaiseEvent Refresh()

ExitHere:
		Exit Sub

ErrorHandler:
		' With gblnIgnoreSyncErrors set, a failing field is skipped by Resume Next, the remaining
		' fields still load, and that member keeps its previous value.
		If gblnIgnoreSyncErrors Then Resume Next
		Err.Raise(vbObjectError + 13, "Installment.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Sub

	''' <summary>
	''' A new object (id 0) is inserted by AddNew, giving True when the returned key is nonzero. An
	''' existing one is written with SaveChanges(True), which finds the row by id; IsSynchronised is
	''' set first so an object filled by setters is not refused with NotSaved.
	''' </summary>
	Public Function Update() As Boolean
		On Error GoTo ErrorHandler

		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		If IsNew Then
			Update = (AddNew() <> 0)
		Else
			IsSynchronised = True
			SaveChanges(True)
			Update = Not NoMatch
		End If

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Fee.Update", "Data Engine Misbehaved on Update, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function


	''' <summary>
	''' Deletes through a SQL statement on gdbMain, so TableTemp need not be open; lngTemp receives
	''' the number of affected rows.
	''' </summary>
	Public Function Delete(Optional ByRef InstallmentId As Int32 = Nothing) As Boolean
		Dim lngTemp As Int32

		On Error GoTo ErrorHandler

		'Default value to the Id variable
		If InstallmentId = 0 Then InstallmentId = mlngInstallmentId

		'Delete the record
		gdbMain.Execute("DELETE FROM Installments WHERE InstallmentId = " & CStr(InstallmentId), lngTemp)

		If Not TableTemp Is Nothing Then
			If TableTemp.State = ObjectStateEnum.adStateOpen Then
				' Requery so an open cursor no longer shows the deleted row.
				TableTemp.Requery()
			End If
		End If
		' With an unknown id no row is removed, so the result stays False and no event fires.
		If lngTemp = 1 Then
			Delete = True
			RaiseEvent Deleted()
		End If

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Installment.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

	''' <summary>
	''' Removes every row in the table; the result is True when at least one row went and False on
	''' an already empty table.
	''' </summary>
	Public Function DeleteAll() As Boolean
		Dim lngTemp As Int32

		On Error GoTo ErrorHandler

		'Delete the record
		gdbMain.Execute("DELETE FROM Installments", lngTemp)

		If Not TableTemp Is Nothing Then
			If TableTemp.State = ObjectStateEnum.adStateOpen Then
				TableTemp.Requery()
			End If
		End If

		If lngTemp > 0 Then
			DeleteAll = True
		End If

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Installment.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

	''' <summary>
	''' Unlike Delete, this removes the row through the TableTemp cursor after Find, and it returns
	''' False on an empty table or a missing id.
	''' </summary>
	Public Function Kill(Optional ByRef InstallmentId As Int32 = Nothing) As Boolean
		On Error GoTo ErrorHandler

		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		If InstallmentId = 0 Then InstallmentId = mlngInstallmentId

		If TableTemp.BOF And TableTemp.EOF Then Exit Function
		TableTemp.MoveFirst()
		TableTemp.Find("InstallmentId = " & CStr(InstallmentId), , SearchDirectionEnum.adSearchForward)
		If Not EOF() Then
			TableTemp.Delete()
			Kill = True
			RaiseEvent Deleted()
		End If

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Installment.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

	''' <summary>
	''' Opens a blank row on TableTemp, fills it through SaveMembers and commits it, then reads the
	''' key from the new current row. A new object with LoanID 7 gets back whatever InstallmentId
	''' the table assigned, after which IsNew is False.
	''' </summary>
	Public Function AddNew() As Int32
		On Error GoTo ErrorHandler

		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		TableTemp.AddNew()

		SaveMembers()

		TableTemp.Update()

		mlngInstallmentId = GetField(TableTemp.Fields("InstallmentId"), 3)
		AddNew = mlngInstallmentId
		IsDirty = False

		RaiseEvent Saved()
		RaiseEvent Added()

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 3, "Installment.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function


	''' <summary>
	''' Writes only when synchronised and either dirty or forced. Without ForceUpdate it writes to
	''' the row the cursor already sits on, normally the one Load found. ForceUpdate first finds the
	''' row by mlngInstallmentId. After Load(5), setting Amount and calling SaveChanges() writes row
	''' 5.
	''' </summary>
	Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = Nothing)
		On Error GoTo ErrorHandler

		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		If Not IsSynchronised Then
			RaiseEvent NotSaved()
			Exit Sub
		Else
			If IsDirty Or ForceUpdate Then

				If ForceUpdate Then
					TableTemp.MoveFirst()

					TableTemp.Find("InstallmentId = " & CStr(mlngInstallmentId), , SearchDirectionEnum.adSearchForward)
				End If
			Else
				Exit Sub
			End If
		End If

		'Setting the NoMatch Property
		NoMatch = EOF()

		'return a value
		If Not NoMatch Then

			' When Find missed, the cursor is at EOF, so nothing is written and Saved is not
			' raised.
			SaveMembers()

			TableTemp.Update()

			IsDirty = False

			RaiseEvent Saved()
		End If

ExitHere:
		Exit Sub

ErrorHandler:
		Err.Raise(vbObjectError + 4, "Installment.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Sub

	''' <summary>
	''' Writes every column except InstallmentId, leaving the key to the database; callers commit
	''' with TableTemp.Update.
	''' </summary>
	Private Sub SaveMembers()
		On Error GoTo ErrorHandler

		With TableTemp

			PutField(.Fields("LoanID"), mlngLoanID, 0)
			PutField(.Fields("CustomerID"), mlngCustomerID, 0)
			PutField(.Fields("Name"), mstrName, 0)
			PutField(.Fields("Period"), mlngPeriod, 0)
			PutField(.Fields("Amount"), mcurAmount, 0)
			PutField(.Fields("Interest"), mcurInterest, 0)
			PutField(.Fields("DueDate"), mdteDueDate, 0)
			PutField(.Fields("InstallmentType"), menuInstallmentType, 0)

		End With

		IsSynchronised = True


ExitHere:
		Exit Sub

ErrorHandler:
		If gblnIgnoreSyncErrors Then Resume Next
		Err.Raise(vbObjectError + 19, "Installment.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Sub

	''' <summary>
	''' Newest ids come first through the descending ORDER BY. NoMatch is read from EOF() right
	''' after SQL is assigned, and MoveFirst with Refresh_All runs only when rows exist.
	''' </summary>
	Public Function LoadAll() As Boolean
		On Error GoTo ErrorHandler

		SQL = "SELECT * FROM Installments ORDER BY InstallmentID DESC;"

		'Setting the NoMatch Property
		NoMatch = EOF()

		'Return a value
		If Not NoMatch Then MoveFirst(IDBServer.PropertyRefresh.Refresh_All)

		LoadAll = Not NoMatch

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Installment.LoadAll", "Data Engine Misbehaved on LoadAll, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

	''' <summary>
	''' LoanID 12 builds "SELECT * FROM Installments WHERE LoanID = 12 ORDER BY Period ASC;", so the
	''' loan's instalments come in period order; the result is False when the loan has none.
	''' </summary>
	Public Function SelectInstallments(ByRef LoanID As Int32) As Boolean
		On Error GoTo ErrorHandler

		'SQL
		SQL = "SELECT * FROM Installments WHERE LoanID = " & CStr(LoanID) & " ORDER BY Period ASC;"

		'Setting the NoMatch Property
		NoMatch = EOF()

		'Return a value
		If Not NoMatch Then MoveFirst(IDBServer.PropertyRefresh.Refresh_All)

		SelectInstallments = Not NoMatch

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Installment.SelectInstallments", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

	''' <summary>
	''' Removes all instalments of one loan. Unlike Delete, an omitted LoanID is not taken from the
	''' members and the statement uses 0; the result is True when any row was removed.
	''' </summary>
	Public Function DeleteInstallments(Optional ByRef LoanID As Int32 = Nothing) As Boolean
		Dim lngTemp As Int32

		On Error GoTo ErrorHandler

		'Delete the record
		gdbMain.Execute("DELETE FROM Installments WHERE LoanID = " & CStr(LoanID), lngTemp)

		If Not TableTemp Is Nothing Then
			If TableTemp.State = ObjectStateEnum.adStateOpen Then
				TableTemp.Requery()
			End If
		End If

		If lngTemp > 0 Then DeleteInstallments = True

ExitHere:
		Exit Function

ErrorHandler:
		Err.Raise(vbObjectError + 10, "Installment.DeleteInstallments", "Data Engine Misbehaved on DeleteAll, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function

End Class
