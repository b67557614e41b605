Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Public Class Loan
	Inherits EngineDataClassBase

#Region "Save Members"
    ''' <summary>
    ''' Writes the loan's in-memory terms, dates, rates and audit fields into the shared TableTemp
    ''' recordset, takes and releases row locks with direct UPDATE statements on Loans, and lists
    ''' active or recycled loans. Every SQL statement branches on gstrProvider: Jet stores a true
    ''' Yes/No value as -1, while other providers get a byte 1. The lock methods requery TableTemp
    ''' after each UPDATE so the loaded rows show the new lock columns, and they mirror the change
    ''' in the registry only when the row count confirms it. SelectAll and SelectRecycled build
    ''' their statement from mlngBranchID, so that field must be set before either is called.
    ''' </summary>
    Private Sub SaveMembers()

        ' If gblnIgnoreSyncErrors is set, Resume Next skips any field that fails and carries on,
        ' so the method still sets IsSynchronised; otherwise the error is
        ' re-raised as vbObjectError + 19.
        On Error GoTo Err_Handler

        Dim rsTemp As ADODB.Recordset
        ' rsTemp holds a reference to the TableTemp recordset, so each PutField below writes into
        ' the class's own recordset; setting rsTemp to Nothing afterwards only drops this local
        ' reference.
        rsTemp = TableTemp

        ' Field names must match the Loans columns exactly. This method calls no Update on the
        ' recordset.
        ADOMOD.PutField(rsTemp.Fields("BranchID"), mlngBranchID, 0)
        ADOMOD.PutField(rsTemp.Fields("CustomerID"), mlngCustomerID, 0)
        ADOMOD.PutField(rsTemp.Fields("StatusID"), mlngStatusID, 0)
        ADOMOD.PutField(rsTemp.Fields("Name"), mstrName, 0)
        ADOMOD.PutField(rsTemp.Fields("Reference"), mstrReference, 0)
        ADOMOD.PutField(rsTemp.Fields("Collection"), menuCollection, 0)
        ADOMOD.PutField(rsTemp.Fields("CollectionDays"), mintCollectionDays, 0)
        ADOMOD.PutField(rsTemp.Fields("LoanDate"), mdteLoanDate, 0)
        ADOMOD.PutField(rsTemp.Fields("FirstInstallmentDate"), mdteFirstInstallmentDate, 0)
        ADOMOD.PutField(rsTemp.Fields("FinalInstallmentDate"), mdteFinalInstallmentDate, 0)
        ADOMOD.PutField(rsTemp.Fields("FinalInstallment"), mcurFinalInstallment, 0)
        ADOMOD.PutField(rsTemp.Fields("Amount"), mcurAmount, 0)
        ADOMOD.PutField(rsTemp.Fields("Deposit"), mcurDeposit, 0)
        ADOMOD.PutField(rsTemp.Fields("UpFrontInstallments"), mlngUpFrontInstallments, 0)
        ADOMOD.PutField(rsTemp.Fields("UpFrontTotal"), mcurUpFrontTotal, 0)
        ADOMOD.PutField(rsTemp.Fields("Balloon"), mblnBalloon, 0)
        ADOMOD.PutField(rsTemp.Fields("BalloonPeriod"), mlngBalloonPeriod, 0)
        ADOMOD.PutField(rsTemp.Fields("BalloonAmount"), mcurBalloonAmount, 0)
        ADOMOD.PutField(rsTemp.Fields("Residual"), mcurResidual, 0)
        ADOMOD.PutField(rsTemp.Fields("InterestOnly"), mblnInterestOnly, 0)
        ADOMOD.PutField(rsTemp.Fields("InterestRate"), mdblInterestRate, 0)
        ADOMOD.PutField(rsTemp.Fields("FinalInstallmentInterestRate"), mdblFinalInstallmentInterestRate, 0)
        ADOMOD.PutField(rsTemp.Fields("FinalInstallmentInterestMode"), menuFinalInstallmentInterestMode, 0)
        ADOMOD.PutField(rsTemp.Fields("InterestMethod"), menuInterestMethod, 0)
        ADOMOD.PutField(rsTemp.Fields("InterestFrom"), menuInterestFrom, 0)
        ADOMOD.PutField(rsTemp.Fields("AmortizationInterest"), mcurAmortizationInterest, 0)
        ADOMOD.PutField(rsTemp.Fields("InterestCharges"), mcurInterestCharges, 0)
        ADOMOD.PutField(rsTemp.Fields("InstallmentDue"), menuInstallmentDue, 0)
        ADOMOD.PutField(rsTemp.Fields("Advance"), mcurAdvance, 0)
        ADOMOD.PutField(rsTemp.Fields("Periods"), mlngPeriods, 0)
        ADOMOD.PutField(rsTemp.Fields("InstallmentRounding"), menuInstallmentRounding, 0)
        ADOMOD.PutField(rsTemp.Fields("APRRounding"), mintAPRRounding, 0)
        ADOMOD.PutField(rsTemp.Fields("ShowCurrencySymbol"), mblnShowCurrencySymbol, 0)
        ADOMOD.PutField(rsTemp.Fields("DecimalPlaces"), mintDecimalPlaces, 0)
        ADOMOD.PutField(rsTemp.Fields("DecimalSymbol"), mstrDecimalSymbol, 0)
        ADOMOD.PutField(rsTemp.Fields("CurrencySymbol"), mstrCurrencySymbol, 0)
        ADOMOD.PutField(rsTemp.Fields("ZeroListSpecifier"), mstrZeroListSpecifier, 0)
        ADOMOD.PutField(rsTemp.Fields("YearType"), menuYearType, 0)
        ADOMOD.PutField(rsTemp.Fields("InterestProfileID"), mlngInterestProfileID, 0)
        ADOMOD.PutField(rsTemp.Fields("Completed"), mblnCompleted, 0)
        ADOMOD.PutField(rsTemp.Fields("LateDate"), mdteLateDate, 0)
        ADOMOD.PutField(rsTemp.Fields("Creator"), mstrCreator, 0)
        ADOMOD.PutField(rsTemp.Fields("Amendor"), mstrAmendor, 0)
        ADOMOD.PutField(rsTemp.Fields("CreateDate"), mdteCreateDate, 0)
        ADOMOD.PutField(rsTemp.Fields("AmendDate"), mdteAmendDate, 0)
        ADOMOD.PutField(rsTemp.Fields("Recycled"), mblnRecycled, 0)
        ADOMOD.PutField(rsTemp.Fields("RecycledDate"), mdteRecycledDate, 0)
        ADOMOD.PutField(rsTemp.Fields("RecycledBy"), mstrRecycledBy, 0)
        ADOMOD.PutField(rsTemp.Fields("Notes"), mstrNotes, 0)

        rsTemp = Nothing

        ' IsSynchronised is set only after every field has been written, or
        ' skipped under gblnIgnoreSyncErrors.
        IsSynchronised = True

Exit_Handler:

        Exit Sub

Err_Handler:

        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "Loan.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler

    End Sub

#End Region

#Region "Record Locking"

    ''' <summary>
    ''' Reads the lock columns straight from the database rather than from TableTemp, so it sees
    ''' locks other users took after the data was loaded. LoanID is ByRef: passing a variable that
    ''' holds 0 writes mlngLoanID back into the caller's variable.
    ''' </summary>
    Public Function IsRecordLocked(Optional ByRef LoanID As Integer = 0) As Boolean

        On Error GoTo Err_Handler

        Dim rsTemp As ADODB.Recordset
        Dim strSQL As String

        If LoanID = 0 Then
            LoanID = mlngLoanID
        End If

        ' LoanID is an Integer, so concatenating it into the statement yields only digits.
        strSQL = "SELECT DISTINCT LoanId, LockedRecord" & ", LockedBy, LockedOn, LockedAt FROM Loans WHERE LoanId = " & CStr(LoanID)

        rsTemp = gdbMain.Execute(strSQL)

        ' An empty result, meaning no loan with that ID, counts as unlocked.
        If (rsTemp.BOF And rsTemp.EOF) Then
            mblnLockedRecord = False
        Else
            mblnLockedRecord = ADOMOD.GetField(rsTemp.Fields("LockedRecord"), ADODB.DataTypeEnum.adBoolean)
            mstrLockedBy = ADOMOD.GetField(rsTemp.Fields("LockedBy"), ADODB.DataTypeEnum.adBSTR)
            mstrLockedOn = ADOMOD.GetField(rsTemp.Fields("LockedOn"), ADODB.DataTypeEnum.adBSTR)
            mdteLockedAt = ADOMOD.GetField(rsTemp.Fields("LockedAt"), ADODB.DataTypeEnum.adDate)
        End If

        ' When the row is not locked, the lock details are cleared in memory even if the table
        ' still holds stale LockedBy, LockedOn and LockedAt values. LockedAt becomes the OLE zero
        ' date, 30 December 1899.
        If mblnLockedRecord Then
            IsRecordLocked = True
        Else
            IsRecordLocked = False
            mstrLockedBy = ""
            mstrLockedOn = ""
            mdteLockedAt = Date.FromOADate(0)
        End If

