Partial Public Class Loans
    Inherits EngineCollectionBase

Public BranchID As Integer

'*****************************************************************************
'Dump
'----
'Description: A delimited dump of the Loans contained in the
'             collection.
'*****************************************************************************
Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
    Dim objLoan As Loan
    Dim DumpString As String
    Dim hFile As Short
   
    'Exit if no file name specified
    If Trim$(FilePathName) = "" Then Exit Sub
   
    'Only use the first character of the delimiter if more
    'than one is passed
    Delimiter = Left$(Delimiter, 1)
   
    'Get the next free file handle
    hFile = FreeFile()
   
    'Open the file
    FileOpen(hFile, FilePathName, OpenMode.Append)
    Try
   
    'First write the column headers
    DumpString = GetDumpHeader(Delimiter)
    PrintLine(hFile, DumpString)
   
    'Then write each line of the columns
    For Each objLoan In List
        DumpString = ""
        DumpString = objLoan.LoanID
        DumpString = DumpString & Delimiter & objLoan.BranchID
        DumpString = DumpString & Delimiter & objLoan.CustomerID
        DumpString = DumpString & Delimiter & objLoan.StatusID
        DumpString = DumpString & Delimiter & objLoan.Name
        DumpString = DumpString & Delimiter & objLoan.Reference
        DumpString = DumpString & Delimiter & objLoan.LoanDate
        DumpString = DumpString & Delimiter & objLoan.Collection
        DumpString = DumpString & Delimiter & objLoan.Periods
        DumpString = DumpString & Delimiter & objLoan.Amount
        DumpString = DumpString & Delimiter & objLoan.Deposit
        DumpString = DumpString & Delimiter & objLoan.Advance
        DumpString = DumpString & Delimiter & objLoan.Residual
        DumpString = DumpString & Delimiter & objLoan.UpFrontInstallments
        DumpString = DumpString & Delimiter & objLoan.UpFrontTotal
        DumpString = DumpString & Delimiter & objLoan.Balloon
        DumpString = DumpString & Delimiter & objLoan.BalloonAmount
        DumpString = DumpString & Delimiter & objLoan.BalloonPeriod
        DumpString = DumpString & Delimiter & objLoan.InterestOnly
        DumpString = DumpString & Delimiter & objLoan.InterestFrom
        DumpString = DumpString & Delimiter & objLoan.InterestMethod
        DumpString = DumpString & Delimiter & objLoan.InterestProfileID
        DumpString = DumpString & Delimiter & objLoan.InterestRate
        DumpString = DumpString & Delimiter & objLoan.AmortizationInterest
        DumpString = DumpString & Delimiter & objLoan.InterestCharges
        DumpString = DumpString & Delimiter & objLoan.FirstInstallment
        DumpString = DumpString & Delimiter & objLoan.FirstInstallmentDate
        DumpString = DumpString & Delimiter & objLoan.NormalInstallment
        DumpString = DumpString & Delimiter & objLoan.FinalInstallment
        DumpString = DumpString & Delimiter & objLoan.FinalInstallmentDate
        DumpString = DumpString & Delimiter & objLoan.FinalInstallmentInterestRate
        DumpString = DumpString & Delimiter & objLoan.FinalInstallmentInterestMode
        DumpString = DumpString & Delimiter & objLoan.AmountOfCredit
        DumpString = DumpString & Delimiter & objLoan.BalancePayable
        DumpString = DumpString & Delimiter & objLoan.TotalAmountPayable
        DumpString = DumpString & Delimiter & objLoan.TotalChargeForCredit
        DumpString = DumpString & Delimiter & objLoan.TotalFees
        DumpString = DumpString & Delimiter & objLoan.TotalInstallments
        DumpString = DumpString & Delimiter & objLoan.TotalInsurances
        DumpString = DumpString & Delimiter & objLoan.APR
        DumpString = DumpString & Delimiter & objLoan.InstallmentRounding
        DumpString = DumpString & Delimiter & objLoan.InstallmentDue
        DumpString = DumpString & Delimiter & objLoan.APRRounding
        DumpString = DumpString & Delimiter & objLoan.YearType
        DumpString = DumpString & Delimiter & objLoan.ShowCurrencySymbol
        DumpString = DumpString & Delimiter & objLoan.CurrencySymbol
        DumpString = DumpString & Delimiter & objLoan.DecimalPlaces
        DumpString = DumpString & Delimiter & objLoan.DecimalSymbol
        DumpString = DumpString & Delimiter & objLoan.ZeroListSpecifier
        DumpString = DumpString & Delimiter & objLoan.Completed
        DumpString = DumpString & Delimiter & objLoan.LateDate
        DumpString = DumpString & Delimiter & objLoan.Creator
        DumpString = DumpString & Delimiter & objLoan.Amendor
        DumpString = DumpString & Delimiter & objLoan.CreateDate
        DumpString = DumpString & Delimiter & objLoan.AmendDate
        DumpString = DumpString & Delimiter & objLoan.Recycled
        DumpString = DumpString & Delimiter & objLoan.RecycledBy
        DumpString = DumpString & Delimiter & objLoan.RecycledDate
        DumpString = DumpString & Delimiter & objLoan.Notes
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
'             the loan collection
'*****************************************************************************
Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
    Dim StringToReturn As String
   
    'Build the header
    StringToReturn = "LoanID"
    StringToReturn = StringToReturn & Delimiter & "BranchID"
    StringToReturn = StringToReturn & Delimiter & "CustomerID"
    StringToReturn = StringToReturn & Delimiter & "StatusID"
    StringToReturn = StringToReturn & Delimiter & "Name"
    StringToReturn = StringToReturn & Delimiter & "Reference"
    StringToReturn = StringToReturn & Delimiter & "LoanDate"
    StringToReturn = StringToReturn & Delimiter & "Collection"
    StringToReturn = StringToReturn & Delimiter & "Periods"
    StringToReturn = StringToReturn & Delimiter & "Amount"
    StringToReturn = StringToReturn & Delimiter & "Deposit"
    StringToReturn = StringToReturn & Delimiter & "Advance"
    StringToReturn = StringToReturn & Delimiter & "Residual"
    StringToReturn = StringToReturn & Delimiter & "UpFrontInstallments"
    StringToReturn = StringToReturn & Delimiter & "UpFrontTotal"
    StringToReturn = StringToReturn & Delimiter & "Balloon"
    StringToReturn = StringToReturn & Delimiter & "BalloonAmount"
    StringToReturn = StringToReturn & Delimiter & "BalloonPeriod"
    StringToReturn = StringToReturn & Delimiter & "InterestOnly"
    StringToReturn = StringToReturn & Delimiter & "InterestFrom"
    StringToReturn = StringToReturn & Delimiter & "InterestMethod"
    StringToReturn = StringToReturn & Delimiter & "InterestProfileID"
    StringToReturn = StringToReturn & Delimiter & "InterestRate"
    StringToReturn = StringToReturn & Delimiter & "AmortizationInterest"
    StringToReturn = StringToReturn & Delimiter & "InterestCharges"
    StringToReturn = StringToReturn & Delimiter & "FirstInstallment"
    StringToReturn = StringToReturn & Delimiter & "FirstInstallmentDate"
    StringToReturn = StringToReturn & Delimiter & "NormalInstallment"
    StringToReturn = StringToReturn & Delimiter & "FinalInstallment"
    StringToReturn = StringToReturn & Delimiter & "FinalInstallmentDate"
    StringToReturn = StringToReturn & Delimiter & "FinalInstallmentInterestRate"
    StringToReturn = StringToReturn & Delimiter & "FinalInstallmentInterestMode"
    StringToReturn = StringToReturn & Delimiter & "AmountOfCredit"
    StringToReturn = StringToReturn & Delimiter & "BalancePayable"
    StringToReturn = StringToReturn & Delimiter & "TotalAmountPayable"
    StringToReturn = StringToReturn & Delimiter & "TotalChargeForCredit"
    StringToReturn = StringToReturn & Delimiter & "TotalFees"
    StringToReturn = StringToReturn & Delimiter & "TotalInstallments"
    StringToReturn = StringToReturn & Delimiter & "TotalInsurances"
    StringToReturn = StringToReturn & Delimiter & "APR"
    StringToReturn = StringToReturn & Delimiter & "InstallmentRounding"
    StringToReturn = StringToReturn & Delimiter & "InstallmentDue"
    StringToReturn = StringToReturn & Delimiter & "APRRounding"
    StringToReturn = StringToReturn & Delimiter & "YearType"
    StringToReturn = StringToReturn & Delimiter & "ShowCurrencySymbol"
    StringToReturn = StringToReturn & Delimiter & "CurrencySymbol"
    StringToReturn = StringToReturn & Delimiter & "DecimalPlaces"
    StringToReturn = StringToReturn & Delimiter & "DecimalSymbol"
    StringToReturn = StringToReturn & Delimiter & "ZeroListSpecifier"
    StringToReturn = StringToReturn & Delimiter & "Completed"
    StringToReturn = StringToReturn & Delimiter & "LateDate"
    StringToReturn = StringToReturn & Delimiter & "Creator"
    StringToReturn = StringToReturn & Delimiter & "Amendor"
    StringToReturn = StringToReturn & Delimiter & "CreateDate"
    StringToReturn = StringToReturn & Delimiter & "AmendDate"
    StringToReturn = StringToReturn & Delimiter & "Recycled"
    StringToReturn = StringToReturn & Delimiter & "RecycledBy"
    StringToReturn = StringToReturn & Delimiter & "RecycledDate"
    StringToReturn = StringToReturn & Delimiter & "Notes"
   
    'Return header text
    GetDumpHeader = StringToReturn
   
