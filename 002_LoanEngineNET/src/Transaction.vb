Partial Public Class Transaction
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Table name handed to the base class in the constructor; the SQL strings in this class name
    ''' Transactions directly, so renaming the table means changing those strings as well.
    ''' </summary>
    Private Const cstTableName As String = "Transactions"
    ''' <summary>
    ''' Ends in WHERE, so it is only a complete query once a condition is appended after it.
    ''' </summary>
    Private Const cstDefaultQuery As String = "SELECT * FROM Transactions WHERE "

    ''' <summary>
    ''' Raised by RefreshMembers once the member fields have been copied from the current row of
    ''' TableTemp.
    ''' </summary>
    Public Event Refresh()
    ''' <summary>
    ''' Raised by Load when the search for the requested id finds no row.
    ''' </summary>
    Public Event NotFound()
    ''' <summary>
    ''' Raised by SaveChanges when IsSynchronised is False, meaning nothing was written to the
    ''' table.
    ''' </summary>
    Public Event NotSaved()
    Public Event Loaded()
    ''' <summary>
    ''' Raised by SaveChanges after a successful Update and also by SaveMembers, so handlers can see
    ''' it more than once for a single save through SaveChanges or AddNew.
    ''' </summary>
    Public Event Saved()
    ''' <summary>
    ''' Raised by AddNew after the new row is written and its id has been read back into the object.
    ''' </summary>
    Public Event Added()
    ''' <summary>
    ''' Raised by Delete only when exactly one row was removed, and by Kill when the row was found
    ''' and deleted; DeleteAll and DeleteTransactions never raise it.
    ''' </summary>
    Public Event Deleted()
    Public Event Changed()

    'local variable(s) to hold property value(s)
    Private mlngTransactionID As Integer
    ''' <summary>
    ''' Member copies of the row's columns: setters write them and mark the object dirty,
    ''' RefreshMembers overwrites them from TableTemp, and SaveMembers writes all of them except the
    ''' id back to the row.
    ''' </summary>
    Private mlngLoanID As Integer
    Private mlngCustomerID As Integer
    Private mstrName As String
    Private mlngPeriod As Integer
    Private mcurAmount As Decimal
    Private mdblInterestRate As Double
    Private menuTransactionType As TransactionTypeEnum
    Private menuTransactionInterest As TransactionInterestEnum
    Private mdteDateStamp As Date

    'Base Class Contructor
    Public Sub New()
        TableName = cstTableName
        DefaultQuery = cstDefaultQuery
        ' Starts clean and unsynchronised, so SaveChanges refuses to write until Load,
        ' RefreshMembers or SaveMembers sets IsSynchronised to True.
        IsDirty = False
        IsSynchronised = False
    End Sub


    'LOCAL PROPERTIES FOR INTERNAL PURPOSES

    Public Property TransactionId() As Integer
        Get
            TransactionId = mlngTransactionID
        End Get
        Set(Value As Integer)
            mlngTransactionID = Value
            ' A non-zero id also makes IsNew False, so a later Update edits the row with this id
            ' instead of inserting a new one.
            SetIsDirty(True)
        End Set
    End Property

    Public Property LoanID() As Integer
        Get
            LoanID = mlngLoanID
        End Get
        Set(Value As Integer)
            mlngLoanID = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property CustomerID() As Integer
        Get
            CustomerID = mlngCustomerID
        End Get
        Set(Value As Integer)
            mlngCustomerID = Value
            IsDirty = True
        End Set
    End Property

    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(Value As String)
            mstrName = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Period() As Integer
        Get
            Period = mlngPeriod
        End Get
        Set(Value As Integer)
            mlngPeriod = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property TransactionType() As TransactionTypeEnum
        Get
            TransactionType = menuTransactionType
        End Get
        Set(Value As TransactionTypeEnum)
            menuTransactionType = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property TransactionInterest() As TransactionInterestEnum
        Get
            TransactionInterest = menuTransactionInterest
        End Get
        Set(Value As TransactionInterestEnum)
            menuTransactionInterest = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestRate() As Double
        Get
            InterestRate = mdblInterestRate
        End Get
        Set(Value As Double)
            mdblInterestRate = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Amount() As Decimal
        Get
            Amount = mcurAmount
        End Get
        Set(Value As Decimal)
            mcurAmount = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property DateStamp() As Date
        Get
            DateStamp = mdteDateStamp
        End Get
        Set(Value As Date)
            mdteDateStamp = Value
            SetIsDirty(True)
        End Set
    End Property

    Public ReadOnly Property IsNew() As Boolean
        Get
            'PURPOSE: Return True if its a New Record

            IsNew = CBool(IIf(mlngTransactionID = 0, True, False))
        End Get
    End Property


    'INTERFACE METHODS FOR SINGLE RECORD DATA

    Public Function Load(Optional ByRef TransactionId As Integer = 0) As Boolean
        'PURPOSE: Load a Single Record by ID passed in parameter or ID in current object
        'NOTES: If the record is found the current object is refreshed with the database values
        'RETURNS: True for Success
        'NOTES: To display the data use the Refresh Method after the Load.

        On Error GoTo Err_Trap

        ' Opens the table with empty arguments if it was never opened; the next line reopens it if
        ' closed, and it relies on this one because State cannot be read on Nothing.
        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)


        ' Because the parameter is ByRef, substituting the object's own id also changes the
        ' caller's variable; e.g. Load() on an object holding id 42 searches for 42.
        If TransactionId = 0 Then TransactionId = mlngTransactionID

        'Look first the current record, then from top record
        If TableTemp.BOF And TableTemp.EOF Then Exit Function
        ' An empty recordset leaves the function above returning False without raising NotFound;
        ' MoveFirst is needed because ADO Find searches forward from the current row, so a
        ' matching row before the cursor would otherwise be missed.
        TableTemp.MoveFirst()

        TableTemp.Find("TransactionId = " & TransactionId)
        ' ADO Find leaves the cursor at EOF when nothing matches, so EOF after the search is taken
        ' as not found.
        NoMatch = EOF()      'Check for No Match

        If Not NoMatch Then                  'Record was Found
            ' The found row is now current, so its columns are copied into the fields before the
            ' object is marked synchronised and clean.
            RefreshMembers()
            Load = True
            IsSynchronised = True
            IsDirty = False
            RaiseEvent Loaded()
        Else
            RaiseEvent NotFound()
            Load = False
            ' Leaving the object unsynchronised stops a later SaveChanges from writing these
            ' fields over whatever row the cursor is on.
            IsSynchronised = False          'no previous data
        End If


Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 8, "Transaction.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    Public Function Exists(Optional ByRef TransactionId As Integer = 0) As Boolean
        'PURPOSE: Exists returns true if the Record ID exists in the table in the database.

        Dim rstTemp As ADODB.Recordset

        On Error GoTo Err_Trap

        If TransactionId = 0 Then TransactionId = mlngTransactionID

        ' Runs its own query on gdbMain instead of searching TableTemp, so the open recordset's
        ' position and the member fields are untouched; only NoMatch is set as a side effect.
        rstTemp = gdbMain.Execute("SELECT DISTINCT TransactionId FROM Transactions WHERE TransactionId = " & TransactionId)

        If rstTemp.BOF And rstTemp.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If

        Exists = Not NoMatch

