Option Strict Off
Option Explicit On

Public Class LoanActivities
	Inherits EngineCollectionBase
	
	'[ VB6 Class LoanActivities ]
	
	Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		
		' Any runtime failure below is re-raised as vbObjectError + 10, with the original error
		' number and description carried in the message text, so callers see a single error
		' number.
		On Error GoTo Err_Handler
		
		Dim oActivity As LoanActivity
		Dim newActivity As LoanActivity
		' newActivity works as a cursor over the result set, and each row it passes over is copied
		' into a separate LoanActivity that is added to the collection.
		newActivity = New LoanActivity
		Dim blnLimit As Boolean
		Dim lngCount As Integer
		
		' The collection is emptied first, so a call replaces what was loaded before rather than
		' adding to it, and an empty result leaves it empty.
		Clear()
		' A non-empty strSQL becomes the cursor's record source; without one, the whole table is
		' opened with no record positioned.
		If strSQL <> "" Then
			newActivity.SQL = strSQL
		Else
			newActivity.OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
		End If
		
		' A limit of zero means every row is loaded.
		If lngLimit <> 0 Then
			blnLimit = True
		End If
		
		lngCount = 0
		
		With newActivity
			If .BOF And .EOF Then Exit Sub
			
			.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
			
			Do While Not .EOF
				oActivity = New LoanActivity
				oActivity = .CopyObject()
				' Each item is keyed by a fresh GUID rather than by ActivityID, so collection keys
				' never clash.
				oActivity.ItemKey = GetGUID
				Add(oActivity, oActivity.ItemKey)
				.MoveNext(IDBServer.PropertyRefresh.Refresh_All)
				
				lngCount = lngCount + 1
				' The count is checked after the item is added, so lngLimit 2 stops after the
				' second item; a negative limit also stops after the first item, since 1 >= -1.
				If blnLimit And lngCount >= lngLimit Then
					Exit Do
				End If
			Loop 
		End With
		
Exit_Procedure: 
		Exit Sub

Err_Handler: 
		Err.Raise(vbObjectError + 10, "LoanActivities.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
Resume Exit_Procedure
	End Sub
	
	''' <summary>
	''' Each call appends a header line and then one line per listed activity, so dumping twice into
	''' the same file repeats the header.
	''' </summary>
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		
		Dim act As LoanActivity
		Dim strData As String
		Dim intFile As Short
		
		If Trim(FilePathName) = "" Then Exit Sub
		
		' Only the first character of the delimiter is used, and because the parameter is ByRef
		' the caller's variable is shortened too; an empty delimiter runs the fields together.
		Delimiter = Left(Delimiter, 1)
		
		intFile = FreeFile
		
		' Append mode keeps any existing file content and creates the file if it does not exist.
		FileOpen(intFile, FilePathName, OpenMode.Append)
		Try
		
		strData = GetDumpHeader(Delimiter)
		
		PrintLine(intFile, strData)
		
		For	Each act In List
			strData = ""
			' Fields are written in the same order as the column names in GetDumpHeader, with no
			' quoting added.
			strData = strData & act.ActivityID
			strData = strData & Delimiter & act.LoanID
			strData = strData & Delimiter & act.StatusID
			strData = strData & Delimiter & act.Action
			strData = strData & Delimiter & act.Notes
			strData = strData & Delimiter & act.UserLogin
			strData = strData & Delimiter & act.Computer
			strData = strData & Delimiter & act.IPAddress
			strData = strData & Delimiter & act.TimeStamp
			PrintLine(intFile, strData)
		Next 
		
		Finally
		FileClose(intFile)
		End Try
	End Sub
	
	''' <summary>
	''' Builds the column names in Dump's field order; unlike Dump, it does not cut the delimiter to
	''' one character.
	''' </summary>
	Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		
		Dim strData As String
		
		strData = "ActivityID"
		strData = strData & Delimiter & "LoanID"
		strData = strData & Delimiter & "StatusID"
		strData = strData & Delimiter & "Action"
		strData = strData & Delimiter & "Notes"
		strData = strData & Delimiter & "UserLogin"
		strData = strData & Delimiter & "Computer"
		strData = strData & Delimiter & "IPAddress"
		strData = strData & Delimiter & "TimeStamp"
		
		GetDumpHeader = strData
	End Function
	
	''' <summary>
	''' Loads the activities of one loan, newest ActivityID first, and returns True only when at
	''' least one item was loaded.
	''' </summary>
	Public Function LoadActivities(ByRef LoanID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean
		
		On Error GoTo Err_Handler
		
		Dim oActivity As LoanActivity
		Dim newActivity As LoanActivity
		newActivity = New LoanActivity
		Dim blnLimit As Boolean
		Dim lngCount As Integer
		
		Clear()
		' CLng makes sure LoanID is numeric before it goes into the SQL; a non-numeric value fails
		' and ends up in the error handler.
		newActivity.SQL = "SELECT * FROM LoanActivities WHERE LoanID = " & CStr(CLng(LoanID)) & " ORDER BY ActivityID DESC;"
		
		If lngLimit <> 0 Then
			blnLimit = True
		End If
		
		lngCount = 0
		
		With newActivity
			' With no matching rows the function returns its default of False.
			If .BOF And .EOF Then Exit Function
			
			.MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
			
			Do While Not .EOF
				oActivity = New LoanActivity
				oActivity = .CopyObject()
				oActivity.ItemKey = GetGUID
				Add(oActivity, oActivity.ItemKey)
				.MoveNext(IDBServer.PropertyRefresh.Refresh_All)
				
				lngCount = lngCount + 1
				If blnLimit And lngCount >= lngLimit Then
					Exit Do
				End If
			Loop 
			
			If lngCount > 0 Then
				LoadActivities = True
			End If
			
		End With
		
Exit_Procedure: 
		Exit Function
		
		
Err_Handler: 
		Err.Raise(vbObjectError + 10, "LoanActivities.LoadActivities", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
Resume Exit_Procedure
	End Function
	
	''' <summary>
	''' A non-zero LoanID is written into every listed activity before saving, so the items in the
	''' collection are changed as well; Update is called on the object returned by CopyObject, not
	''' on the listed item.
	''' </summary>
	Public Sub Save(Optional ByRef LoanID As Integer = 0)
		
		On Error GoTo Err_Handler
		
		Dim act As LoanActivity
		Dim Act_Copy As New LoanActivity
		
		For	Each act In List
			If LoanID <> 0 Then
				act.LoanID = LoanID
			End If
			
			Act_Copy = act.CopyObject
			
			Act_Copy.Update()
		Next 
		
Exit_Procedure: 
		Exit Sub

Err_Handler: 
		Err.Raise(vbObjectError + 10, "LoanActivities.Save", "Data Engine Misbehaved on Save, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
Resume Exit_Procedure
	End Sub
	
	''' <summary>
	''' Deletes every stored activity row for the loan straight through gdbMain, whatever the
	''' collection holds, and returns True when at least one row was removed; the default of 0
	''' targets rows whose LoanID is 0.
	''' </summary>
	Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean
		
		On Error GoTo Err_Handler
		
		Dim lngNoAffected As Integer
		
		gdbMain.Execute("DELETE FROM LoanActivities WHERE LoanID = " & CStr(LoanID), lngNoAffected)
		
		If lngNoAffected > 0 Then
			Delete = True
		End If
		
Exit_Procedure: 
		Exit Function
		
		
Err_Handler: 
		Err.Raise(vbObjectError + 10, "LoanActivities.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
Resume Exit_Procedure
	End Function
End Class