End Function


'*****************************************************************************
'Load
'----
'Description: A Loans collection containing the specified number of records is
'             created. If no limit is passed to the function, then a collection
'             of all of the loans fulfilling the passed SQL string is created.
'*****************************************************************************
Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
    Dim thisLoan As Loan
    Dim newLoan As Loan
    Dim lngCount As Integer
    Dim Limit_On As Boolean
    
    On Error GoTo ErrHandler
    
    'Instance a new loan object
    thisLoan = New Loan
    
    'Clear existing collection
    Clear()
    
    'Set SQL statement
    If strSQL <> "" Then
        thisLoan.SQL = strSQL
    Else
        thisLoan.OpenTable()
    End If
    
    'Set limiter
    If lngLimit <> 0 Then Limit_On = True
    
    'Initialise increment
    lngCount = 0
    
    With thisLoan
        .BranchID = BranchID
        If .BOF And .EOF Then
        'if no records meat criteria then do nuthin
        Else
            'There are records so create a new collection
            .MoveFirst()
            'Start moving through the recordset
            Do While .EOF = False
                'Copy the current record to a new loan object
                newLoan = New Loan
                newLoan = CType(.CopyObject, Loan)
                'Get us a unique key
                newLoan.ItemKey = GetGUID
                'Add the new loan object to the collection
                Me.Add(newLoan, newLoan.ItemKey)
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
    thisLoan = Nothing
    newLoan = Nothing
    
    'Exit this procedure
    Exit Sub
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "Loans.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Sub


