Option Strict Off
Option Explicit On

Imports ADODB

Public Class FeeDefaults
	Inherits EngineCollectionBase
	
	''' <summary>
	''' Delimiter is passed ByRef and cut to its first character here, so the caller's variable is
	''' shortened too. A blank or all-space path returns before any file is opened.
	''' </summary>
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		Dim nFilNum As Short
		If Trim(FilePathName) = "" Then Exit Sub
		Delimiter = Left(Delimiter, 1)
		nFilNum = FreeFile
		' Append mode keeps what the file already holds, so each call adds another header line
		' followed by its rows.
		FileOpen(nFilNum, FilePathName, OpenMode.Append)
		Try
		Dim o As FeeDefault
		Dim strLine As String
		
		' GetDumpHeader gets the already shortened delimiter, so the header and the rows use the
		' same separator.
		strLine = GetDumpHeader(Delimiter)
		
		PrintLine(nFilNum, strLine)
		
		
		For Each o In Me.List
			strLine = ""
			
			' Field order must stay the same as in GetDumpHeader, or the columns will no longer
			' line up under their headings.
			strLine = CStr(o.DefaultID)
			strLine = strLine & Delimiter & o.Name
			strLine = strLine & Delimiter & CStr(o.Charge)
			strLine = strLine & Delimiter & CStr(o.Period)
			strLine = strLine & Delimiter & CStr(o.Spread)
			strLine = strLine & Delimiter & CStr(o.PaidWhen)
			PrintLine(nFilNum, strLine)
		Next o
		
		Finally
		FileClose(nFilNum)
		End Try
	End Sub
	
	''' <summary>
	''' Called from Dump after the delimiter is cut to one character. A direct call uses the
	''' delimiter as given. With "," this returns "DefaultID,Name,Charge,Period,Spread,PaidWhen".
	''' </summary>
	Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		Dim strLine As String
		strLine = "DefaultID"
		strLine = strLine & Delimiter & "Name"
		strLine = strLine & Delimiter & "Charge"
		strLine = strLine & Delimiter & "Period"
		strLine = strLine & Delimiter & "Spread"
		strLine = strLine & Delimiter & "PaidWhen"
		
		GetDumpHeader = strLine
	End Function
	
	''' <summary>
	''' An empty strSQL opens the whole table through OpenTable. A lngLimit of 0 means no limit.
	''' </summary>
	Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		Dim o As FeeDefault
		Dim objFeeDefaultTemplate As FeeDefault
		Dim bLimitUsed As Boolean
		Dim i As Integer
		On Error GoTo Load_Error
		
		objFeeDefaultTemplate = New FeeDefault
		' The list is cleared before the query runs, so a failed or empty load leaves it empty.
		Me.Clear()
		
		If strSQL <> "" Then
			objFeeDefaultTemplate.SQL = strSQL
		Else
			objFeeDefaultTemplate.OpenTable()
		End If
		
		
		If lngLimit <> 0 Then bLimitUsed = True
		
		i = 0
		
		With objFeeDefaultTemplate
			If .BOF And .EOF Then
				GoTo NoRecords
			End If
			
			' Each pass adds a new item made from the template's current row by CopyObject. It gets a
			' fresh GUID key, so keys change on every load.
			.MoveFirst()
			
			Do While Not .EOF
				o = New FeeDefault
				o = CType(objFeeDefaultTemplate.CopyObject, FeeDefault)
				o.ItemKey = GetGUID
				Me.Add(o, o.ItemKey)
				
				.MoveNext()
				
				i = i + 1
				' The limit is checked after the row is added. With lngLimit 3 and five rows, i
				' reaches 3 after the third row and the loop stops. Any nonzero limit loads at
				' least one row.
				If bLimitUsed And (i >= lngLimit) Then
					Exit Do
				End If
			Loop 
		End With
		
NoRecords: 
		Exit Sub
		
Load_Error: 
		' The error is raised again with code vbObjectError + 10, and the original number and
		' description are put into the message.
		Err.Raise(vbObjectError + 10, "FeeDefaults.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
		Resume NoRecords
		
	End Sub

    Public Sub LoadDefaults(Optional ByRef lngLimit As Integer = 0)
        Dim o As FeeDefault
        Dim objFeeDefaultTemplate As FeeDefault
        Dim bLimitUsed As Boolean
        Dim i As Integer
        On Error GoTo LoadDefaults_Error

        objFeeDefaultTemplate = New FeeDefault
        Me.Clear()

        ' Because of the descending order, a limit keeps the highest IDs. For example, lngLimit 2
        ' over IDs 1 to 5 loads 5 and then 4.
        objFeeDefaultTemplate.SQL = "SELECT * FROM FeeDefaults ORDER BY DefaultID DESC;"

        If lngLimit <> 0 Then bLimitUsed = True

        i = 0

        With objFeeDefaultTemplate
            If .BOF And .EOF Then
                GoTo NoRecords
            End If

            .MoveFirst()

            Do While Not .EOF
                o = New FeeDefault
                o = CType(objFeeDefaultTemplate.CopyObject, FeeDefault)
                o.ItemKey = GetGUID()
                Me.Add(o, o.ItemKey)

                .MoveNext()

                i = i + 1
                If bLimitUsed And (i >= lngLimit) Then
                    Exit Do
                End If
            Loop
        End With

NoRecords:
        Exit Sub

LoadDefaults_Error:
        Err.Raise(vbObjectError + 10, "FeeDefaults.LoadDefaults", "Data Engine Misbehaved on LoadDefaults, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume NoRecords
    End Sub

	Public Sub Save()
		Dim o As FeeDefault
		Dim objFeeDefault As FeeDefault
		On Error GoTo Save_Error
		
		o = New FeeDefault
		
		' Update is called on a CopyObject result rather than on the list item. If one item fails,
		' the loop stops, and the items before it have already been updated.
		For Each objFeeDefault In Me.List
			o = CType(objFeeDefault.CopyObject, FeeDefault)
			o.Update()
		Next objFeeDefault
		
Donee: 
		Exit Sub
		
Save_Error: 
		Err.Raise(vbObjectError + 10, "FeeDefaults.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
		Resume Donee
		
	End Sub
	
	Public Sub New()
		MyBase.New()
	End Sub
End Class
