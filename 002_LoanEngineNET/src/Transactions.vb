Option Strict Off
Option Explicit On
Public Class Transactions
	Inherits EngineCollectionBase
	''' <summary>
	''' Appends rather than overwrites, so each call adds a fresh header row followed by one line
	''' per item. A blank or all-space path returns without touching any file. Delimiter is ByRef
	''' and is cut to its first character, so a caller passing ";|" gets ";" back in its own
	''' variable.
	''' </summary>
	Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		If Trim(FilePathName) = "" Then
			Exit Sub
		End If
		
		Delimiter = Left(Delimiter, 1)
		Dim intFile As Short
		' FreeFile supplies a file number not already in use, which is then released by FileClose
		' at the end.
		intFile = FreeFile
		FileOpen(intFile, FilePathName, OpenMode.Append)
		Try
		
		Dim objTransaction As Transaction
		Dim strLine As String
		' The header is built with the already-shortened delimiter so its columns line up with the
		' data rows.
		strLine = GetDumpHeader(Delimiter)
		PrintLine(intFile, strLine)
		For Each objTransaction In List
			strLine = ""
			
			' The field order here must stay in step with GetDumpHeader, or values will sit under
			' the wrong column names.
			strLine = objTransaction.TransactionId
			strLine = strLine & Delimiter & CStr(objTransaction.LoanID)
			strLine = strLine & Delimiter & CStr(objTransaction.CustomerID)
			strLine = strLine & Delimiter & objTransaction.Name
			strLine = strLine & Delimiter & CStr(objTransaction.Period)
			strLine = strLine & Delimiter & CStr(objTransaction.Amount)
			strLine = strLine & Delimiter & CStr(objTransaction.InterestRate)
			strLine = strLine & Delimiter & CStr(objTransaction.TransactionType)
			strLine = strLine & Delimiter & CStr(objTransaction.TransactionInterest)
			' CStr formats numbers and dates with the current culture settings.
			strLine = strLine & Delimiter & CStr(objTransaction.DateStamp)
			PrintLine(intFile, strLine)
		Next
		
		Finally
		FileClose(intFile)
		End Try
	End Sub
	
	
	''' <summary>
	''' Builds the ten column names in the same order Dump writes them. Unlike Dump, it uses the
	''' delimiter exactly as given, without shortening it.
	''' </summary>
	Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		Dim strLine As String
		strLine = "TransactionId"
		strLine = strLine & Delimiter & "LoanID"
		strLine = strLine & Delimiter & "CustomerID"
		strLine = strLine & Delimiter & "Name"
		strLine = strLine & Delimiter & "Period"
		strLine = strLine & Delimiter & "Amount"
		strLine = strLine & Delimiter & "InterestRate"
		strLine = strLine & Delimiter & "TransactionType"
		strLine = strLine & Delimiter & "TransactionInterest"
		strLine = strLine & Delimiter & "DateStamp"
		GetDumpHeader = strLine
	End Function

	''' <summary>
	''' An empty strSQL opens the whole table instead of running a query. A lngLimit of 0 loads
	''' every row. The list is cleared first, so afterwards it holds only this load's rows.
	''' </summary>
	Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		
		On Error GoTo PROC_ERR
		
		Dim objTransaction As New Transaction
		Dim objNewTransaction As Transaction
		Dim bLimit As Boolean
		
		'   Clean up any existing list
		Me.Clear()
		
		'   Pass SQL statement to Transaction
		If strSQL <> "" Then
			objTransaction.SQL = strSQL
		Else
			objTransaction.OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		If lngLimit <> 0 Then bLimit = True
		
		Dim lngCount As Integer
		lngCount = 0
		
		With objTransaction
			' BOF and EOF are both true only when the result has no rows, so the list is left
			' empty.
			If .BOF And .EOF Then
				'Done
			Else
				.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
				Do While Not .EOF
					objNewTransaction = New Transaction()
					objNewTransaction = .CopyObject()
					'   Make the item key only after the copy
					'   because we are getting the PK from the
					'   table.
					objNewTransaction.ItemKey = GetGUID()
					Me.Add(objNewTransaction, objNewTransaction.ItemKey)
					.MoveNext(IDBServer.PropertyRefresh.Refresh_All)
					lngCount = lngCount + 1
					If bLimit Then
						' The count is raised after each add. With a limit of 2, the second add
						' makes the count 2, which stops the loop. A negative limit stops the loop
						' after the first row.
						If lngCount >= lngLimit Then Exit Do
					End If
				Loop
			End If
		End With
		