'*****************************************************************************
'LoadAll
'-------
'Description: Populates the collection. If no limit is passed to the function,
'             then it creates a collection of all of the loans in the database.
'*****************************************************************************
Public Sub LoadAll(Optional ByRef lngLimit As Integer = 0, Optional ByRef PropertyRefresh As IDBServer.PropertyRefresh = IDBServer.PropertyRefresh.Refresh_All)
    Dim thisLoan As Loan
    Dim newLoan As Loan
    Dim lngCount As Integer
    Dim Limit_On As Boolean
    
    On Error GoTo ErrHandler
    
    'Instance a new Loan Object
    thisLoan = New Loan
    
    'Clear the collection
    Clear()
    
    'Set limiter
    If lngLimit <> 0 Then Limit_On = True
    
    'Initialise increment
    lngCount = 0
    
    'Get All Loans
    With thisLoan
        .BranchID = BranchID
        .SelectAll()
        
        'If there are no records in the recordset, don't bother
        If .BOF And .EOF Then
        Else
            
            'Start moving through the recordset
            .MoveFirst(PropertyRefresh)
            Do While .EOF = False
                'Reset Loan object
                newLoan = New Loan
                newLoan = CType(.CopyObject, Loan)
                'Get us a unique key
                newLoan.ItemKey = GetGUID
                'Add the loan object to the collection
                Me.Add(newLoan, newLoan.ItemKey)
                'Move to next record
                .MoveNext(PropertyRefresh)
                'Increment counter
                lngCount = lngCount + 1
                'If there is a limiter set, and we have reached it
                If (Limit_On = True) And (lngCount >= lngLimit) Then
                    Exit Do
                End If
            'Loop to next LoanID
            Loop
        End If
    End With
    
NormalExit:
    
    'Release objects
    thisLoan = Nothing
    newLoan = Nothing
    
    Exit Sub
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "Loans.LoadAll", "Data Engine Misbehaved on LoadAll, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Sub

