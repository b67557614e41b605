Imports ADODB

Partial Public Class Loan
	Inherits EngineDataClassBase

	'   Data Members

	''' <summary>
	''' Copies the row TableTemp is on into the fields, then marks the object synchronised so
	''' SaveChanges will accept a write; with QuickRefresh True only the IDs, names, amounts,
	''' periods, loan date and number-format columns are read, and every other field keeps whatever
	''' value it held before.
	''' </summary>
	Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)

		On Error GoTo ErrHandler

		' An empty recordset or a cursor off any row leaves all fields untouched, leaves
		' IsSynchronised as it was and raises no Refresh event.
		If TableTemp.BOF Or TableTemp.EOF Then Exit Sub

		With TableTemp

			'   Populate Data into Member Variables
			mlngLoanID = GetField(.Fields("LoanID"), DataTypeEnum.adInteger)
			mlngBranchID = GetField(.Fields("BranchID"), DataTypeEnum.adInteger)
			mlngCustomerID = GetField(.Fields("CustomerID"), DataTypeEnum.adInteger)
			mlngStatusID = GetField(.Fields("StatusID"), DataTypeEnum.adInteger)
			mstrName = GetField(.Fields("Name"), DataTypeEnum.adBSTR)
			mstrReference = GetField(.Fields("Reference"), DataTypeEnum.adBSTR)
			mcurAmount = GetField(.Fields("Amount"), DataTypeEnum.adDecimal)
			mcurDeposit = GetField(.Fields("Deposit"), DataTypeEnum.adDecimal)
			mcurAdvance = GetField(.Fields("Advance"), DataTypeEnum.adDecimal)
			mcurInterestCharges = GetField(.Fields("InterestCharges"), DataTypeEnum.adDecimal)
			mcurAmortizationInterest = GetField(.Fields("AmortizationInterest"), DataTypeEnum.adDecimal)
			' Periods is read as a small integer and widened into the Integer field.
			mlngPeriods = GetField(.Fields("Periods"), DataTypeEnum.adSmallInt)
			mdteLoanDate = GetField(.Fields("LoanDate"), DataTypeEnum.adDate)
			mblnShowCurrencySymbol = GetField(.Fields("ShowCurrencySymbol"), DataTypeEnum.adBoolean)
			mintDecimalPlaces = GetField(.Fields("DecimalPlaces"), DataTypeEnum.adSmallInt)
			mstrDecimalSymbol = GetField(.Fields("DecimalSymbol"), DataTypeEnum.adBSTR)
			mstrCurrencySymbol = GetField(.Fields("CurrencySymbol"), DataTypeEnum.adBSTR)
			mstrZeroListSpecifier = GetField(.Fields("ZeroListSpecifier"), DataTypeEnum.adBSTR)

			' Everything from here down is the slower, full part of the refresh that a quick
			' refresh skips.
			If Not QuickRefresh Then

				' Enum columns are stored as small integers and assigned straight into the
				' enum-typed fields.
				menuCollection = GetField(.Fields("Collection"), DataTypeEnum.adSmallInt)
				mintCollectionDays = GetField(.Fields("CollectionDays"), DataTypeEnum.adSmallInt)
				mlngUpFrontInstallments = GetField(.Fields("UpFrontInstallments"), DataTypeEnum.adInteger)
				mcurUpFrontTotal = GetField(.Fields("UpFrontTotal"), DataTypeEnum.adDecimal)
				mblnBalloon = GetField(.Fields("Balloon"), DataTypeEnum.adBoolean)
				mlngBalloonPeriod = GetField(.Fields("BalloonPeriod"), DataTypeEnum.adInteger)
				mcurBalloonAmount = GetField(.Fields("BalloonAmount"), DataTypeEnum.adDecimal)
				mcurResidual = GetField(.Fields("Residual"), DataTypeEnum.adDecimal)
				mdteFirstInstallmentDate = GetField(.Fields("FirstInstallmentDate"), DataTypeEnum.adDate)
				mdteFinalInstallmentDate = GetField(.Fields("FinalInstallmentDate"), DataTypeEnum.adDate)
				mcurFinalInstallment = GetField(.Fields("FinalInstallment"), DataTypeEnum.adDecimal)
				mblnInterestOnly = GetField(.Fields("InterestOnly"), DataTypeEnum.adBoolean)
				mdblInterestRate = GetField(.Fields("InterestRate"), DataTypeEnum.adDouble)
				mdblFinalInstallmentInterestRate = GetField(.Fields("FinalInstallmentInterestRate"), DataTypeEnum.adDouble)
				menuFinalInstallmentInterestMode = GetField(.Fields("FinalInstallmentInterestMode"), DataTypeEnum.adSmallInt)
				menuInterestMethod = GetField(.Fields("InterestMethod"), DataTypeEnum.adSmallInt)
				menuInterestFrom = GetField(.Fields("InterestFrom"), DataTypeEnum.adSmallInt)
				menuInstallmentDue = GetField(.Fields("InstallmentDue"), DataTypeEnum.adSmallInt)
				menuInstallmentRounding = GetField(.Fields("InstallmentRounding"), DataTypeEnum.adSmallInt)
				mintAPRRounding = GetField(.Fields("APRRounding"), DataTypeEnum.adSmallInt)
				menuYearType = GetField(.Fields("YearType"), DataTypeEnum.adSmallInt)
				mlngInterestProfileID = GetField(.Fields("InterestProfileID"), DataTypeEnum.adInteger)
				mblnCompleted = GetField(.Fields("Completed"), DataTypeEnum.adBoolean)
				mdteLateDate = GetField(.Fields("LateDate"), DataTypeEnum.adDate)
				mstrCreator = GetField(.Fields("Creator"), DataTypeEnum.adBSTR)
				mstrAmendor = GetField(.Fields("Amendor"), DataTypeEnum.adBSTR)
				mdteCreateDate = GetField(.Fields("CreateDate"), DataTypeEnum.adDate)
				mdteAmendDate = GetField(.Fields("AmendDate"), DataTypeEnum.adDate)
				mblnRecycled = GetField(.Fields("Recycled"), DataTypeEnum.adBoolean)
				mdteRecycledDate = GetField(.Fields("RecycledDate"), DataTypeEnum.adDate)
				mstrRecycledBy = GetField(.Fields("RecycledBy"), DataTypeEnum.adBSTR)
				mstrNotes = GetField(.Fields("Notes"), DataTypeEnum.adBSTR)

			End If

		End With

		'   Data members are in sync with database !
		IsSynchronised = True
		' Reached only when every read succeeded, or when failures were being ignored by the
		' handler below.
		RaiseEvent Refresh()