Exit_Handler:

        ' Cleanup runs under Resume Next, so Close and Dispose on a recordset that was never
        ' assigned (for example, when Execute failed) cannot raise a second error.
        On Error Resume Next
        rsTemp.Close()
        CObj(rsTemp).Dispose()

        Exit Function

Err_Handler:

        Err.Raise(vbObjectError + 18, "Loan.IsRecordLocked", "Data Engine Misbehaved on IsRecordLocked, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler

    End Function

    ''' <summary>
    ''' Returns True only when the UPDATE changed exactly one row; otherwise the default False is
    ''' returned. The UPDATE has no condition on LockedRecord, so it succeeds on a row that is
    ''' already locked and replaces the holder's details, which leaves IsRecordLocked as the place
    ''' to check first.
    ''' </summary>
    Public Function LockRecord(Optional ByRef LoanID As Integer = 0) As Boolean

        On Error GoTo Err_Handler

        Dim lngRecords As Integer
        Dim strComputer As String
        Dim strIP As String

        strComputer = GetMachineName()
        strIP = GetIPAddress(strComputer)
        ' Only the first line of the address text is kept, and both branches do the same. For text
        ' "A" & vbNewLine & "B" the result is "A"; empty text stays empty.
        If UBound(Split(strIP, vbNewLine)) > 0 Then strIP = Split(strIP, vbNewLine)(0) Else strIP = Split(strIP, vbNewLine)(0)

        If LoanID = 0 Then LoanID = mlngLoanID

        ' Single quotes in the user, machine and address are doubled so they stay inside the SQL
        ' literals. LockedOn is stored as the machine name followed by the address in square
        ' brackets. Jet gets -1 and Now(); other providers get 1 and CURRENT_TIMESTAMP.
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Loans SET LockedRecord = " & CStr(-1) & ", LockedBy = '" & Replace(GetAuthenticatedUser(), "'", "''") & "', LockedOn = '" & Replace(strComputer, "'", "''") & " [" & Replace(strIP, "'", "''") & "]" & "', LockedAt = Now() WHERE LoanId = " & CStr(LoanID), lngRecords)
        Else
            gdbMain.Execute("UPDATE Loans SET LockedRecord = " & CStr(CByte(1)) & ", LockedBy = '" & Replace(GetAuthenticatedUser(), "'", "''") & "', LockedOn = '" & Replace(strComputer, "'", "''") & " [" & Replace(strIP, "'", "''") & "]" & "', LockedAt = CURRENT_TIMESTAMP WHERE LoanId = " & CStr(LoanID), lngRecords)
        End If

        ' Requerying keeps the recordset used by SaveMembers and the Select methods in step with
        ' the new lock columns.
        If Not TableTemp Is Nothing Then TableTemp.Requery()

        ' The registry entry is written only when exactly one row changed. An unknown LoanID
        ' changes 0 rows, so the method returns False and the registry is untouched.
        If lngRecords = 1 Then
            WriteRecordLockToRegistry(cstTableName, LoanID)
            LockRecord = True
        End If

