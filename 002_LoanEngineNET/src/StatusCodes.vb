Public Class StatusCodes
	Inherits EngineCollectionBase
#Region "Dump"
	''' <summary>
	''' Appends rather than overwrites, so each call adds a new header row and its data rows after
	''' whatever the file already holds. A blank or whitespace-only path returns before any file is
	''' opened.
	''' </summary>
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		If Trim(FilePathName) = "" Then
			'Nothing in File File Name
			Exit Sub
		End If
		
		' Only the first character is kept, and because Delimiter is passed ByRef, the caller's
		' variable is shortened too.
		Delimiter = Left(Delimiter, 1)
		
		Dim iFreeFile As Short
		' FreeFile supplies an unused file number, and the same number must reach PrintLine and
		' FileClose.
		iFreeFile = FreeFile
		FileOpen(iFreeFile, FilePathName, OpenMode.Append)
		Try
		
		'Loop through the collection building the output as we go.
		Dim pStatusCode As StatusCode
		Dim strOutput As String
		' The header is built with the already-shortened delimiter, so its columns line up with
		' the data rows.
		strOutput = GetDumpHeader(Delimiter)
		PrintLine(iFreeFile, strOutput)
		For Each pStatusCode In List
			strOutput = ""
			' The field order here must match the column order in GetDumpHeader, so adding or
			' moving a field means changing both places.
			strOutput = pStatusCode.StatusID
			strOutput = strOutput & Delimiter & pStatusCode.StatusName
			strOutput = strOutput & Delimiter & pStatusCode.StepNumber
			strOutput = strOutput & Delimiter & pStatusCode.Timescale
			strOutput = strOutput & Delimiter & pStatusCode.PercentCompleted
			strOutput = strOutput & Delimiter & pStatusCode.NotStarted
			strOutput = strOutput & Delimiter & pStatusCode.InProgress
			strOutput = strOutput & Delimiter & pStatusCode.Completed
			strOutput = strOutput & Delimiter & pStatusCode.Waiting
			strOutput = strOutput & Delimiter & pStatusCode.Deferred
			strOutput = strOutput & Delimiter & pStatusCode.Notes
			strOutput = strOutput & Delimiter & pStatusCode.Creator
			strOutput = strOutput & Delimiter & pStatusCode.Amendor
			strOutput = strOutput & Delimiter & pStatusCode.CreateDate
			strOutput = strOutput & Delimiter & pStatusCode.AmendDate
			
			PrintLine(iFreeFile, strOutput)
		Next 
		
		Finally
		FileClose(iFreeFile)
		End Try
	End Sub
	
	''' <summary>
	''' Called directly, this uses the delimiter at full length, so a multi-character delimiter
	''' gives a header that differs from what Dump writes.
	''' </summary>
	Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		Dim strOutput As String
		strOutput = "StatusID"
		
		strOutput = strOutput & Delimiter & "StatusName"
		
		strOutput = strOutput & Delimiter & "StepNumber"
		strOutput = strOutput & Delimiter & "Timescale"
		strOutput = strOutput & Delimiter & "PercentCompleted"
		strOutput = strOutput & Delimiter & "NotStarted"
		strOutput = strOutput & Delimiter & "InProgress"
		strOutput = strOutput & Delimiter & "Completed"
		strOutput = strOutput & Delimiter & "Waiting"
		strOutput = strOutput & Delimiter & "Deferred"
		strOutput = strOutput & Delimiter & "Notes"
		
		strOutput = strOutput & Delimiter & "Creator"
		strOutput = strOutput & Delimiter & "Amendor"
		strOutput = strOutput & Delimiter & "CreateDate"
		strOutput = strOutput & Delimiter & "AmendDate"
		
		GetDumpHeader = strOutput
	End Function
#End Region
#Region "Load"
	''' <summary>
	''' Replaces the collection's contents with the rows from strSQL, or with the whole table when
	''' strSQL is empty. lngLimit caps how many rows are added, and 0 means no cap. For example,
	''' with lngLimit 3 and ten rows, lCount reaches 3 after the third Add and the loop exits.
	''' </summary>
	Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		On Error GoTo ErrorHandler
		Dim bHasLimit As Boolean
		Dim lCount As Integer
		Dim iCursor As StatusCode
		Dim pStatusCode As StatusCode
		pStatusCode = New StatusCode
		Clear()
		If strSQL <> "" Then
			pStatusCode.SQL = strSQL
		Else
			pStatusCode.OpenTable()
		End If
		If lngLimit <> 0 Then
			bHasLimit = True
		End If
		lCount = 0
		With pStatusCode
			' An empty result leaves the collection cleared and returns without raising.
			If .BOF And .EOF Then Exit Sub
			.MoveFirst()
			Do While Not .EOF
				iCursor = New StatusCode
				iCursor = .CopyObject
				' Each item gets a fresh GUID key, so rows that share a StatusID cannot collide on
				' Add.
				iCursor.ItemKey = GetGUID
				Me.Add(iCursor, iCursor.ItemKey)
				.MoveNext()
				lCount = lCount + 1
				If bHasLimit = True And lCount >= lngLimit Then Exit Do
			Loop 
		End With
		Exit Sub
		
