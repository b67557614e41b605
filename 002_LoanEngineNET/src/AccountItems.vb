Option Strict Off
Option Explicit On

Public Class AccountItems
	Inherits EngineCollectionBase
	
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		
		Dim ccItem As AccountItem
		Dim strDump As String
		Dim intFileNumber As Short
		
		'You can only have a single character delimiter (needless to say)
		If Trim(FilePathName) = "" Then
			' A blank or whitespace-only path returns here, before any file is opened, so nothing
			' is written.
			Exit Sub
		End If
		
		' Delimiter is ByRef, so the caller's own variable is also cut to its first character; for
		' example "||" becomes "|", and an empty delimiter stays empty, which makes the fields run
		' together.
		Delimiter = Left(Delimiter, 1)
		
		' FreeFile returns a file number not already in use, so this dump does not clash with
		' other files the program has open.
		intFileNumber = FreeFile
		' The file is opened for Append, so calling Dump twice on the same path leaves two header
		' lines in it, each followed by its own rows.
		FileOpen(intFileNumber, FilePathName, OpenMode.Append)
		Try
		
		' The header is built with the already-truncated delimiter, so the header and the data
		' lines split into columns the same way.
		strDump = GetDumpHeader(Delimiter)
		PrintLine(intFileNumber, strDump)
		
		For	Each ccItem In List
			With ccItem
				strDump = ""
				' Columns go ItemID, AccountID, LoanID, CustomerID, which is the order
				' GetDumpHeader writes; a column added or moved here must be changed there too.
				strDump = .ItemID
				strDump = strDump & Delimiter & CStr(.AccountID)
				strDump = strDump & Delimiter & CStr(.LoanID)
				strDump = strDump & Delimiter & CStr(.CustomerID)
				PrintLine(intFileNumber, strDump)
			End With
		Next ccItem 
		
		Finally
		FileClose(intFileNumber)
		End Try
		
	End Sub
	
	''' <summary>
	''' Joins the four column names with Delimiter. It does not truncate the delimiter itself, so
	''' only a header written through Dump is sure to use a single character.
	''' </summary>
	Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		GetDumpHeader = ""
		GetDumpHeader = "ItemId"
		GetDumpHeader = GetDumpHeader & Delimiter & "AccountID"
		GetDumpHeader = GetDumpHeader & Delimiter & "LoanID"
		GetDumpHeader = GetDumpHeader & Delimiter & "CustomerID"
	End Function
	''' <summary>
	''' Fills the collection from strSQL when it is non-empty, otherwise from the whole table
	''' through OpenTable; an lngLimit of 0 loads every row.
	''' </summary>
	Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		
		'UPGRADE_NOTE: Object ccAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccountItem As New AccountItem
		'UPGRADE_NOTE: Object ccNewAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccountItem As AccountItem
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		' Clear runs before the query, so an empty or failed load leaves no items from an earlier
		' load behind.
		Clear()
		
		If strSQL <> "" Then
			ccAccountItem.SQL = strSQL
		Else
			ccAccountItem.OpenTable()
		End If
		
		' Any non-zero limit counts as True here; a negative limit therefore stops after the first
		' row, because 1 >= -5.
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccountItem
			
			lngCount = 0
			
			' BOF and EOF both true means the query returned no rows, so nothing is added.
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccountItem = New AccountItem
					' CopyObject gives each entry its own object while the cursor object moves on;
					' the key comes from GetGUID rather than ItemID, so loading the same row twice
					' gives two different keys.
					ccNewAccountItem = .CopyObject
					ccNewAccountItem.ItemKey = GetGUID
					Add(ccNewAccountItem, ccNewAccountItem.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					' With lngLimit = 3 the check passes after the third row (lngCount = 3), so
					' three items are loaded, or fewer if the rows run out first.
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
			End If
			
		End With
		
LoadExit: 
		Exit Sub
		
LoadErr: 
		' Rethrows to the caller as vbObjectError + 10, with the original error number and
		' description folded into the message; rows added before the failure stay in the
		' collection.
		Err.Raise(vbObjectError + 10, "AccountItems.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Sub
	''' <summary>
	''' Loads one account's items newest ItemID first (ORDER BY ItemID DESC), so a limit keeps the
	''' highest ItemIDs; returns True only when at least one row was added.
	''' </summary>
	Public Function LoadAccount(ByRef AccountID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean
		
		'UPGRADE_NOTE: Object ccAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccountItem As New AccountItem
		'UPGRADE_NOTE: Object ccNewAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccountItem As AccountItem
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		Clear()
		
		' CLng converts the Object argument to a number before it goes into the SQL; a value that
		' cannot convert raises an error that goes to LoadErr.
		ccAccountItem.SQL = "SELECT * FROM AccountItems WHERE AccountID = " & CLng(AccountID) & " ORDER By ItemID DESC;"
		
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccountItem
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccountItem = New AccountItem
					ccNewAccountItem = .CopyObject
					ccNewAccountItem.ItemKey = GetGUID
					Add(ccNewAccountItem, ccNewAccountItem.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
				If lngCount > 0 Then
					LoadAccount = True
				End If
				
			End If
			
		End With
		
LoadExit: 
		Exit Function
		
LoadErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.LoadAccountItems", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Function
	''' <summary>
	''' A non-zero AccountID is stamped onto every item in the collection itself before saving, so
	''' the in-memory items keep that account afterwards; with 0 the items keep their own AccountID.
	''' </summary>
	Public Sub Save(Optional ByRef AccountID As Integer = 0)
		
		'UPGRADE_NOTE: Object ccItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccItem As AccountItem
		'UPGRADE_NOTE: Object ccNewItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewItem As New AccountItem
		
		On Error GoTo SaveErr
		
		For	Each ccItem In List
			
			If AccountID Then
				ccItem.AccountID = AccountID
			End If
			
			ccNewItem = ccItem.CopyObject
			
			' Update is called on the CopyObject copy; if one item fails, the items before it are
			' already written and the rest are skipped.
			ccNewItem.Update()
			
		Next ccItem 
		
		'UPGRADE_NOTE: Object ccNewItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		'UPGRADE_NOTE: Object ccItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		
SaveExit: 
		Exit Sub
		
SaveErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume SaveExit
		
	End Sub
	''' <summary>
	''' Deletes every AccountItems row for the account directly through gdbMain, whatever the
	''' collection holds; with the default 0, rows whose AccountID is 0 are targeted.
	''' </summary>
	Public Function Delete(Optional ByRef AccountID As Integer = 0) As Boolean
		
		Dim lngCount As Integer
		
		On Error GoTo DeleteErr
		
		' Execute reports the number of affected rows in lngCount, which decides both the return
		' value and whether the collection is reloaded.
		gdbMain.Execute("DELETE FROM AccountItems WHERE AccountID = " & CStr(AccountID), lngCount)
		
		If lngCount > 0 Then
			' LoadAccount clears the collection and queries the same account again, so the
			' collection matches what is left in the table. When no row was deleted, the
			' collection is left as it was and False is returned.
			LoadAccount(AccountID)
			Delete = True
		End If
		
DeleteExit: 
		Exit Function
		
DeleteErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume DeleteExit
		
	End Function
	''' <summary>
	''' Follows the same load pattern as LoadAccount but filters by LoanID with no ORDER BY, so
	''' which rows a limit keeps depends on the order the database returns them.
	''' </summary>
	Public Function LoadLoans(ByRef LoanID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean
		
		'UPGRADE_NOTE: Object ccAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccountItem As New AccountItem
		'UPGRADE_NOTE: Object ccNewAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccountItem As AccountItem
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		Clear()
		
		ccAccountItem.SQL = "SELECT * FROM AccountItems WHERE LoanID = " & CLng(LoanID)
		
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccountItem
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccountItem = New AccountItem
					ccNewAccountItem = .CopyObject
					ccNewAccountItem.ItemKey = GetGUID
					Add(ccNewAccountItem, ccNewAccountItem.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
				If lngCount > 0 Then
					LoadLoans = True
				End If
				
			End If
			
		End With
		
LoadExit: 
		Exit Function
		
LoadErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.LoadLoans", "Data Engine Misbehaved on LoadLoans, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Function
	Public Function DeleteLoans(Optional ByRef LoanID As Integer = 0) As Boolean
		
		Dim lngCount As Integer
		
		On Error GoTo DeleteErr
		
		' Works like Delete but for LoanID: rows are removed, and LoadLoans refreshes the
		' collection only if at least one row was removed.
		gdbMain.Execute("DELETE FROM AccountItems WHERE LoanID = " & CStr(LoanID), lngCount)
		
		If lngCount > 0 Then
			LoadLoans(LoanID)
			DeleteLoans = True
		End If
		
DeleteExit: 
		Exit Function
		
DeleteErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.DeleteLoans", "Data Engine Misbehaved on DeleteLoans, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume DeleteExit
		
	End Function
	''' <summary>
	''' Filters by CustomerID with no ORDER BY. It returns True only when at least one item was
	''' loaded, and an empty result leaves the collection cleared.
	''' </summary>
	Public Function LoadCustomers(ByRef CustomerID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean
		
		'UPGRADE_NOTE: Object ccAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccountItem As New AccountItem
		'UPGRADE_NOTE: Object ccNewAccountItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccountItem As AccountItem
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		Clear()
		
		ccAccountItem.SQL = "SELECT * FROM AccountItems WHERE CustomerID = " & CLng(CustomerID)
		
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccountItem
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccountItem = New AccountItem
					ccNewAccountItem = .CopyObject
					ccNewAccountItem.ItemKey = GetGUID
					Add(ccNewAccountItem, ccNewAccountItem.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
				If lngCount > 0 Then
					LoadCustomers = True
				End If
				
			End If
			
		End With
		
LoadExit: 
		Exit Function
		
LoadErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.LoadCustomers", "Data Engine Misbehaved on LoadCustomers, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Function
	Public Function DeleteCustomers(Optional ByRef CustomerID As Integer = 0) As Boolean
		
		Dim lngCount As Integer
		
		On Error GoTo DeleteErr
		
		' Works like Delete but for CustomerID. The default 0 targets rows whose CustomerID is 0,
		' and the collection is reloaded only when some row was removed.
		gdbMain.Execute("DELETE FROM AccountItems WHERE CustomerID = " & CStr(CustomerID), lngCount)
		
		If lngCount > 0 Then
			LoadCustomers(CustomerID)
			DeleteCustomers = True
		End If
		
DeleteExit: 
		Exit Function
		
DeleteErr: 
		Err.Raise(vbObjectError + 10, "AccountItems.DeleteCustomers", "Data Engine Misbehaved on DeleteCustomers, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume DeleteExit
		
	End Function
End Class
