Option Strict Off
Option Explicit On
Imports ADODB
Public Class Fees
	Inherits EngineCollectionBase
	
	''' <summary>
	''' As in the defaults dump, the ByRef Delimiter is cut to one character in the caller's
	''' variable, a blank path writes nothing, and each call appends a new header.
	''' </summary>
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
		Dim nFilNum As Short
		If Trim(FilePathName) = "" Then Exit Sub
		Delimiter = Left(Delimiter, 1)
		nFilNum = FreeFile
		FileOpen(nFilNum, FilePathName, OpenMode.Append)
		Try
		Dim o As Fee
		Dim strLine As String
		
		strLine = GetDumpHeader(Delimiter)
		
		PrintLine(nFilNum, strLine)
		
		
		For Each o In Me.List
			strLine = ""
			
			' The order is FeeId, LoanID, CustomerID, then the template fields. It must match
			' GetDumpHeader.
			strLine = CStr(o.FeeId)
			strLine = strLine & Delimiter & CStr(o.LoanID)
			strLine = strLine & Delimiter & CStr(o.CustomerID)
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
	
	Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
		Dim strLine As String
		strLine = "FeeId"
		strLine = strLine & Delimiter & "LoanID"
		strLine = strLine & Delimiter & "CustomerID"
		strLine = strLine & Delimiter & "Name"
		strLine = strLine & Delimiter & "Charge"
		strLine = strLine & Delimiter & "Period"
		strLine = strLine & Delimiter & "Spread"
		strLine = strLine & Delimiter & "PaidWhen"
		
		GetDumpHeader = strLine
	End Function
	
	''' <summary>
	''' Works like LoadFees but uses the caller's SQL, or the whole table when strSQL is empty. The
	''' list is cleared first.
	''' </summary>
	Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
		Dim o As Fee
		Dim objFeeTemplate As Fee
		Dim bLimitUsed As Boolean
		Dim i As Integer
		On Error GoTo Load_Error
		
		objFeeTemplate = New Fee
		Me.Clear()
		
		If strSQL <> "" Then
			objFeeTemplate.SQL = strSQL
		Else
			objFeeTemplate.OpenTable()
		End If
		
		
		If lngLimit <> 0 Then bLimitUsed = True
		
		i = 0
		
		With objFeeTemplate
			If .BOF And .EOF Then
				GoTo NoRecords
			End If
			
			.MoveFirst()
			
			Do While Not .EOF
				o = New Fee
				o = CType(objFeeTemplate.CopyObject, Fee)
				o.ItemKey = GetGUID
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
		
Load_Error: 
		Err.Raise(vbObjectError + 10, "Fees.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
		Resume NoRecords
		
	End Sub
	
	''' <summary>
	''' Returns True only when at least one row was added. With no rows, or a query that fails, the
	''' result stays False and the list is empty.
	''' </summary>
	Public Function LoadFees(ByRef LoanID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean
		Dim o As Fee
		Dim objFeeTemplate As Fee
		Dim bLimitUsed As Boolean
		Dim i As Integer
		On Error GoTo Load_Error
		
		objFeeTemplate = New Fee
		Me.Clear()
		
		' LoanID is an Integer put into the SQL text through CStr.
		objFeeTemplate.SQL = "SELECT * FROM Fees WHERE LoanID = " & CStr(LoanID)
		
		If lngLimit <> 0 Then bLimitUsed = True
		
		i = 0
		
		With objFeeTemplate
			If .BOF And .EOF Then
				GoTo NoRecords
			End If
			
			.MoveFirst()
			
			Do While Not .EOF
				o = New Fee
				o = CType(objFeeTemplate.CopyObject, Fee)
				o.ItemKey = GetGUID
				Me.Add(o, o.ItemKey)
				
				.MoveNext()
				
				i = i + 1
				' The counter i also gives the result: after the limit, i equals the number of
				' rows loaded.
				If bLimitUsed And (i >= lngLimit) Then
					Exit Do
				End If
			Loop 
		End With
		
NoRecords: 
		
		If i > 0 Then LoadFees = True
		
Load_End: 
		Exit Function
		
Load_Error: 
		Err.Raise(vbObjectError + 10, "Fees.LoadFees", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
		Resume Load_End
		Exit Function
	End Function
	
	''' <summary>
	''' A nonzero LoanID is written onto every list item itself before the copy is saved, so the
	''' in-memory fees also change. With 0, each fee keeps its own LoanID.
	''' </summary>
	Public Sub Save(Optional ByRef LoanID As Integer = 0)
		Dim o As Fee
		Dim objFee As Fee
		On Error GoTo Save_Error
		
		o = New Fee
		
		For Each objFee In Me.List
			If LoanID <> 0 Then objFee.LoanID = LoanID
			o = CType(objFee.CopyObject, Fee)
			o.Update()
		Next objFee
		
Donee: 
		Exit Sub
		
Save_Error: 
		Err.Raise(vbObjectError + 10, "Fees.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
		Resume Donee
		
	End Sub
	
	''' <summary>
	''' With no argument, LoanID is 0, so this deletes the rows whose LoanID is 0.
	''' </summary>
	Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean
		Dim rec As Integer
		On Error GoTo Delete_Error
		
		gdbMain.Execute("DELETE FROM Fees WHERE LoanID = " & CStr(LoanID), rec)
		
		' rec is read as the number of rows removed. When it is 0, the list is not touched and the
		' result is False.
		If rec > 0 Then
			' The reload runs right after the delete, so it normally finds no rows and leaves the
			' list empty.
			Me.LoadFees(LoanID)
			Delete = True
		End If
		
Delete_End: 
		Exit Function
		
Delete_Error: 
		Err.Raise(vbObjectError + 10, "Fees.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
		Resume Delete_End
	End Function
	
	Public Sub New()
		MyBase.New()
	End Sub
End Class
