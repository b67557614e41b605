Public Class AccountActivities
    Inherits EngineCollectionBase
    
    ''' <summary>
    ''' Clears the collection, then adds one item per row, in row order, stopping early when a limit
    ''' is given. A nonzero lngLimit turns the limit on: with 5, the loop stops after the fifth row.
    ''' A negative value also turns it on, and since count is at least 1 after the first row,
    ''' exactly one item loads.
    ''' </summary>
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
        On Error GoTo errLabel
        Dim myAccountActivity As AccountActivity
        Dim rec As New AccountActivity
        Dim LimitLoad As Boolean
        Dim count As Integer
        
        Call Clear()
        
        If strSQL <> "" Then
            rec.SQL = strSQL
        Else
            rec.OpenTable()
        End If
        
        If lngLimit Then LimitLoad = True
        
        count = 0
        
        With rec
            
            ' BOF and EOF both true means there are no rows, so the method returns with the
            ' collection left empty by Clear.
            If .BOF() And .EOF() Then Exit Sub
            
            Call .MoveFirst()

            Do While Not .EOF()
                    
                myAccountActivity = New AccountActivity
                myAccountActivity = .CopyObject()
                ' Each item gets a fresh GUID as its collection key, so keys are not tied to
                ' ActivityID and change on every load.
                myAccountActivity.ItemKey = GetGUID()
                Call Add(myAccountActivity, myAccountActivity.ItemKey)
                Call .MoveNext()
                
                count = count + 1
            
                If LimitLoad And count >= lngLimit Then Exit Do
            
            Loop
        
        End With

exitLabel:
        Exit Sub

errLabel:
        ' All failures are re-raised under one fixed error number, with the original number and
        ' description folded into the message.
        Err.Raise(-2147221494, "AccountActivities.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume exitLabel
        
    End Sub
    
    ''' <summary>
    ''' A blank or whitespace-only path writes nothing. Otherwise a header line is written, followed
    ''' by one line per item.
    ''' </summary>
    Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
        
        If Trim(FilePathName) = "" Then Exit Sub
            
        Dim intFile As Short
        Dim rec As AccountActivity
        Dim RecordText As String
        
        ' Only the first character of the delimiter is kept. Because the parameter is ByRef, the
        ' caller's variable is shortened too.
        Delimiter = Left(Delimiter, 1)
        intFile = FreeFile()
                        
        ' Append mode means each call adds another header and its rows to the end of an existing
        ' file.
        Call FileOpen(intFile, FilePathName, OpenMode.Append)
        Try
                    
        Call PrintLine(intFile, GetDumpHeader(Delimiter))
        
        For Each rec In List
        
            RecordText = ""
                    
            ' The field order here must match GetDumpHeader column for column. Changing one
            ' without the other misaligns the columns.
            RecordText = rec.ActivityID
            RecordText = RecordText & Delimiter & rec.AccountID
            RecordText = RecordText & Delimiter & rec.StatusID
            RecordText = RecordText & Delimiter & rec.Action
            RecordText = RecordText & Delimiter & rec.Notes
            RecordText = RecordText & Delimiter & rec.UserLogin
            RecordText = RecordText & Delimiter & rec.Computer
            RecordText = RecordText & Delimiter & rec.IPAddress
            RecordText = RecordText & Delimiter & rec.TimeStamp
                                
            Call PrintLine(intFile, RecordText)
                        
        Next
        
        Finally
        FileClose(intFile)
        End Try

    End Sub
       
    ''' <summary>
    ''' Uses the delimiter exactly as passed; it is only cut to one character when called through
    ''' Dump.
    ''' </summary>
    Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
        
        GetDumpHeader = "ActivityID"
        GetDumpHeader = GetDumpHeader & Delimiter & "AccountID"
        GetDumpHeader = GetDumpHeader & Delimiter & "StatusID"
        GetDumpHeader = GetDumpHeader & Delimiter & "Action"
        GetDumpHeader = GetDumpHeader & Delimiter & "Notes"
        GetDumpHeader = GetDumpHeader & Delimiter & "UserLogin"
        GetDumpHeader = GetDumpHeader & Delimiter & "Computer"
        GetDumpHeader = GetDumpHeader & Delimiter & "IPAddress"
        GetDumpHeader = GetDumpHeader & Delimiter & "TimeStamp"
        
    End Function

    Public Function LoadActivities(ByRef AccountID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean
        On Error GoTo errLabel
        Dim myAccountActivity As AccountActivity
        Dim rec As New AccountActivity
        Dim LimitLoad As Boolean
        Dim count As Integer
        
        Call Clear()
        
        ' Descending ActivityID order puts the newest activities first. With a limit of 3, the
        ' three highest ActivityIDs for the account are loaded.
        rec.SQL = "SELECT * FROM AccountActivities WHERE AccountID = " & AccountID & " ORDER BY ActivityID DESC;"
        
        If lngLimit Then LimitLoad = True
        
        count = 0
        
        With rec
            
            If .BOF() And .EOF() Then Exit Function
            
            Call .MoveFirst()

            Do While Not .EOF()
                    
                myAccountActivity = New AccountActivity
                myAccountActivity = .CopyObject()
                myAccountActivity.ItemKey = GetGUID()
                Call Add(myAccountActivity, myAccountActivity.ItemKey)
                Call .MoveNext()
                
                count = count + 1
            
                If LimitLoad And count >= lngLimit Then Exit Do
            
            Loop
            
            ' Returns True only when at least one activity was loaded. The no-rows exit and an
            ' empty result both leave the default False.
            If count > 0 Then
                LoadActivities = True
            End If
        
        End With

exitLabel:
        Exit Function

errLabel:
        Err.Raise(-2147221494, "AccountActivities.LoadActivities", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume exitLabel
    End Function
    
    Public Sub Save(Optional ByRef AccountID As Integer = 0)
        On Error GoTo errLabel
        Dim myAccountActivity As AccountActivity
        Dim rec As New AccountActivity
        
        For Each myAccountActivity In List
        
            ' A nonzero AccountID reassigns every item in the collection to that account before it
            ' is written, so the in-memory items change as well.
            If AccountID Then
                myAccountActivity.AccountID = AccountID
            End If
            
            ' Each item is copied into rec and written through rec.Update one at a time. A failure
            ' partway leaves the earlier items already written.
            rec = myAccountActivity.CopyObject()
            rec.Update()
            
        Next
        
exitLabel:
        Exit Sub

errLabel:
        Err.Raise(-2147221494, "AccountActivities.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume exitLabel
        
    End Sub
    
    Public Function Delete(Optional ByRef AccountID As Integer = 0) As Boolean
        On Error GoTo errLabel
        Dim num As Integer
        
        ' num receives the number of rows the DELETE affected. The in-memory collection is not
        ' touched.
        Call gdbMain.Execute("DELETE FROM AccountActivities WHERE AccountID = " & AccountID, num)
        
        ' True only when at least one row was removed. An account with no activities returns False
        ' without raising an error.
        If num > 0 Then
            Delete = True
        End If
        
exitLabel:
        Exit Function

errLabel:
        Err.Raise(-2147221494, "AccountActivities.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume exitLabel
        
    End Function
    
End Class