ErrorHandler: 
		' Any failure is re-raised as vbObjectError + 10, with the original number and description
		' carried in the message.
		Err.Raise(vbObjectError + 10, "StatusCodes.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
	End Sub
#End Region
#Region "LoadStatusCodes"
	''' <summary>
	''' Returns True only when at least one row was added, and False when the result is empty.
	''' </summary>
	Public Function LoadStatusCodes(ByRef LoanID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean
		On Error GoTo ErrorHandler
		Dim bHasLimit As Boolean
		Dim lCount As Integer
		Dim iCursor As StatusCode
		Dim pStatusCode As StatusCode
		pStatusCode = New StatusCode
		Clear()
		' Passing LoanID through CDec and invariant-culture formatting writes the number with a
		' period decimal separator whatever the machine's locale. A non-numeric LoanID fails here
		' and comes out as the re-raised error.
		pStatusCode.SQL = "SELECT * FROM StatusCodes WHERE StatusID IN (SELECT StatusId FROM Loans WHERE LoanID = " & CDec(LoanID).ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
		If lngLimit <> 0 Then
			bHasLimit = True
		End If
		lCount = 0
		With pStatusCode
			If .BOF And .EOF Then Exit Function
			.MoveFirst()
			Do While Not .EOF
				iCursor = New StatusCode
				iCursor = .CopyObject
				' Keys come from StatusID, so StatusID 42 gives the key ID42. Two rows with the
				' same StatusID would therefore clash on Add.
				iCursor.ItemKey = "ID" & iCursor.StatusID
				Me.Add(iCursor, iCursor.ItemKey)
				.MoveNext()
				lCount = lCount + 1
				If bHasLimit = True And lCount >= lngLimit Then Exit Do
			Loop 
			If lCount > 0 Then
				LoadStatusCodes = True
			End If
		End With
		Exit Function
		
ErrorHandler: 
		Err.Raise(vbObjectError + 10, "StatusCodes.LoadStatusCodes", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
	End Function
#End Region
	
	''' <summary>
	''' Each item is written back through its copy. The first Update that fails stops the loop and
	''' raises, so the items after it are not saved.
	''' </summary>
	Public Sub Save()
		On Error GoTo ErrorHandler
		Dim pStatusCode As StatusCode
		Dim pStatusCodeCopy As StatusCode
		pStatusCodeCopy = New StatusCode
		For	Each pStatusCode In List
			pStatusCodeCopy = pStatusCode.CopyObject
			pStatusCodeCopy.Update()
		Next 
		Exit Sub
		
ErrorHandler: 
		Err.Raise(vbObjectError + 10, "StatusCodes.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
	End Sub
	
#Region "GetStatusCodes"
	''' <summary>
	''' Loads every status code in StepNumber order, so the collection follows the workflow steps.
	''' Items are added without a key, and there is no row limit.
	''' </summary>
	Public Sub GetStatusCodes()
		On Error GoTo ErrorHandler
		Dim lCount As Integer
		Dim pCursor As StatusCode
		Dim pStatusCode As StatusCode
		pStatusCode = New StatusCode
		Clear()
        pStatusCode.SQL = "SELECT * FROM StatusCodes ORDER BY StepNumber"
        lCount = 0
        With pStatusCode
            If .BOF And .EOF Then Exit Sub
            .MoveFirst()
            Do While Not .EOF
                pCursor = New StatusCode
                pCursor = .CopyObject
                Add(pCursor)
                .MoveNext()
                lCount = lCount + 1
            Loop
        End With
        Exit Sub
		
ErrorHandler: 
		Err.Raise(vbObjectError + 10, "StatusCodes.GetStatusCodes", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
	End Sub
#End Region
	
End Class
