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
    Dim efJ As Loan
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
    For Each efJ In List
        DumpString = ""
        DumpString = efJ.LoanID
        DumpString = DumpString & Delimiter & efJ.BranchID
        DumpString = DumpString & Delimiter & efJ.CustomerID
        DumpString = DumpString & Delimiter & efJ.StatusID
        DumpString = DumpString & Delimiter & efJ.Name
        DumpString = DumpString & Delimiter & efJ.Reference
        DumpString = DumpString & Delimiter & efJ.LoanDate
        DumpString = DumpString & Delimiter & efJ.Collection
        DumpString = DumpString & Delimiter & efJ.Periods
        DumpString = DumpString & Delimiter & efJ.Amount
        DumpString = DumpString & Delimiter & efJ.Deposit
        DumpString = DumpString & Delimiter & efJ.Advance
        DumpString = DumpString & Delimiter & efJ.Residual
        DumpString = DumpString & Delimiter & efJ.UpFrontInstallments
        DumpString = DumpString & Delimiter & efJ.UpFrontTotal
        DumpString = DumpString & Delimiter & efJ.Balloon
        DumpString = DumpString & Delimiter & efJ.BalloonAmount
        DumpString = DumpString & Delimiter & efJ.BalloonPeriod
        DumpString = DumpString & Delimiter & efJ.InterestOnly
        DumpString = DumpString & Delimiter & efJ.InterestFrom
        DumpString = DumpString & Delimiter & efJ.InterestMethod
        DumpString = DumpString & Delimiter & efJ.InterestProfileID
        DumpString = DumpString & Delimiter & efJ.InterestRate
        DumpString = DumpString & Delimiter & efJ.AmortizationInterest
        DumpString = DumpString & Delimiter & efJ.InterestCharges
        DumpString = DumpString & Delimiter & efJ.FirstInstallment
        DumpString = DumpString & Delimiter & efJ.FirstInstallmentDate
        DumpString = DumpString & Delimiter & efJ.NormalInstallment
        DumpString = DumpString & Delimiter & efJ.FinalInstallment
        DumpString = DumpString & Delimiter & efJ.FinalInstallmentDate
        DumpString = DumpString & Delimiter & efJ.FinalInstallmentInterestRate
        DumpString = DumpString & Delimiter & efJ.FinalInstallmentInterestMode
        DumpString = DumpString & Delimiter & efJ.AmountOfCredit
        DumpString = DumpString & Delimiter & efJ.BalancePayable
        DumpString = DumpString & Delimiter & efJ.TotalAmountPayable
        DumpString = DumpString & Delimiter & efJ.TotalChargeForCredit
        DumpString = DumpString & Delimiter & efJ.TotalFees
        DumpString = DumpString & Delimiter & efJ.TotalInstallments
        DumpString = DumpString & Delimiter & efJ.TotalInsurances
        DumpString = DumpString & Delimiter & efJ.APR
        DumpString = DumpString & Delimiter & efJ.InstallmentRounding
        DumpString = DumpString & Delimiter & efJ.InstallmentDue
        DumpString = DumpString & Delimiter & efJ.APRRounding
        DumpString = DumpString & Delimiter & efJ.YearType
        DumpString = DumpString & Delimiter & efJ.ShowCurrencySymbol
        DumpString = DumpString & Delimiter & efJ.CurrencySymbol
        DumpString = DumpString & Delimiter & efJ.DecimalPlaces
        DumpString = DumpString & Delimiter & efJ.DecimalSymbol
        DumpString = DumpString & Delimiter & efJ.ZeroListSpecifier
        DumpString = DumpString & Delimiter & efJ.Completed
        DumpString = DumpString & Delimiter & efJ.LateDate
        DumpString = DumpString & Delimiter & efJ.Creator
        DumpString = DumpString & Delimiter & efJ.Amendor
        DumpString = DumpString & Delimiter & efJ.CreateDate
        DumpString = DumpString & Delimiter & efJ.AmendDate
        DumpString = DumpString & Delimiter & efJ.Recycled
        DumpString = DumpString & Delimiter & efJ.RecycledBy
        DumpString = DumpString & Delimiter & efJ.RecycledDate
        DumpString = DumpString & Delimiter & efJ.Notes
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
    Dim efJ As Loan
    Dim thisLoan As Loan
    
    On Error GoTo ErrHandler
    
    'Instance a new loan object
    thisLoan = New Loan
    
    For Each efJ In Me.List
        
        thisLoan = CType(efJ.CopyObject, Loan)
        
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
