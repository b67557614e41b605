Partial Public Class LoanDefaults
    Inherits EngineCollectionBase


'******************************************************************************
'LoanDefaults Class
'------------------

'*****************************************************************************
'Dump
'----
'Description: A delimited dump of the loan default values contained in the
'             collection.
'*****************************************************************************
Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
    Dim objLoanDefault As LoanDefault
    Dim DumpString As String
    Dim hFile As Short
    
    'Exit if no file name specified
    If Trim$(FilePathName) = "" Then Exit Sub
    
    'Only use the first character of the delimiter if more
    'than one is passed
    Delimiter = Left$(Delimiter, 1)
    
    'Get the next free file handle
    hFile = FreeFile
    
    'Open the file
    FileOpen(hFile, FilePathName, OpenMode.Append)
    Try
    
    'First write the column headers
    DumpString = GetDumpHeader(Delimiter)
    PrintLine(hFile, DumpString)
    
    'Then write each line of the columns
    For Each objLoanDefault In List
        DumpString = ""
        DumpString = objLoanDefault.DefaultID
        DumpString = DumpString & Delimiter & objLoanDefault.Name
        DumpString = DumpString & Delimiter & objLoanDefault.Collection
        DumpString = DumpString & Delimiter & objLoanDefault.Periods
        DumpString = DumpString & Delimiter & objLoanDefault.Amount
        DumpString = DumpString & Delimiter & objLoanDefault.InterestOnly
        DumpString = DumpString & Delimiter & objLoanDefault.InterestRate
        DumpString = DumpString & Delimiter & objLoanDefault.InterestMethod
        DumpString = DumpString & Delimiter & objLoanDefault.InterestFrom
        DumpString = DumpString & Delimiter & objLoanDefault.InterestProfileID
        DumpString = DumpString & Delimiter & objLoanDefault.FinalInstallmentInterestMode
        DumpString = DumpString & Delimiter & objLoanDefault.FinalInstallmentInterestRate
        DumpString = DumpString & Delimiter & objLoanDefault.InstallmentRounding
        DumpString = DumpString & Delimiter & objLoanDefault.InstallmentDue
        DumpString = DumpString & Delimiter & objLoanDefault.APRRounding
        DumpString = DumpString & Delimiter & objLoanDefault.YearType
        DumpString = DumpString & Delimiter & objLoanDefault.ShowCurrencySymbol
        DumpString = DumpString & Delimiter & objLoanDefault.CurrencySymbol
        DumpString = DumpString & Delimiter & objLoanDefault.DecimalPlaces
        DumpString = DumpString & Delimiter & objLoanDefault.DecimalSymbol
        DumpString = DumpString & Delimiter & objLoanDefault.ZeroListSpecifier
        DumpString = DumpString & Delimiter & objLoanDefault.FirstDefault
        DumpString = DumpString & Delimiter & objLoanDefault.DateStamp
        PrintLine(hFile, DumpString)
    Next
    
    'Close the file
    Finally
    FileClose(hFile)
    End Try
    
End Sub


'*****************************************************************************
'GetDumpHeader
'-------------
'Description: Returns a delimited string containing the header values for
'             the loan defaults collection
'*****************************************************************************
Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
    Dim StringToReturn As String
    
    'Build the header
    StringToReturn = "DefaultID"
    StringToReturn = StringToReturn & Delimiter & "Name"
    StringToReturn = StringToReturn & Delimiter & "Collection"
    StringToReturn = StringToReturn & Delimiter & "Periods"
    StringToReturn = StringToReturn & Delimiter & "Amount"
    StringToReturn = StringToReturn & Delimiter & "InterestOnly"
    StringToReturn = StringToReturn & Delimiter & "InterestRate"
    StringToReturn = StringToReturn & Delimiter & "InterestMethod"
    StringToReturn = StringToReturn & Delimiter & "InterestFrom"
    StringToReturn = StringToReturn & Delimiter & "InterestProfileID"
    StringToReturn = StringToReturn & Delimiter & "FinalInstallmentInterestMode"
    StringToReturn = StringToReturn & Delimiter & "FinalInstallmentInterestRate"
    StringToReturn = StringToReturn & Delimiter & "InstallmentRounding"
    StringToReturn = StringToReturn & Delimiter & "InstallmentDue"
    StringToReturn = StringToReturn & Delimiter & "APRRounding"
    StringToReturn = StringToReturn & Delimiter & "YearType"
    StringToReturn = StringToReturn & Delimiter & "ShowCurrencySymbol"
    StringToReturn = StringToReturn & Delimiter & "CurrencySymbol"
    StringToReturn = StringToReturn & Delimiter & "DecimalPlaces"
    StringToReturn = StringToReturn & Delimiter & "DecimalSymbol"
    StringToReturn = StringToReturn & Delimiter & "ZeroListSpecifier"
    StringToReturn = StringToReturn & Delimiter & "FirstDefault"
    StringToReturn = StringToReturn & Delimiter & "DateStamp"
    
    'Return header text
    GetDumpHeader = StringToReturn
    