PROC_EXIT:
		Exit Sub
		
PROC_ERR:
		' Any failure is raised again as vbObjectError + 10, with the original number and
		' description folded into the message.
		Err.Raise(vbObjectError + 10, "Transactions.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Sub

	''' <summary>
	''' Loads one loan's rows in ascending Period order. Returns True only when at least one row was
	''' added, so an empty result or a failure leaves it False.
	''' </summary>
	Function LoadTransactions(ByRef LoanID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean
		
		On Error GoTo PROC_ERR
		
		Dim objTransaction As New Transaction
		Dim objNewTransaction As Transaction
		Dim bLimit As Boolean
		
		'   Clean up any existing list
		Me.Clear()
		
		objTransaction.SQL = "SELECT * FROM Transactions WHERE LoanID = " & LoanID & " ORDER By Period ASC;"
		
		If lngLimit <> 0 Then bLimit = True
		
		Dim lngCount As Integer
		lngCount = 0
		
		With objTransaction
			If .BOF And .EOF Then
				'Done
			Else
				.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
				Do While Not .EOF
					objNewTransaction = New Transaction()
					objNewTransaction = .CopyObject()
					'   Make the item key only after the copy
					'   because we are getting the PK from the
					'   table.
					objNewTransaction.ItemKey = GetGUID()
					Me.Add(objNewTransaction, objNewTransaction.ItemKey)
					.MoveNext(IDBServer.PropertyRefresh.Refresh_All)
					lngCount = lngCount + 1
					If bLimit Then
						If lngCount >= lngLimit Then Exit Do
					End If
				Loop
				If lngCount > 0 Then
					LoadTransactions = True
				End If
			End If
		End With
		
PROC_EXIT:
		Exit Function
		
PROC_ERR:
		Err.Raise(vbObjectError + 10, "Transactions.LoadTransactions", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
	''' <summary>
	''' A nonzero LoanID overwrites the LoanID of every item in the list itself before each item's
	''' copy is updated. With 0, each item keeps its own LoanID.
	''' </summary>
	Sub Save(Optional ByRef LoanID As Integer = 0)
		
		On Error GoTo PROC_ERR
		
		Dim objTransaction As Transaction
		Dim objNewTransaction As New Transaction
		
		For Each objTransaction In List
			If LoanID <> 0 Then objTransaction.LoanID = LoanID
			objNewTransaction = objTransaction.CopyObject()
			objNewTransaction.Update()
		Next objTransaction
		
PROC_EXIT:
		Exit Sub
		
PROC_ERR:
		Err.Raise(vbObjectError + 10, "Transactions.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Sub
	
	Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo PROC_ERR
		
		Dim lngRows As Integer
		
		' lngRows receives the count of affected rows. The default LoanID of 0 targets rows whose
		' LoanID is 0.
		gdbMain.Execute("DELETE FROM Transactions WHERE LoanID = " & LoanID, lngRows, -1)
		
		' Returns True only when at least one row was removed.
		If lngRows > 0 Then
			Delete = True
		End If
		
PROC_EXIT:
		Exit Function
		
PROC_ERR:
		Err.Raise(vbObjectError + 10, "Transactions.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
		Resume PROC_EXIT
	End Function
	
End Class