'*****************************************************************************
'LoadRecycled
'------------
'Description: The filtered version of LoadAll
'*****************************************************************************
Public Function LoadRecycled(Optional ByRef lngLimit As Integer = 0) As Boolean
    Dim thisLoan As Loan
    Dim newLoan As Loan
    Dim lngCount As Integer
    Dim Limit_On As Boolean
    Dim Success As Boolean
    
    On Error GoTo ErrHandler
    
    'Instance a new loan object
    thisLoan = New Loan
    
    'Clear existing collection
    Clear()
    
    'Set limiter
    If lngLimit <> 0 Then Limit_On = True
    
    'Initialise increment
    lngCount = 0
    
    'Get All Loans
    With thisLoan
        .BranchID = BranchID
        .SelectRecycled()
        
        'If there are no records in the recordset, don't bother
        If .BOF And .EOF Then
        Else
            
            'Start moving through the recordset
            .MoveFirst()
            Do While .EOF = False
                'Reset Loan object
                newLoan = New Loan
                newLoan = CType(.CopyObject, Loan)
                'Get us a unique key
                newLoan.ItemKey = GetGUID
                'Add the loan object to the collection
                Me.Add(newLoan, newLoan.ItemKey)
                'Move to next record
                .MoveNext()
                'Increment counter
                lngCount = lngCount + 1
                'If there is a limiter set, and we have reached it
                If (Limit_On = True) And (lngCount >= lngLimit) Then
                    Exit Do
                End If
            'Loop to next LoanID
            Loop
        End If
    End With
    
    'Return success value
    If lngCount > 0 Then
        Success = True
    End If
    
NormalExit:
    
    'Release objects
    thisLoan = Nothing
    newLoan = Nothing
    
    'Return success value
    LoadRecycled = Success
    
    'Exit this function
    Exit Function
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "Loans.LoadRecycled", "Data Engine Misbehaved on LoadRecycled, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Function
Public Function LoadByStatus(ByRef StatusID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean
    Dim thisLoan As Loan
    Dim newLoan As Loan
    Dim lngCount As Integer
    Dim Limit_On As Boolean
    Dim Success As Boolean
    
    On Error GoTo ErrHandler
    
    'Instance a new loan object
    thisLoan = New Loan
    
    'Clear existing collection
    Clear()
    
    'Set limiter
    If lngLimit <> 0 Then Limit_On = True
    
    'Initialise increment
    lngCount = 0
    
    'Get All Loans
    With thisLoan
        .BranchID = BranchID
        .SelectByStatus(StatusID)
        
        'If there are no records in the recordset, don't bother
        If .BOF And .EOF Then
        Else
            
            'Start moving through the recordset
            .MoveFirst()
            Do While .EOF = False
                'Reset Loan object
                newLoan = New Loan
                newLoan = CType(.CopyObject, Loan)
                'Get us a unique key
                newLoan.ItemKey = GetGUID
                'Add the loan object to the collection
                Me.Add(newLoan, newLoan.ItemKey)
                'Move to next record
                .MoveNext()
                'Increment counter
                lngCount = lngCount + 1
                'If there is a limiter set, and we have reached it
                If (Limit_On = True) And (lngCount >= lngLimit) Then
                    Exit Do
                End If
            'Loop to next LoanID
            Loop
        End If
    End With
    
    'Return success value
    If lngCount > 0 Then
        Success = True
    End If
    
NormalExit:
    
    'Release objects
    thisLoan = Nothing
    newLoan = Nothing
    
    'Return success value
    LoadByStatus = Success
    
    'Exit this function
    Exit Function
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "Loans.LoadByStatus", "Data Engine Misbehaved on LoadByStatus, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Function

'*****************************************************************************
'Save
'----
'Description: Calls the update method to save each item in the collection
'*****************************************************************************
Public Sub Save()
    Dim objLoan As Loan
    Dim thisLoan As Loan
    
    On Error GoTo ErrHandler
    
    'Instance a new loan object
    thisLoan = New Loan
    
    For Each objLoan In Me.List
        
        thisLoan = CType(objLoan.CopyObject, Loan)
        
        thisLoan.Update()
        
    Next
    
NormalExit:
    
    'Release objects
    thisLoan = Nothing
    
    Exit Sub
    
ErrHandler:
    
    'Raise an error
    Err.Raise(vbObjectError + 10, "Loans.Save", "Data Engine Misbehaved on Save, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
    
    Resume NormalExit
    
End Sub

End Class
