Option Strict Off
Option Explicit On

''' <summary>
''' Holds Account records loaded by different filters. LoadAll, LoadRecycled and LoadByStatus pass
''' the public BranchID to their query object, while Load ignores it.
''' </summary>
Public Class Accounts
	Inherits EngineCollectionBase
	
	''' <summary>
	''' Set this before calling LoadAll, LoadRecycled or LoadByStatus; each one copies it onto its
	''' query Account before selecting. As an Integer field it starts at 0.
	''' </summary>
	Public BranchID As Integer
	
	''' <summary>
	''' Appends a header line and then one sixteen-column line per account; repeated calls on the
	''' same file add another header each time.
	''' </summary>
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		
		Dim ccItem As Account
		Dim strDump As String
		Dim intFileNumber As Short
		
		'You can only have a single character delimiter (needless to say)
		If Trim(FilePathName) = "" Then
			' A blank or whitespace-only path exits before any file is opened.
			Exit Sub
		End If
		
		' Because Delimiter is ByRef, the caller's variable is truncated as well; for example ";;"
		' becomes ";".
		Delimiter = Left(Delimiter, 1)
		
		intFileNumber = FreeFile
		FileOpen(intFileNumber, FilePathName, OpenMode.Append)
		Try
		
		strDump = GetDumpHeader(Delimiter)
		PrintLine(intFileNumber, strDump)
		
		For	Each ccItem In List
			With ccItem
				strDump = ""
				' The sixteen fields run from AccountID to Notes in the same order as
				' GetDumpHeader, so change both together. CStr formats the date fields using the
				' current culture, so the same data can dump differently under other regional
				' settings.
				strDump = CStr(.AccountID)
				strDump = strDump & Delimiter & CStr(.BranchID)
				strDump = strDump & Delimiter & CStr(.Name)
				strDump = strDump & Delimiter & CStr(.Reference)
				strDump = strDump & Delimiter & CStr(.StatusID)
				strDump = strDump & Delimiter & CStr(.AccountDate)
				strDump = strDump & Delimiter & CStr(.Completed)
				strDump = strDump & Delimiter & CStr(.LateDate)
				strDump = strDump & Delimiter & CStr(.Creator)
				strDump = strDump & Delimiter & CStr(.Amendor)
				strDump = strDump & Delimiter & CStr(.CreateDate)
				strDump = strDump & Delimiter & CStr(.AmendDate)
				strDump = strDump & Delimiter & CStr(.Recycled)
				strDump = strDump & Delimiter & CStr(.RecycledBy)
				strDump = strDump & Delimiter & CStr(.RecycledDate)
				strDump = strDump & Delimiter & CStr(.Notes)
				PrintLine(intFileNumber, strDump)
			End With
		Next ccItem 
		
		Finally
		FileClose(intFileNumber)
		End Try
		
	End Sub
	
	''' <summary>
	''' Returns the sixteen column names joined with Delimiter; Dump uses it as the first line, and
	''' the delimiter is not truncated here.
	''' </summary>
	Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		GetDumpHeader = ""
		GetDumpHeader = "AccountID"
		GetDumpHeader = GetDumpHeader & Delimiter & "BranchID"
		GetDumpHeader = GetDumpHeader & Delimiter & "Name"
		GetDumpHeader = GetDumpHeader & Delimiter & "Reference"
		GetDumpHeader = GetDumpHeader & Delimiter & "StatusID"
		GetDumpHeader = GetDumpHeader & Delimiter & "AccountDate"
		GetDumpHeader = GetDumpHeader & Delimiter & "Completed"
		GetDumpHeader = GetDumpHeader & Delimiter & "LateDate"
		GetDumpHeader = GetDumpHeader & Delimiter & "Creator"
		GetDumpHeader = GetDumpHeader & Delimiter & "Amendor"
		GetDumpHeader = GetDumpHeader & Delimiter & "CreateDate"
		GetDumpHeader = GetDumpHeader & Delimiter & "AmendDate"
		GetDumpHeader = GetDumpHeader & Delimiter & "Recycled"
		GetDumpHeader = GetDumpHeader & Delimiter & "RecycledBy"
		GetDumpHeader = GetDumpHeader & Delimiter & "RecycledDate"
		GetDumpHeader = GetDumpHeader & Delimiter & "Notes"
	End Function
	''' <summary>
	''' Loads from strSQL when it is non-empty, otherwise from the full table through OpenTable.
	''' BranchID is not applied in this method, so any branch filter has to be part of strSQL.
	''' </summary>
	Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		
		'UPGRADE_NOTE: Object ccAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccount As New Account
		'UPGRADE_NOTE: Object ccNewAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccount As Account
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		' Clearing first means an empty result or an error leaves no accounts from an earlier load
		' behind.
		Clear()
		
		If strSQL <> "" Then
			ccAccount.SQL = strSQL
		Else
			ccAccount.OpenTable()
		End If
		
		' A limit of 0 means no limit. Any non-zero value turns the limit on, and a negative one
		' stops after the first row.
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccount
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccount = New Account
					' Each entry gets its own Account from CopyObject and a key from GetGUID, not
					' from AccountID, so two loads of the same row give different keys.
					ccNewAccount = .CopyObject
					ccNewAccount.ItemKey = GetGUID
					Add(ccNewAccount, ccNewAccount.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					' For example, with lngLimit = 10 and 25 matching rows, the loop ends when
					' lngCount reaches 10 and the other 15 rows are not read.
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
			End If
			
		End With
		
LoadExit: 
		Exit Sub
		
LoadErr: 
		Err.Raise(vbObjectError + 10, "Accounts.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Sub
	''' <summary>
	''' Loads every account SelectAll returns for BranchID. Unlike the other loads, it passes
	''' PropertyRefresh (default Refresh_All) to MoveFirst and MoveNext on every move. It returns
	''' nothing, so an empty result shows only as an empty collection.
	''' </summary>
	Public Sub LoadAll(Optional ByRef lngLimit As Integer = 0, Optional ByRef PropertyRefresh As IDBServer.PropertyRefresh = IDBServer.PropertyRefresh.Refresh_All)
		
		'UPGRADE_NOTE: Object ccAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccount As New Account
		'UPGRADE_NOTE: Object ccNewAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccount As Account
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		Clear()
		
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccount
			
			' The collection's BranchID is copied onto the query object before SelectAll is
			' called, the same order each branch-aware load here follows.
			.BranchID = BranchID
			.SelectAll()
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst(PropertyRefresh)
				
				Do Until .EOF
					
					ccNewAccount = New Account
					ccNewAccount = .CopyObject
					ccNewAccount.ItemKey = GetGUID
					Add(ccNewAccount, ccNewAccount.ItemKey)
					
					.MoveNext(PropertyRefresh)
					
					lngCount = lngCount + 1
					
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
			End If
			
		End With
		
LoadExit: 
		Exit Sub
		
LoadErr: 
		Err.Raise(vbObjectError + 10, "Accounts.LoadAll", "Data Engine Misbehaved on LoadAll, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Sub
	''' <summary>
	''' Loads the accounts SelectRecycled returns for the current BranchID; returns True only when
	''' at least one account was added, and False when there are none.
	''' </summary>
	Public Function LoadRecycled(Optional ByRef lngLimit As Integer = 0) As Boolean
		
		'UPGRADE_NOTE: Object ccAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccount As New Account
		'UPGRADE_NOTE: Object ccNewAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccount As Account
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		Clear()
		
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccount
			
			.BranchID = BranchID
			.SelectRecycled()
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccount = New Account
					ccNewAccount = .CopyObject
					ccNewAccount.ItemKey = GetGUID
					Add(ccNewAccount, ccNewAccount.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
				If lngCount > 0 Then
					LoadRecycled = True
				End If
				
			End If
			
		End With
		
LoadExit: 
		Exit Function
		
LoadErr: 
		' Any failure in the select or the copy loop lands here; accounts added before it stay in
		' the collection, and the caller gets vbObjectError + 10.
		Err.Raise(vbObjectError + 10, "Accounts.LoadRecycled", "Data Engine Misbehaved on LoadRecycled, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Function
	''' <summary>
	''' Loads the accounts with the given StatusID for the current BranchID through SelectByStatus,
	''' with the same limit and True/False rules as LoadRecycled.
	''' </summary>
	Public Function LoadByStatus(ByRef StatusID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean
		
		'UPGRADE_NOTE: Object ccAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccAccount As New Account
		'UPGRADE_NOTE: Object ccNewAccount may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewAccount As Account
		Dim lngCount As Integer
		Dim boolLimit As Boolean
		
		On Error GoTo LoadErr
		
		Clear()
		
		If lngLimit Then
			boolLimit = True
		End If
		
		With ccAccount
			
			.BranchID = BranchID
			.SelectByStatus(StatusID)
			
			lngCount = 0
			
			If .BOF And .EOF Then
				'do nowt
			Else
				
				.MoveFirst()
				
				Do Until .EOF
					
					ccNewAccount = New Account
					ccNewAccount = .CopyObject
					ccNewAccount.ItemKey = GetGUID
					Add(ccNewAccount, ccNewAccount.ItemKey)
					
					.MoveNext()
					
					lngCount = lngCount + 1
					
					If (boolLimit And lngCount >= lngLimit) Then
						Exit Do
					End If
					
				Loop 
				
				If lngCount > 0 Then
					LoadByStatus = True
				End If
				
			End If
			
		End With
		
LoadExit: 
		Exit Function
		
LoadErr: 
		Err.Raise(vbObjectError + 10, "Accounts.LoadByStatus", "Data Engine Misbehaved on LoadByStatus, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume LoadExit
		
	End Function
	''' <summary>
	''' Writes each account back by calling Update on a CopyObject copy rather than on the
	''' collection item itself; an error stops the loop with the earlier accounts already saved.
	''' </summary>
	Public Sub Save()
		
		'UPGRADE_NOTE: Object ccItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccItem As Account
		'UPGRADE_NOTE: Object ccNewItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim ccNewItem As New Account
		
		On Error GoTo SaveErr
		
		For	Each ccItem In List
			ccNewItem = ccItem.CopyObject
			ccNewItem.Update()
		Next ccItem 
		
		'UPGRADE_NOTE: Object ccNewItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		'UPGRADE_NOTE: Object ccItem may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		
SaveExit: 
		Exit Sub
		
SaveErr: 
		' The caller gets vbObjectError + 10 with the original error number and description in the
		' message text.
		Err.Raise(vbObjectError + 10, "Accounts.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & (vbNewLine & ("Description: " & Err.Description)))
		Resume SaveExit
		
	End Sub
End Class
