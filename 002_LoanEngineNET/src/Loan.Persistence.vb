Imports System.Math
Imports System.String
Imports System.DateTime

Imports ADODB
Imports ADOX

Imports LoanEngineNET.LoanActivity
Imports LoanEngineNET.Installment
Imports LoanEngineNET.Structures

Partial Public Class Loan
	Inherits EngineDataClassBase
	
	'local object variable to hold a collection
	
	''' <summary>
	''' Returns True only when a new row is inserted and AddNew gives a positive ID; an edit returns
	''' False even when it succeeds, and ByRef LoanID hands the new ID back to the caller.
	''' </summary>
	Public Function SaveLoan( _
					Optional ByRef LoanID As Integer = 0, _
					Optional ByRef NoActivity As Boolean = False _
					) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnAddNew As Boolean
		Dim enuActivity As LoanActions
		Dim objStatusCode As New StatusCode
		
		' A zero argument falls back to this loan's own ID, so SaveLoan() with mlngLoanID 42
		' checks and saves loan 42.
		If LoanID = 0 Then LoanID = mlngLoanID
		
		If Not Exists(LoanID) Then
			mstrCreator = GetAuthenticatedUser()
			mdteCreateDate = Now
			enuActivity = LoanActions.Loan_Created
			
			' New loans take whichever status SelectFirstStatusCode selects, and it is stored
			' before AddNew so the inserted row carries it.
			Call objStatusCode.SelectFirstStatusCode()
			mlngStatusID = objStatusCode.StatusID
			
			LoanID = AddNew()
			If LoanID > 0 Then blnAddNew = True
			
		Else
			' Marks the object as matching a stored row before SaveChanges(True) writes the edited
			' fields.
			IsSynchronised = True
			mstrAmendor = GetAuthenticatedUser()
			mdteAmendDate = Now
			enuActivity = LoanActions.Loan_Edited
			
			SaveChanges(True)
		End If
		
		' The activity entry is written before any child is saved, so it stays logged even when a
		' later child save fails; NoActivity skips only the log, not the saves.
		If Not NoActivity Then Call WriteLoanActivity(enuActivity, mlngStatusID)
		' Children are saved under LoanID, which for a new loan is the ID AddNew just returned.
		Call SaveFees(LoanID)
		Call SaveInsurances(LoanID)
		Call SaveInstallments(LoanID)
		Call SavePayments(LoanID)
		Call SaveTransactions(LoanID)
		' Interest rates are keyed by InterestProfileID, not by the loan ID.
		Call SaveInterests(InterestProfileID)
		
		SaveLoan = blnAddNew
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		' Re-raises with this method as source, keeping the original error number and description
		' in the message text.
		Err.Raise(vbObjectError + 10, "Loan.SaveLoan", "Data Engine Misbehaved on SaveLoan, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Inserts one activity row stamped with the current time, the loan's own mlngLoanID, the given
	''' status, the logged-in user, the machine name, one address and optional notes.
	''' </summary>
	Public Sub WriteLoanActivity(ByRef enuAction As LoanActivity.LoanActions, ByRef StatusID As Integer, Optional ByRef strNotes As String = "")
		
		On Error GoTo ErrorTrap
		
		Dim objLoanActivity As New LoanActivity
		Dim strComputer As String
		Dim strIPAddress As String
		Dim astrIPAddress() As String
		
		strComputer = GetMachineName()
		' GetIPAddress may return several addresses separated by new lines; both branches below
		' keep only the first, so one address is logged.
		astrIPAddress = Strings.Split(GetIPAddress(strComputer), vbNewLine)
		If UBound(astrIPAddress) > 0 Then
			strIPAddress = astrIPAddress(0)
		Else : strIPAddress = astrIPAddress(0)
		End If
		
		With objLoanActivity
			.Action = enuAction
			.TimeStamp = Now
			.LoanID = mlngLoanID
			.StatusID = StatusID
			.UserLogin = GetAuthenticatedUser()
			.Computer = strComputer
			.IPAddress = strIPAddress
			.Notes = strNotes
			' AddNew runs only after every field is set, so the inserted row is complete.
			.AddNew()
		End With
		
ExitPoint:
		Exit Sub
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.WriteLoanActivity", "Data Engine Misbehaved on WriteLoanActivity, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Sub
	
	''' <summary>
	''' Returns True only when the loan row itself was deleted; the children are removed afterwards.
	''' </summary>
	Public Function DeleteLoan(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If LoanID = 0 Then LoanID = mlngLoanID
		
		' Children are deleted only when the loan row's Delete returns True; otherwise the
		' function returns False and leaves them untouched.
		If Delete(LoanID) Then
			
			Call DeleteFees(LoanID)
			Call DeleteInsurances(LoanID)
			Call DeleteInstallments(LoanID)
			Call DeletePayments(LoanID)
			Call DeleteTransactions(LoanID)
			' Interest rates are removed by profile ID, matching how SaveLoan stores them.
			Call DeleteInterests(InterestProfileID)
			
			DeleteLoan = True
		End If
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeleteLoan", "Data Engine Misbehaved on DeleteLoan, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Unlike Load, a zero LoanID is passed through unchanged rather than replaced by mlngLoanID.
	''' </summary>
	Public Function LoadFees(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Fees Is Nothing Then Fees = New Fees
		
		LoadFees = Fees.LoadFees(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.LoadFees", "Data Engine Misbehaved on LoadFees, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	Public Function LoadInsurances(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Insurances Is Nothing Then Insurances = New Insurances
		
		LoadInsurances = Insurances.LoadInsurances(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.LoadInsurances", "Data Engine Misbehaved on LoadInsurances, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Loads into the private installments collection, creating it first if needed.
	''' </summary>
	Public Function LoadInstallments(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If mcolAmortizations Is Nothing Then mcolAmortizations = New Installments
		
		LoadInstallments = mcolAmortizations.LoadInstallments(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.LoadInstallments", "Data Engine Misbehaved on LoadInstallments, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	Public Function LoadPayments(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Payments Is Nothing Then Payments = New Payments
		
		LoadPayments = Payments.LoadPayments(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.LoadPayments", "Data Engine Misbehaved on LoadPayments, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	Public Function LoadTransactions(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Transactions Is Nothing Then Transactions = New Transactions
		
		LoadTransactions = Transactions.LoadTransactions(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.LoadTransactions", "Data Engine Misbehaved on LoadTransactions, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Interest rates are loaded by profile ID rather than loan ID.
	''' </summary>
	Public Function LoadInterests(Optional ByRef ProfileID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Interests Is Nothing Then Interests = New Interests
		
		LoadInterests = Interests.LoadInterests(ProfileID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.LoadInterests", "Data Engine Misbehaved on LoadInterests, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Reconciles storage with the in-memory Fees: stored fees absent from Fees are deleted, then
	''' Fees is saved under LoanID.
	''' </summary>
	Public Function SaveFees(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnIsDeleted As Boolean
		Dim objAllFees As New Fees
		Dim objFee As Fee
		Dim objOwnFee As Fee
		
		If Fees Is Nothing Then Fees = New Fees
		
		' A separate collection is loaded from storage so the comparison sees stored rows, not the
		' caller's edits.
		Call objAllFees.LoadFees(LoanID)
		
		For Each objFee In objAllFees
			
			For Each objOwnFee In Fees
				
				' Fees match by FeeId; the inner loop stops at the first match, leaving
				' blnIsDeleted True, which here means the stored fee is still held in memory.
				If objFee.FeeId = objOwnFee.FeeId Then
					
					blnIsDeleted = True
					Exit For
				Else : blnIsDeleted = False
				End If
				
			Next objOwnFee
			
			If Not blnIsDeleted Then
				
				' Worked case: stored fees 1, 2 and 3 with Fees holding 1 and 3 deletes fee 2,
				' then Fees.Save writes 1 and 3.
				Call objFee.Delete(objFee.FeeId)
			End If
			
		Next objFee
		
		' Saving comes after the deletions, so the stored set ends up equal to the in-memory set.
		Call Fees.Save(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.SaveFees", "Data Engine Misbehaved on SaveFees, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Same reconciliation as SaveFees, matching on InsuranceId: stored insurances missing from
	''' Insurances are deleted, then Insurances is saved.
	''' </summary>
	Public Function SaveInsurances(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnIsDeleted As Boolean
		Dim objAllInsurances As New Insurances
		Dim objInsurance As Insurance
		Dim objOwnInsurance As Insurance
		
		If Insurances Is Nothing Then Insurances = New Insurances
		
		Call objAllInsurances.LoadInsurances(LoanID)
		
		For Each objInsurance In objAllInsurances
			
			For Each objOwnInsurance In Insurances
				
				If objInsurance.InsuranceId = objOwnInsurance.InsuranceId Then
					
					blnIsDeleted = True
					Exit For
				Else : blnIsDeleted = False
				End If
				
			Next objOwnInsurance
			
			If Not blnIsDeleted Then
				
				Call objInsurance.Delete(objInsurance.InsuranceId)
			End If
			
		Next objInsurance
		
		Call Insurances.Save(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.SaveInsurances", "Data Engine Misbehaved on SaveInsurances, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Same reconciliation as SaveFees, but keyed by interest profile and matching on InterestId.
	''' </summary>
	Public Function SaveInterests(Optional ByRef ProfileID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnIsDeleted As Boolean
		Dim objAllInterests As New Interests
		Dim objInterest As Interest
		Dim objOwnInterest As Interest
		
		If Interests Is Nothing Then Interests = New Interests
		
		Call objAllInterests.LoadInterests(ProfileID)
		
		For Each objInterest In objAllInterests
			
			For Each objOwnInterest In Interests
				
				If objInterest.InterestId = objOwnInterest.InterestId Then
					
					blnIsDeleted = True
					Exit For
				Else : blnIsDeleted = False
				End If
				
			Next objOwnInterest
			
			If Not blnIsDeleted Then
				
				Call objInterest.Delete(objInterest.InterestId)
			End If
			
		Next objInterest
		
		Call Interests.Save(ProfileID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.SaveInterests", "Data Engine Misbehaved on SaveInterests, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Same reconciliation as SaveFees, comparing stored installments against the private
	''' mcolAmortizations collection by InstallmentId.
	''' </summary>
	Public Function SaveInstallments(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnIsDeleted As Boolean
		Dim objAllInstallments As New Installments
		Dim objInstallment As Installment
		Dim objOwnInstallment As Installment
		
		If mcolAmortizations Is Nothing Then mcolAmortizations = New Installments
		
		Call objAllInstallments.LoadInstallments(LoanID)
		
		For Each objInstallment In objAllInstallments
			
			For Each objOwnInstallment In mcolAmortizations
				
				If objInstallment.InstallmentId = objOwnInstallment.InstallmentId Then
					
					blnIsDeleted = True
					Exit For
				Else : blnIsDeleted = False
				End If
				
			Next objOwnInstallment
			
			If Not blnIsDeleted Then
				
				Call objInstallment.Delete(objInstallment.InstallmentId)
			End If
			
		Next objInstallment
		
		Call mcolAmortizations.Save(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.SaveInstallments", "Data Engine Misbehaved on SaveInstallments, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Same reconciliation as SaveFees, matching payments on PaymentId before Payments.Save.
	''' </summary>
	Public Function SavePayments(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnIsDeleted As Boolean
		Dim objAllPayments As New Payments
		Dim objPayment As Payment
		Dim objOwnPayment As Payment
		
		If Payments Is Nothing Then Payments = New Payments
		
		Call objAllPayments.LoadPayments(LoanID)
		
		For Each objPayment In objAllPayments
			
			For Each objOwnPayment In Payments
				
				If objPayment.PaymentId = objOwnPayment.PaymentId Then
					
					blnIsDeleted = True
					Exit For
				Else : blnIsDeleted = False
				End If
				
			Next objOwnPayment
			
			If Not blnIsDeleted Then
				
				Call objPayment.Delete(objPayment.PaymentId)
			End If
			
		Next objPayment
		
		Call Payments.Save(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.SavePayments", "Data Engine Misbehaved on SavePayments, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Same reconciliation as SaveFees, matching transactions on TransactionId before
	''' Transactions.Save.
	''' </summary>
	Public Function SaveTransactions(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim blnIsDeleted As Boolean
		Dim objAllTransactions As New Transactions
		Dim objTransaction As Transaction
		Dim objOwnTransaction As Transaction
		
		If Transactions Is Nothing Then Transactions = New Transactions
		
		Call objAllTransactions.LoadTransactions(LoanID)
		
		For Each objTransaction In objAllTransactions
			
			For Each objOwnTransaction In Transactions
				
				If objTransaction.TransactionId = objOwnTransaction.TransactionId Then
					
					blnIsDeleted = True
					Exit For
				Else : blnIsDeleted = False
				End If
				
			Next objOwnTransaction
			
			If Not blnIsDeleted Then
				
				Call objTransaction.Delete(objTransaction.TransactionId)
			End If
			
		Next objTransaction
		
		Call Transactions.Save(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.SaveTransactions", "Data Engine Misbehaved on SaveTransactions, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Passes LoanID straight to Fees.Delete and returns its result; there is no fallback to
	''' mlngLoanID, so DeleteLoan resolves the ID before calling.
	''' </summary>
	Public Function DeleteFees(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Fees Is Nothing Then Fees = New Fees
		
		DeleteFees = Fees.Delete(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeleteFees", "Data Engine Misbehaved on DeleteFees, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Passes LoanID to Insurances.Delete and returns its result, creating the collection first if
	''' needed.
	''' </summary>
	Public Function DeleteInsurances(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Insurances Is Nothing Then Insurances = New Insurances
		
		DeleteInsurances = Insurances.Delete(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeleteInsurances", "Data Engine Misbehaved on DeleteInsurances, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Passes LoanID to the private installments collection's Delete, creating that collection
	''' first if needed.
	''' </summary>
	Public Function DeleteInstallments(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If mcolAmortizations Is Nothing Then mcolAmortizations = New Installments
		
		DeleteInstallments = mcolAmortizations.Delete(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeleteInstallments", "Data Engine Misbehaved on DeleteInstallments, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Passes LoanID to Payments.Delete and returns its result, creating the collection first if
	''' needed.
	''' </summary>
	Public Function DeletePayments(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Payments Is Nothing Then Payments = New Payments
		
		DeletePayments = Payments.Delete(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeletePayments", "Data Engine Misbehaved on DeletePayments, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Passes LoanID to Transactions.Delete and returns its result, creating the collection first
	''' if needed.
	''' </summary>
	Public Function DeleteTransactions(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Transactions Is Nothing Then Transactions = New Transactions
		
		DeleteTransactions = Transactions.Delete(LoanID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeleteTransactions", "Data Engine Misbehaved on DeleteTransactions, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Passes the profile ID, not a loan ID, to Interests.Delete.
	''' </summary>
	Public Function DeleteInterests(Optional ByRef ProfileID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		If Interests Is Nothing Then Interests = New Interests
		
		DeleteInterests = Interests.Delete(ProfileID)
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		Err.Raise(vbObjectError + 10, "Loan.DeleteInterests", "Data Engine Misbehaved on DeleteInterests, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Positions the shared table on the loan and copies that row into the members; Loaded or
	''' NotFound tells listeners the outcome.
	''' </summary>
	Public Function Load(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		' The table is reopened when it is missing or closed; an ADO state of 0 means closed.
		If TableTemp Is Nothing Then Call OpenTable()
		If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call OpenTable()
		
		If LoanID = 0 Then LoanID = mlngLoanID
		
		
		' An empty table returns False without raising NotFound and leaves IsSynchronised and
		' IsDirty unchanged.
		If (TableTemp.BOF And TableTemp.EOF) Then Exit Function
		
		' MoveFirst is needed because Find searches forward from the current row; the 1 asks for a
		' forward search.
		TableTemp.MoveFirst()
		
		TableTemp.Find("LoanId = " & LoanID, , 1)
		' Find leaves the cursor at EOF when no row matches.
		NoMatch = EOF()
		
		If Not NoMatch Then
			
			' After RefreshMembers copies the row, the object matches storage, so it is marked
			' synchronised and clean.
			Call RefreshMembers()
			
			Load = True
			IsSynchronised = True
			IsDirty = False
			
			RaiseEvent Loaded()
			
		Else
			
			RaiseEvent NotFound()
			Load = False
			IsSynchronised = False
		End If
		
ExitPoint:
		Exit Function
		
ErrorTrap:
		' Load reports its errors with offset 8 rather than the 10 used by the other methods.
		Err.Raise(vbObjectError + 8, "Loan.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
	
	''' <summary>
	''' Queries Loans directly through gdbMain, so the result does not depend on TableTemp or its
	''' current row; it also sets NoMatch.
	''' </summary>
	Public Function Exists(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo ErrorTrap
		
		Dim objRecordSet As ADODB.Recordset
		Dim strSQL As String
		
		If LoanID = 0 Then LoanID = mlngLoanID
		
		objRecordSet = gdbMain.Execute("SELECT DISTINCT LoanId FROM Loans WHERE LoanId = " & CStr(LoanID))
		
		' A recordset that is at both BOF and EOF has no rows, so the loan does not exist.
		If (objRecordSet.BOF And objRecordSet.EOF) Then
			NoMatch = True
		Else : NoMatch = False
		End If
		
		Exists = Not NoMatch
		
ExitPoint:
		' Errors are ignored during cleanup, so closing a recordset that Execute never assigned
		' cannot raise a second error.
		On Error Resume Next
		
		objRecordSet.Close()
		objRecordSet = Nothing
		
		Exit Function
		
ErrorTrap:
		' Exists reports its errors with offset 18.
		Err.Raise(vbObjectError + 18, "Loan.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume ExitPoint
	End Function
End Class