Exit_Here:
        ' Errors while closing are ignored so cleanup cannot replace the result already set.
        On Error Resume Next
        rstTemp.Close()
        rstTemp.dispose()
        Exit Function

Err_Trap:
        Err.Raise(vbObjectError + 18, "Transaction.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        'PURPOSE: Refresh all the public local fields with the current table field values

        On Error GoTo Err_Trap

        ' With no current row, e.g. after a Find that matched nothing, there is nothing to copy,
        ' so the fields keep their values and Refresh is not raised.
        If (TableTemp.BOF Or TableTemp.EOF) Then
            Exit Sub
        End If

        With TableTemp
            ' The id is read from the row here, but SaveMembers never writes it, so the id only
            ' flows from table to object.
            mlngTransactionID = GetField(.Fields("TransactionId"), 3)
            mlngLoanID = GetField(.Fields("LoanID"), 3)
            mlngCustomerID = GetField(.Fields("CustomerID"), 3)
            mstrName = GetField(.Fields("Name"), 8)
            mlngPeriod = GetField(.Fields("Period"), 3)
            mcurAmount = GetField(.Fields("Amount"), 14)
            menuTransactionType = GetField(.Fields("TransactionType"), 2)
            menuTransactionInterest = GetField(.Fields("TransactionInterest"), 2)
            mdblInterestRate = GetField(.Fields("InterestRate"), 5)
            mdteDateStamp = GetField(.Fields("DateStamp"), 7)
        End With

        IsSynchronised = True
        RaiseEvent Refresh()


Exit_Here:
        Exit Sub

Err_Trap:
        ' When gblnIgnoreSyncErrors is set, a failing column read is skipped and the remaining
        ' columns still load, leaving that one field at its previous value.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, "Transaction.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Sub

    Public Function Update() As Boolean
        'PURPOSE: Generic Update Option that will not force a particular update (Add-New or Edit)
        'RETURNS: True on success

        On Error GoTo Err_Trap

        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

        ' The id decides insert or edit: id 0 goes through AddNew, and Update is True when AddNew
        ' returns a non-zero id, e.g. 15 gives True.
        If IsNew Then
            'Table was not synchonised by a previous load, filling with empty record for Add
            Update = CBool(AddNew() <> 0)
        Else
            'synchronise table record for update
            IsSynchronised = True
            ' Setting IsSynchronised and passing ForceUpdate lets SaveChanges write even if the
            ' object was never loaded or nothing is dirty, with SaveChanges locating the row by
            ' mlngTransactionID itself.
            SaveChanges(True)
            Update = Not NoMatch
        End If


Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 10, "Fee.Update", "Data Engine Misbehaved on Update, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    Public Function Delete(Optional ByRef TransactionId As Integer = 0) As Boolean
        'PURPOSE: Delete records from the table based on a ID
        'NOTES: See call for possible variations
        'RETURNS: True for Success, False for Failed

        Dim lngRecords As Integer

        On Error GoTo Err_Trap

        'Delete Record by ID(s)
        If TransactionId = 0 Then TransactionId = mlngTransactionID
        ' Deletes straight in the database; ADO's RecordsAffected argument fills lngRecords with
        ' the number of rows removed.
        gdbMain.Execute("DELETE FROM Transactions WHERE TransactionId = " & TransactionId, lngRecords)


        ' Requery re-reads the open recordset so it no longer holds the deleted row; it is skipped
        ' when the table was never opened or is closed.
        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        'Check Results
        If lngRecords = 1 Then
            ' Only exactly one affected row counts as success; an id with no row gives 0 and
            ' returns False without the Deleted event.
            Delete = True
            RaiseEvent Deleted()
        End If


Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 10, "Transaction.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function


    Public Function DeleteAll() As Boolean
        'PURPOSE: Delete All records from this Table
        'RETURNS: True if record(s) were deleted

        Dim lngRecords As Integer

        On Error GoTo Err_Trap

        '       Delete all members from the table, requery recordset if open
        gdbMain.Execute("DELETE FROM Transactions", lngRecords)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        ' Any positive count is success, so an already empty table returns False.
        If lngRecords > 0 Then
            DeleteAll = True
        End If

Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 10, "Transaction.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    Public Function Kill(Optional ByRef TransactionId As Integer = 0) As Boolean
        'PURPOSE: Delete records from the table based on a ID
        'NOTES: See call for possible variations
        'RETURNS: True for Success, False for Failed

        On Error GoTo Err_Trap

        ' Unlike Delete, Kill removes the row through the open recordset, opening it first if
        ' needed; the member fields keep their values afterwards.
        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)


        'Delete Record by Current ID(s)

        If TransactionId = 0 Then TransactionId = mlngTransactionID
        'Look first the current record, then from top record

        If TableTemp.BOF And TableTemp.EOF Then Exit Function
        TableTemp.MoveFirst()
        ' Same search as Load: empty recordset or no match leaves Kill False with no event.
        TableTemp.Find("TransactionId = " & TransactionId)

        If Not EOF() Then
            TableTemp.Delete()
            Kill = True
            RaiseEvent Deleted()
        End If

Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 10, "Transaction.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function


    Public Function AddNew() As Integer
        'PURPOSE: Add a new record to the table using the values from the Public Member Variables
        'NOTES: It takes the current values of the public variables and includes the field ones
        'RETURNS: The current Record ID

        On Error GoTo Err_Trap

        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)

        ' AddNew starts a blank row, SaveMembers fills every column except the id, and Update
        ' writes it, so the id must be generated by the table.
        TableTemp.AddNew()
        SaveMembers()
        TableTemp.Update()
        ' The current row after Update is the inserted one, so its id becomes both the return
        ' value and mlngTransactionID, turning IsNew False.
        mlngTransactionID = GetField(TableTemp.Fields("TransactionId"), 3)
        AddNew = mlngTransactionID
        ' IsSynchronised was already set True by SaveMembers, so a later SaveChanges can edit this
        ' new row.
        IsDirty = False
        RaiseEvent Saved()
        RaiseEvent Added()

Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 3, "Transaction.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    'BUSINESS CLASS SPECIFIC METHODS

    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        'PURPOSE: Save the Member variables to the corresponding table record
        'NOTES: It only saves the record if the transaction is in sync or we are forcing the update. Good for Post-Loaded Edits and Updates

        On Error GoTo Err_Trap

        If TableTemp Is Nothing Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)


        ' Nothing is written unless the object is synchronised, and then only if it is dirty or
        ' the update is forced.
        If Not IsSynchronised Then
            'WARNING:   Table was not synchonised by a previous load, so no saving
            RaiseEvent NotSaved()
        ElseIf IsDirty Or ForceUpdate Then
            'Series of Conditional updates
            'Go to the current record
            If ForceUpdate Then
                ' Only the forced path searches by id; otherwise the save goes to whichever row
                ' TableTemp is on, normally the row Load or AddNew left current.
                TableTemp.MoveFirst()
                TableTemp.Find("TransactionId = " & mlngTransactionID)
            End If

            ' If the id is not found, nothing is saved, no event is raised and IsDirty stays True.
            NoMatch = EOF()          'Check the Result of Find

            If Not NoMatch Then
                'Save Record to Table
                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                RaiseEvent Saved()
            End If

        End If


