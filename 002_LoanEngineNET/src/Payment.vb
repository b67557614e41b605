Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class Payment
    Inherits EngineDataClassBase
	
	'Implements a Data Object to hold Payments Data
	
	Const cstTableName As String = "Payments"
	
	''' <summary>
	''' The text ends with "WHERE " and a trailing space, so whatever uses DefaultQuery must append
	''' a condition to make valid SQL.
	''' </summary>
	Const cstDefaultQuery As String = "SELECT * FROM Payments WHERE "
	
	''' <summary>
	''' These values are saved to the PaymentType column and read back as a tiny integer:
	''' Credit_Payment is stored as 0 and Debit_Payment as 1.
	''' </summary>
	Public Enum PaymentTypeEnum
		Credit_Payment = 0
		Debit_Payment = 1
	End Enum
	
	Public Event Refresh()
	Public Event NotFound()
	Public Event NotSaved()
	Public Event Loaded()
	Public Event Saved()
	Public Event Added()
	Public Event Deleted()
	Public Event Changed()
	
	''' <summary>
	''' A value of 0 marks a record that has never been inserted (see IsNew), and Update then
	''' inserts instead of saving.
	''' </summary>
	Private mlngPaymentID As Integer
	Private mlngLoanID As Integer
    Private mlngCustomerID As Integer
    Private mstrName As String
    Private mlngPeriod As Integer
    Private mcurAmount As Decimal
	Private menuPaymentType As PaymentTypeEnum
    Private mdteDateStamp As Date

    ''' <summary>
    ''' A new object is neither dirty nor synchronised, so SaveChanges raises NotSaved until Load,
    ''' RefreshMembers, SaveMembers or Update marks it synchronised.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.TableName = cstTableName
        Me.DefaultQuery = cstDefaultQuery

        Me.IsDirty = False
        Me.IsSynchronised = False

    End Sub
	
	Public Property PaymentId() As Integer
		Get
			PaymentId = mlngPaymentID
		End Get
		Set(ByVal Value As Integer)
			mlngPaymentID = Value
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
            Me.IsDirty = True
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

    Public Property Period() As Integer
        Get
            Period = mlngPeriod
        End Get
        Set(ByVal Value As Integer)
            mlngPeriod = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property PaymentType() As PaymentTypeEnum
        Get
            PaymentType = menuPaymentType
        End Get
        Set(ByVal Value As PaymentTypeEnum)
            menuPaymentType = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Amount() As Decimal
		Get
			Amount = mcurAmount
		End Get
        Set(ByVal Value As Decimal)
            mcurAmount = Value
			SetIsDirty(True)
		End Set
    End Property

    Public Property DateStamp() As Date
        Get
            DateStamp = mdteDateStamp
        End Get
        Set(ByVal Value As Date)
            mdteDateStamp = Value
            SetIsDirty(True)
        End Set
    End Property

	Public ReadOnly Property IsNew() As Boolean
		Get
			' For example, a fresh object has PaymentId 0 and is new; after AddNew stores the key
			' read back from the table, it is no longer new.
			IsNew = VB.IIf(mlngPaymentID = 0, True, False)
		End Get
	End Property
	
	''' <summary>
	''' PaymentId is ByRef, so a caller's variable holding 0 is overwritten with this object's
	''' current id before the search.
	''' </summary>
	Public Function Load(Optional ByRef PaymentId As Integer = 0) As Boolean
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			Me.OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable()
		End If
		
		If PaymentId = 0 Then
			PaymentId = mlngPaymentID
		End If
		
		' An empty table returns False with no event and leaves IsSynchronised unchanged.
		If TableTemp.BOF And TableTemp.EOF Then
			Exit Function
		End If
		
		' ADO Find searches forward from the current row, so the cursor is rewound first or an
		' earlier row could be missed.
		TableTemp.MoveFirst()
		
		TableTemp.Find("PaymentId = " & CStr(PaymentId))
		
		NoMatch = EOF()
		If Not NoMatch Then
			' RefreshMembers writes the private fields directly rather than through the property
			' setters, so the object is not marked dirty; IsDirty is cleared afterwards anyway.
			Call RefreshMembers()
			
			Load = True
            Me.IsSynchronised = True
            Me.IsDirty = False
			
			RaiseEvent Loaded()
		Else
			
			RaiseEvent NotFound()
			Load = False
            Me.IsSynchronised = False
			
		End If
		
PROC_EXIT: 
		Exit Function
				
PROC_ERR: 
        Err.Raise(vbObjectError + 8, "Payment.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	Public Function Exists(Optional ByRef PaymentId As Integer = 0) As Boolean
		
		Dim tempRS As ADODB.Recordset
		
		On Error GoTo PROC_ERR
		
		If PaymentId = 0 Then
			PaymentId = mlngPaymentID
		End If
		
		' The query runs on gdbMain rather than TableTemp, so checking existence never moves the
		' cursor that Load and SaveChanges use. It also sets NoMatch as a side effect.
		tempRS = gdbMain.Execute("SELECT DISTINCT " & "PaymentId" & " FROM " & "Payments" & " WHERE " & "PaymentId" & " = " & CStr(PaymentId))
		
		If tempRS.BOF And tempRS.EOF Then
			NoMatch = True
		Else
			NoMatch = False
		End If
		
		Exists = Not NoMatch
		
PROC_EXIT: 
		' Errors while closing are ignored, so cleanup cannot replace the result already computed.
		On Error Resume Next
		
		tempRS.Close()
		tempRS.dispose()
		
		Exit Function
		
PROC_ERR: 
        Err.Raise(vbObjectError + 18, "Payment.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
		
		On Error GoTo PROC_ERR
		
		' With no current row, the fields keep their old values and no Refresh event is raised.
		If TableTemp.BOF Or TableTemp.EOF Then Exit Sub
		
		With TableTemp
			mlngPaymentID = GetField(.Fields("PaymentId"), ModuleConstants.FieldTypeEnum.SQLINT)
			mlngLoanID = GetField(.Fields("LoanID"), ModuleConstants.FieldTypeEnum.SQLINT)
            mlngCustomerID = GetField(.Fields("CustomerID"), ModuleConstants.FieldTypeEnum.SQLINT)
            mstrName = GetField(.Fields("Name"), ModuleConstants.FieldTypeEnum.SQLCHAR)
            mlngPeriod = GetField(.Fields("Period"), ModuleConstants.FieldTypeEnum.SQLINT)
            mcurAmount = GetField(.Fields("Amount"), ModuleConstants.FieldTypeEnum.SQLCASH)
            menuPaymentType = GetField(.Fields("PaymentType"), ModuleConstants.FieldTypeEnum.SQLTINYINT)
            mdteDateStamp = GetField(.Fields("DateStamp"), ModuleConstants.FieldTypeEnum.SQLDATE)
		End With
		
        Me.IsSynchronised = True
		
		RaiseEvent Refresh()
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
        ' When gblnIgnoreSyncErrors is set, a failing column is skipped and the loop goes on, so
        ' that field keeps its previous value while the object is still marked synchronised.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, "Payment.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Sub
	
	Public Function Update() As Boolean
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			Me.OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable()
		End If
		
		If Me.IsNew Then
            ' AddNew returns the new key, so a result of 0 means no key came back and Update
            ' returns False.
            Update = (AddNew() <> 0)
		Else
			' This is set first so SaveChanges does not raise NotSaved; the result is True when
			' the row was found and written.
			Me.IsSynchronised = True
            Call SaveChanges(True)
            Update = Not NoMatch
		End If
		
PROC_EXIT: 
		Exit Function
				
PROC_ERR: 
        Err.Raise(vbObjectError + 10, "Payment.Update", "Data Engine Misbehaved on Update, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
    Public Function Delete(Optional ByRef PaymentId As Integer = 0) As Boolean

        Dim lngRows As Integer

        On Error GoTo PROC_ERR

        If PaymentId = 0 Then
            PaymentId = mlngPaymentID
        End If

        ' ADO fills lngRows with the number of rows affected; the delete bypasses TableTemp, so
        ' that recordset is requeried below to drop the removed row.
        gdbMain.Execute("DELETE FROM " & "Payments" & " WHERE " & "PaymentId" & " = " & CStr(PaymentId), lngRows)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        ' Only a single-row delete returns True and raises Deleted. Zero rows return False
        ' silently, and this object's fields, including PaymentId, are left as they were.
        If lngRows = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 10, "Payment.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT
    End Function
	
    Public Function DeleteAll() As Boolean

        Dim lngRows As Integer

        On Error GoTo PROC_ERR

        ' With no WHERE clause, every payment of every loan is removed. No Deleted event is raised
        ' here.
        gdbMain.Execute("DELETE FROM " & "Payments" & "", lngRows)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRows > 0 Then
            DeleteAll = True
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 10, "Payment.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT
    End Function
	
	''' <summary>
	''' Unlike Delete, this removes the row through the open recordset cursor, so only the first row
	''' that Find locates is deleted.
	''' </summary>
	Public Function Kill(Optional ByRef PaymentId As Integer = 0) As Boolean
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			Me.OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable()
		End If
		
		If PaymentId = 0 Then
			PaymentId = mlngPaymentID
		End If
		
		' An empty table returns False without raising NotFound or Deleted.
		If TableTemp.BOF And TableTemp.EOF Then
			Exit Function
		End If
		
		TableTemp.MoveFirst()
		
		TableTemp.Find("PaymentId = " & CStr(PaymentId))
		
		If Not EOF() Then
			TableTemp.Delete(ADODB.AffectEnum.adAffectCurrent)
			
			Kill = True
			
			RaiseEvent Deleted()
		End If
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
        Err.Raise(vbObjectError + 10, "Payment.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	Public Function AddNew() As Integer
		
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			Me.OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable()
		End If
		
		TableTemp.AddNew()
		
		' SaveMembers writes every column except PaymentId, so the key read back after
		' TableTemp.Update is the one the table assigned. An insert raises Saved before Added.
		Call SaveMembers()
		
		TableTemp.Update()
		
		mlngPaymentID = GetField(TableTemp.Fields("PaymentId"), ModuleConstants.FieldTypeEnum.SQLINT)
		AddNew = mlngPaymentID
		
		' IsDirty is cleared only after the insert succeeds; on failure the error handler raises
		' before this point.
		Me.IsDirty = False
		
		RaiseEvent Saved()
		RaiseEvent Added()
		
PROC_EXIT: 
		Exit Function
		
PROC_ERR: 
        Err.Raise(vbObjectError + 3, "Payment.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Function
	
	Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
		
		On Error GoTo PROC_ERR
		
		If TableTemp Is Nothing Then
			Me.OpenTable()
		End If
		
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
			OpenTable()
		End If
		
		If Me.IsSynchronised = False Then
			RaiseEvent NotSaved()
		Else
			' Without ForceUpdate, the members are written to whatever row the cursor is on, which
			' is correct only if the cursor has not moved since Load.
			If Me.IsDirty Or ForceUpdate Then
				If ForceUpdate Then
					TableTemp.MoveFirst()
					TableTemp.Find("PaymentId = " & CStr(mlngPaymentID))
				End If
				
				' If the id is not found, nothing is written, no event is raised, and IsDirty
				' stays as it was.
				NoMatch = EOF()
				If Not NoMatch Then
					Call SaveMembers()
					TableTemp.Update()
					Me.IsDirty = False
					RaiseEvent Saved()
				End If
			End If
		End If
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
        Err.Raise(vbObjectError + 4, "Payment.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Sub
	
	''' <summary>
	''' This method only fills the current row's fields; the caller must call TableTemp.Update
	''' afterwards (see AddNew and SaveChanges) to store them.
	''' </summary>
	Private Sub SaveMembers()
		
		On Error GoTo PROC_ERR
		
		With TableTemp
			PutField(.Fields("LoanID"), mlngLoanID, 0)
            PutField(.Fields("CustomerID"), mlngCustomerID, 0)
            PutField(.Fields("Name"), mstrName, 0)
            PutField(.Fields("Amount"), mcurAmount, 0)
            PutField(.Fields("Period"), mlngPeriod, 0)
            PutField(.Fields("PaymentType"), menuPaymentType, 0)
            PutField(.Fields("DateStamp"), mdteDateStamp, 0)
		End With
		
        Me.IsSynchronised = True
		
		
PROC_EXIT: 
		Exit Sub
		
PROC_ERR: 
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "Payment.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
		
	End Sub

    Public Function SelectPayments(ByRef LoanID As Integer) As Boolean
        On Error GoTo PROC_ERR

        ' Rows come back in ascending Period order, so the first row loaded is the loan's earliest
        ' period.
        SQL = "SELECT * FROM Payments WHERE LoanID = " & CStr(LoanID) & " ORDER BY Period ASC;"

        NoMatch = EOF()
        If Not NoMatch Then
            ' Refresh_All is passed so the first payment's values are loaded into this object when
            ' rows exist.
            Me.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        End If

        SelectPayments = Not NoMatch

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 10, "Payment.SelectPayments", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT
    End Function

    Public Function DeletePayments(Optional ByRef LoanID As Integer = 0) As Boolean

        Dim lngRows As Integer

        On Error GoTo PROC_ERR

        ' Unlike Delete, this does not fall back to this object's own LoanID, so the default 0
        ' removes only rows whose LoanID is 0. The result is True whenever at least one row was
        ' deleted, and no Deleted event is raised.
        gdbMain.Execute("DELETE FROM " & "Payments" & " WHERE " & "LoanID" & " = " & CStr(LoanID), lngRows)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRows > 0 Then
            DeletePayments = True
        End If

PROC_EXIT:
        Exit Function

PROC_ERR:
        Err.Raise(vbObjectError + 10, "Payment.DeletePayments", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume PROC_EXIT
    End Function
End Class