End Function


'*****************************************************************************
'Load
'----
'Description: A LoanDefaults collection containing the specified number of
'             loan defaults is created. If no limit is passed to the function,
'             the default values for the specified SQL statement are loaded
'             without limitation.
'*****************************************************************************
Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
    Dim thisDefault As LoanDefault
    Dim newDefault As LoanDefault
    Dim lngCount As Integer
    Dim Limit_On As Boolean
    
    On Error GoTo ErrHandler
    
    'Instance a new loan default object
    thisDefault = New LoanDefault
    
    'Clear existing collection
    Me.Clear()
    
    'Set SQL statement
    If strSQL <> "" Then
        thisDefault.SQL = strSQL
    Else
        thisDefault.OpenTable()
    End If
    
    'Set limiter
    If lngLimit <> 0 Then Limit_On = True
    
    'Initialise increment
    lngCount = 0
    
    With thisDefault
        If .BOF And .EOF Then
            'if no records meat criteria then do nuthin
        Else
            'There are records so create a new collection
            .MoveFirst()
            
            'Start moving through the recordset
            Do While .EOF = False
            
                'Copy the current record to a new loan default object
                newDefault = New LoanDefault
                newDefault = CType(.CopyObject, LoanDefault)
                
                'Get us a unique key
                newDefault.ItemKey = GetGUID
                
                'Add the new default object to the collection
                Me.Add(newDefault, newDefault.ItemKey)
                
                'Move to next record
                .MoveNext()
                
                'Increment counter
                lngCount = lngCount + 1
                
                'If there is a limiter set, and we have reached it
                If (Limit_On = True) And (lngCount >= lngLimit) Then
                    Exit Do
                End If
                
            'Loop to next record
            Loop
        End If
    End With
    
NormalExit:
    
    'Release objects
    thisDefault = Nothing
    newDefault = Nothing
    Exit Sub
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "LoanDefaults.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Sub

'*****************************************************************************
'LoadDefaults
'------------
'Description: This method is used to load a collection of loan defaults for
'             populating the loans.
'Parameters: lngLimit - the maximum number of defaults to load
'Returns: TRUE if successful
'*****************************************************************************
Public Function LoadDefaults(Optional ByRef lngLimit As Integer = 0) As Boolean
    Dim thisDefault As LoanDefault
    Dim newDefault As LoanDefault
    Dim lngCount As Integer
    Dim Limit_On As Boolean
    Dim Success As Boolean
    
    On Error GoTo ErrHandler
    
    'Instance a new loan default object
    thisDefault = New LoanDefault
    
    'Clear existing collection
    Clear()
    
    'Set SQL statement
    thisDefault.SQL = "SELECT * FROM LoanDefaults ORDER BY DefaultID DESC;"
    
    'Set limiter
    If lngLimit <> 0 Then Limit_On = True
    
    'Initialise increment
    lngCount = 0
    
    With thisDefault
        If .BOF And .EOF Then
            'if no records meat criteria then do nuthin
        Else
            'There are records so create a new collection
            .MoveFirst()
            
            'Start moving through the recordset
            Do While .EOF = False
            
                'Copy the current record to a new loan default object
                newDefault = New LoanDefault
                newDefault = CType(.CopyObject, LoanDefault)
                
                'Get us a unique key
                newDefault.ItemKey = GetGUID
                
                'Add the new default object to the collection
                Me.Add(newDefault, newDefault.ItemKey)
                
                'Move to next record
                .MoveNext()
                
                'Increment counter
                lngCount = lngCount + 1
                
                'If there is a limiter set, and we have reached it
                If (Limit_On = True) And (lngCount >= lngLimit) Then
                    Exit Do
                End If
                
            'Loop to next record
            Loop
        End If
    End With
    
    'Return success value
    If lngCount > 0 Then
        Success = True
    End If
    
NormalExit:
    
    'Release objects
    thisDefault = Nothing
    newDefault = Nothing
    
    'Return success value
    LoadDefaults = Success
    Exit Function
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "LoanDefaults.LoadDefaults", "Data Engine Misbehaved on LoadDefaults, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Function


'*****************************************************************************
'Save
'----
'Description: Calls the update method to save each item in the
'             collection to the default store
'*****************************************************************************
Public Sub Save(Optional ByRef DefaultID As Integer = 0)
    Dim objLoanDefault As LoanDefault
    Dim f As LoanDefault
    
    On Error GoTo ErrHandler
    
    'Instance a new loan default object
    f = New LoanDefault
    
    'Loop over collection members
    For Each objLoanDefault In Me.List
        
        f = CType(objLoanDefault.CopyObject, LoanDefault)
        f.Update()
        
    Next
    
NormalExit:
    
    'Release object
    f = Nothing
    Exit Sub
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "LoanDefaults.Save", "Data Engine Misbehaved on Save, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Sub

End Class