Exit_Here:
        Exit Sub

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 4, "Transaction.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Sub

    Private Sub SaveMembers()
        'PURPOSE: Save the Member variables to the corresponding table fields

        On Error GoTo Err_Trap

        With TableTemp
            ' The id column is never written, so saving cannot change a row's key; every call
            ' passes 0 as the third argument to PutField.
            PutField(.Fields("LoanID"), mlngLoanID, 0)
            PutField(.Fields("CustomerID"), mlngCustomerID, 0)
            PutField(.Fields("Name"), mstrName, 0)
            PutField(.Fields("Amount"), mcurAmount, 0)
            PutField(.Fields("Period"), mlngPeriod, 0)
            PutField(.Fields("TransactionType"), menuTransactionType, 0)
            PutField(.Fields("TransactionInterest"), menuTransactionInterest, 0)
            PutField(.Fields("InterestRate"), mdblInterestRate, 0)
            PutField(.Fields("DateStamp"), mdteDateStamp, 0)
        End With

        ' Runs before the caller's TableTemp.Update.
        IsSynchronised = True       'Member variables are in sync with table


Exit_Here:
        Exit Sub

Err_Trap:
        'HARD ERROR, NO ENTRY POINT
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "Transaction.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Sub

    Public Function SelectTransactions(ByRef LoanID As Integer) As Boolean
        'PURPOSE:   Select Transaction records of a Loan for the Grid, ordered by Period

        On Error GoTo Err_Trap

        ' Rows of the given loan come back in ascending Period order, so the first row is the
        ' earliest period.
        SQL = "SELECT * FROM Transactions WHERE LoanID = " & LoanID & " ORDER BY Period ASC;"

        NoMatch = EOF()
        ' A loan with no transactions returns False; otherwise the cursor moves to the first row
        ' with a full refresh and the function returns True.
        If Not NoMatch Then MoveFirst(IDBServer.PropertyRefresh.Refresh_All)

        SelectTransactions = Not NoMatch