Exit_Handler:

        Exit Function

Err_Handler:

        Err.Raise(vbObjectError + 18, "Loan.LockRecord", "Data Engine Misbehaved on LockRecord, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler

    End Function
    ''' <summary>
    ''' Clears only the LockedRecord flag and leaves LockedBy, LockedOn and LockedAt in the table.
    ''' It does not check which user holds the lock. ByRef LoanID behaves as in LockRecord.
    ''' </summary>
    Public Function UnLockRecord(Optional ByRef LoanID As Integer = 0) As Boolean

        On Error GoTo Err_Handler

        Dim lngRecords As Integer

        If LoanID = 0 Then LoanID = mlngLoanID

        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Loans SET LockedRecord = " & CStr(0) & " WHERE LoanId = " & CStr(LoanID), lngRecords)
        Else
            gdbMain.Execute("UPDATE Loans SET LockedRecord = " & CStr(CByte(0)) & " WHERE LoanId = " & CStr(LoanID), lngRecords)
        End If

        If Not TableTemp Is Nothing Then TableTemp.Requery()

        ' As in LockRecord, the registry entry is released only when exactly one row changed.
        If lngRecords = 1 Then
            ReleaseRecordLockFromRegistry(cstTableName, LoanID)
            UnLockRecord = True
        End If

Exit_Handler:

        Exit Function

Err_Handler:

        Err.Raise(vbObjectError + 18, "Loan.UnLockRecord", "Data Engine Misbehaved on UnLockRecord, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler

    End Function
    ''' <summary>
    ''' Clears every locked loan in the table, whoever holds it. The Jet branch matches -1 and the
    ''' other branch matches 1, the same true values that LockRecord writes.
    ''' </summary>
    Public Function UnLockAllRecords() As Boolean

        On Error GoTo Err_Handler

        Dim lngRecords As Integer

        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Loans SET LockedRecord = " & CStr(0) & " WHERE LockedRecord = " & CStr(-1), lngRecords)
        Else
            gdbMain.Execute("UPDATE Loans SET LockedRecord = " & CStr(CByte(0)) & " WHERE LockedRecord = " & CStr(CByte(1)), lngRecords)
        End If

        If Not TableTemp Is Nothing Then TableTemp.Requery()

        ' All registry locks are deleted only when at least one row was unlocked. If no loans were
        ' locked, the method returns False and the registry keeps its entries.
        If lngRecords > 0 Then
            DeleteAllRecordLocksFromRegistry()
            UnLockAllRecords = True
        End If

Exit_Handler:

        Exit Function

Err_Handler:

        Err.Raise(vbObjectError + 18, "Loan.UnLockAllRecords", "Data Engine Misbehaved on UnLockAllRecords, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler

    End Function

#End Region

#Region "Select"
    ''' <summary>
    ''' Lists loans that are not recycled, highest LoanID first. mlngBranchID 0 means every branch;
    ''' a value such as 3 adds "AND BranchID = 3" to the statement.
    ''' </summary>
    Public Function SelectAll() As Boolean

        On Error GoTo Err_Handler

        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(0) & " ORDER BY LoanID DESC;"
            Else
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(0) & " AND BranchID = " & CStr(mlngBranchID) & " ORDER BY LoanID DESC;"
            End If
        Else
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(CByte(0)) & " ORDER BY LoanID DESC;"
            Else
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(CByte(0)) & " AND BranchID = " & CStr(mlngBranchID) & " ORDER BY LoanID DESC;"
            End If
        End If

        ' Me.EOF is read right after SQL is assigned, so the statement's rows are what it tests.
        ' When rows exist, MoveFirst with Refresh_All is called on the first one, and the function
        ' returns True only when at least one row matched.
        NoMatch = Me.EOF()
        If Not NoMatch Then Me.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        SelectAll = Not NoMatch

Exit_Handler:

        Exit Function

Err_Handler:

        Err.Raise(vbObjectError + 10, "Loan.SelectAll", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler


    End Function

    ''' <summary>
    ''' Mirrors SelectAll but matches the recycled loans, using the provider's true value: -1 for
    ''' Jet, 1 otherwise.
    ''' </summary>
    Public Function SelectRecycled() As Boolean

        On Error GoTo Err_Handler

        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(-1) & " ORDER BY LoanID DESC;"
            Else
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(-1) & " AND BranchID = " & CStr(mlngBranchID) & " ORDER BY LoanID DESC;"
            End If
        Else
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(CByte(1)) & " ORDER BY LoanID DESC;"
            Else
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(CByte(1)) & " AND BranchID = " & CStr(mlngBranchID) & " ORDER BY LoanID DESC;"
            End If
        End If

        ' As in SelectAll: no rows sets NoMatch and returns False without moving; otherwise the
        ' first recycled loan is selected.
        NoMatch = Me.EOF()
        If Not NoMatch Then Me.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
        SelectRecycled = Not NoMatch

Exit_Handler:

        Exit Function

Err_Handler:

        Err.Raise(vbObjectError + 10, "Loan.SelectRecycled", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) + "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Handler

    End Function
#End Region

End Class