Done:
		Exit Sub

ErrHandler:

		' With sync errors ignored, execution goes on at the next field read, so a bad or missing
		' column leaves just that field stale and the method still marks the object synchronised
		' and raises Refresh.
		If gblnIgnoreSyncErrors Then Resume Next

		' Otherwise the error goes to the caller as vbObjectError + 13, with the original number
		' and description in the message.
		Err.Raise(vbObjectError + 13, "Loan.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Sub

	''' <summary>
	''' Saves the loan by adding it when IsNew is set, or otherwise rewriting its existing row; the
	''' result is True when the row was added or found and rewritten.
	''' </summary>
	Public Function Update()

		Dim blnUpdated As Boolean

		On Error GoTo ErrHandler

		' Both paths need an open recordset, so it is opened with no current record if it is
		' missing or closed.
		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		If TableTemp.State = ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		'   One or Other, can't have both !
		If IsNew Then
			' AddNew returns the new LoanID, and converting it to Boolean gives True for any
			' nonzero ID, for example 42 becomes True.
			blnUpdated = AddNew
		Else
			' Forcing IsSynchronised stops SaveChanges from refusing with NotSaved, and
			' ForceUpdate makes it relocate the row by mlngLoanID instead of trusting the current
			' position.
			IsSynchronised = True
			SaveChanges(True)
			blnUpdated = Not NoMatch
		End If

		Update = blnUpdated
		Exit Function

ErrHandler:

		Err.Raise(vbObjectError + 10, "Loan.Update", "Data Engine Misbehaved on Update, " & "Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume

	End Function

	''' <summary>
	''' Deletes one loan through SQL on the connection; a LoanID of 0 means this object's own loan,
	''' and because the argument is ByRef a caller's variable passed as 0 comes back holding that
	''' ID.
	''' </summary>
	Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean

		'	Does a SQL Delete.

		Dim lngCount As Integer

		On Error GoTo ErrHandler

		Delete = False

		If LoanID = 0 Then
			LoanID = mlngLoanID
		End If

		' lngCount receives the number of rows the statement removed.
		gdbMain.Execute("DELETE FROM Loans WHERE LoanId = " & LoanID, lngCount)

		If Not TableTemp Is Nothing Then
			' Requerying an open recordset drops the deleted row from it and resets its position.
			If TableTemp.State = ObjectStateEnum.adStateOpen Then TableTemp.Requery()
		End If

		' Only exactly one removed row counts as success; an ID matching nothing returns False and
		' raises no Deleted event.
		If lngCount = 1 Then
			Delete = True
			RaiseEvent Deleted()
		End If

Done:

		Exit Function

ErrHandler:

		Err.Raise(vbObjectError + 10, "Loan.Delete", "Data Engine Misbehaved on Delete, " & "Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Function

	''' <summary>
	''' Removes every loan row, recycled or not, and returns True if at least one row went; no
	''' Deleted event is raised.
	''' </summary>
	Public Function DeleteAll() As Boolean

		Dim lngCount As Integer

		On Error GoTo ErrHandler

		DeleteAll = False

		gdbMain.Execute("DELETE FROM Loans", lngCount)

		If Not TableTemp Is Nothing Then
			If TableTemp.State = ObjectStateEnum.adStateOpen Then TableTemp.Requery()
		End If

		If lngCount > 0 Then
			DeleteAll = True
		End If

Done:

		Exit Function

ErrHandler:

		Err.Raise(vbObjectError + 10, "Loan.DeleteAll", "Data Engine Misbehaved on DeleteAll, " & "Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Function

	''' <summary>
	''' Permanently removes the loans that were soft-deleted by setting their Recycled flag.
	''' </summary>
	Public Function DeleteRecycled() As Boolean

		Dim lngCount As Integer

		On Error GoTo ErrHandler

		DeleteRecycled = False

		' Under Jet the flag is compared with CInt(True), which is -1; other providers compare it
		' with 1.
		If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
			gdbMain.Execute("DELETE FROM Loans WHERE Recycled = " & CInt(True), lngCount)
		Else
			gdbMain.Execute("DELETE FROM Loans WHERE Recycled = " & CByte(1), lngCount)
		End If

		If Not TableTemp Is Nothing Then
			If TableTemp.State = ObjectStateEnum.adStateOpen Then TableTemp.Requery()
		End If

		If lngCount > 0 Then
			DeleteRecycled = True
		End If

Done:

		Exit Function

ErrHandler:

		Err.Raise(vbObjectError + 10, "Loan.DeleteRecycled", "Data Engine Misbehaved on DeleteRecycled, " & "Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Function

	''' <summary>
	''' Deletes through the recordset rather than by SQL; LoanID 0 again means this object's own
	''' loan and is written back to a ByRef caller variable.
	''' </summary>
	Public Function Kill(Optional ByRef LoanID As Integer = 0) As Boolean

		'	Does a client-side delete.

		On Error GoTo ErrHandler

		Kill = False

		' Opening here leaves no current record, so the search below must position the cursor
		' itself.
		If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		If TableTemp.State = ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

		If LoanID = 0 Then
			LoanID = mlngLoanID '   Property Value
		End If

		' An empty recordset has nothing to delete, so the result stays False.
		If TableTemp.BOF And TableTemp.EOF Then Exit Function

		' ADO Find searches forward from the current row, so MoveFirst is needed first; when
		' nothing matches, the cursor ends at EOF.
		TableTemp.MoveFirst() : TableTemp.Find("LoanId = " & LoanID)
		' On this single-line If, the delete, the True result and the Deleted event all run only
		' when the search landed on a row.
		If Not EOF() Then TableTemp.Delete() : Kill = True : RaiseEvent Deleted()

Done:

		Exit Function

ErrHandler:

		Err.Raise(vbObjectError + 10, "Loan.Kill", "Data Engine Misbehaved on Kill, " & "Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Function

	''' <summary>
	''' Appends a row, fills it from the fields and commits it, then reads back the LoanID the
	''' database generated and both stores and returns it.
	''' </summary>
	Function AddNew() As Integer

		'   Add a new record Return its ID
		'   Which will also now be in the mlngLoanID variable !

		On Error GoTo ErrHandler

		If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		If TableTemp.State = ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

		' SaveMembers must run between AddNew and Update so that the new row is committed with the
		' loan's values.
		TableTemp.AddNew()
		SaveMembers()   '   Save Databound Members.
		TableTemp.Update()

		'   Obtain the autogenerated AutoNumber
		mlngLoanID = GetField(TableTemp.Fields("LoanID"), DataTypeEnum.adInteger)

		AddNew = mlngLoanID

		' With IsDirty cleared, a later SaveChanges without ForceUpdate writes nothing until a
		' field changes again.
		IsDirty = False   '   All Saved

		RaiseEvent Saved()
		RaiseEvent Added()

Done:
		Exit Function

ErrHandler:

		Err.Raise(vbObjectError + 3, "Loan.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Function

	''' <summary>
	''' Writes the fields into the recordset row, either into the current row or, with ForceUpdate,
	''' into the row found by mlngLoanID.
	''' </summary>
	Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)

		On Error GoTo ErrHandler

		If TableTemp Is Nothing Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		If TableTemp.State = ObjectStateEnum.adStateClosed Then
			OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If

		' A loan that was never refreshed or forced into sync is refused, and the NotSaved event
		' tells listeners nothing was written.
		If Not IsSynchronised Then
			RaiseEvent NotSaved()
			Exit Sub
		End If

		' When the object is neither dirty nor forced, the call does nothing and raises no event.
		If IsDirty Or ForceUpdate Then

			' Without ForceUpdate the write goes to whichever row the cursor is on, so the caller
			' must have left it on this loan.
			If ForceUpdate Then
				TableTemp.MoveFirst()
				TableTemp.Find("LoanId = " & mlngLoanID)
			End If

			' When the row is not found, nothing is saved, IsDirty stays set and no Saved event is
			' raised.
			NoMatch = EOF()

			If Not NoMatch Then
				SaveMembers()
				TableTemp.Update()
				IsDirty = False
				RaiseEvent Saved()
			End If

		End If

Done:
		Exit Sub

ErrHandler:

		Err.Raise(vbObjectError + 4, "Loan.SaveChanges", "Data Engine Misbehaved on SaveChanges, " & "Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)

		Resume Done

	End Sub

End Class