Exit_Here:
        Exit Function

Err_Trap:
        ' Error routine here
        Err.Raise(vbObjectError + 10, "Transaction.SelectTransactions", "Data Engine Misbehaved on Select, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    Public Function DeleteTransactions(Optional ByRef LoanID As Integer = 0) As Boolean
        'PURPOSE: Delete records from the table based on a Loan ID
        'NOTES: Set several if required
        'RETURNS: True for Success, False for Failed

        Dim lngRecords As Integer

        ' Unlike Delete, a LoanID of 0 is not replaced by the object's own loan, so calling
        ' without an argument deletes the rows whose LoanID is 0.
        On Error GoTo Err_Trap

        'Delete Record by ID(s)
        gdbMain.Execute("DELETE FROM Transactions WHERE LoanID = " & LoanID, lngRecords)

        If Not TableTemp Is Nothing Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then TableTemp.Requery()
        End If

        'Check Results

        If lngRecords > 0 Then
            ' True when at least one row was removed; no Deleted event is raised for these bulk
            ' deletions.
            DeleteTransactions = True
        End If

Exit_Here:
        Exit Function

Err_Trap:
        'DATA ERROR
        Err.Raise(vbObjectError + 10, "Transaction.DeleteTransactions", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume Exit_Here
    End Function

    ''' <summary>
    ''' Stored as 0 or 1 in the TransactionType column by SaveMembers and cast back by
    ''' RefreshMembers, so these numbers must match the stored data.
    ''' </summary>
    Public Enum TransactionTypeEnum
        Credit_Transaction = 0
        Debit_Transaction = 1
    End Enum

    ''' <summary>
    ''' Stored as 0 to 2 in the TransactionInterest column; changing the numbers would misread
    ''' existing rows.
    ''' </summary>
    Public Enum TransactionInterestEnum
        No_Transaction_Interest = 0
        Default_Transaction_Interest = 1
        Fixed_Transaction_Interest = 2
    End Enum

End Class
