Imports ADODB


Module ADOMOD


#Region "Global Database Connection Objects"

    ''' <summary>
    ''' Module-wide connection slot; the helpers in this module take their connection as a ByRef
    ''' argument instead of reading this field.
    ''' </summary>
    Public gDB_ADO_DatabaseConnection As Connection

#End Region

#Region "Database Open and Close Functions"


    ''' <summary>
    ''' Creates a fresh Connection in the caller's variable and opens it with the given string, user
    ''' name, password and options. Because the parameter is ByRef, any object already in that
    ''' variable is replaced, not closed. The options default is -1, which is ADO's unspecified
    ''' value. The function returns 0 when Open raised no error and the connection reports
    ''' adStateOpen. Otherwise it returns the Err.Number that was raised.
    ''' </summary>
    Public Function gfIntDB_ADO_OpenDatabase(ByRef prDB_ADOConnection As Connection, ByVal pvStrConnectionString As String, Optional ByVal pvOptStrUserName As String = "", Optional ByVal pvOptStrPassword As String = "", Optional ByVal pvOptIntDB_ADO_Options As Int16 = -1) As Int16

        'PARAMETERS:                - Object:Connection.
        'pvStrConnectionString      - String. Path to the database file.
        'pvOptStrUsername           - String.Optional, Refers to username for that database. Default nothing indicates no username
        'pvOptStrPassword           - String.Optional, refers to password for that database. Default nothing indicates no password

        'UPDATED:                   - 5/2/03
        'VERSION:                   - 1


        'OPENS AN ADO CONNECTION TO A DATABASE and RETURNS AND INTEGER STATUS CODE

        'IntDB_ADO_Opened_Unsuccessfully = -1
        'IntDB_ADO_Opened_Successfully = 0
        'IntDB_ADO_Path_or_Pass_Through_Blank = -2

        gfIntDB_ADO_OpenDatabase = -1

        ' Resume Next turns every failure into an Err.Number check instead of an exception, so
        ' callers get status codes rather than thrown errors.
        On Error Resume Next

        'Set the new connection to indicate a new ADO Connection Object
        prDB_ADOConnection = New Connection

        'Set the connections string to blank
        prDB_ADOConnection.ConnectionString = ""

        'Temporary error reference indictaing whether error occured (true) or not (false)
        Dim intTemp_Error_Indicator As Int16

        'If no error occured (error = zero) then indicate that there is no error.
        'If an error did occur, indicate that there was an error
        '   AND
        'Set the return value to the error that occured while opening the connection
        If Err.Number = 0 Then
            ' An Int16 stores True as -1, and the later comparison with True converts back to -1,
            ' so the flag test works despite the numeric type.
            intTemp_Error_Indicator = True
        Else
            ' When creating the Connection object fails, the Open step is skipped and the raw
            ' error number is returned.
            gfIntDB_ADO_OpenDatabase = Err.Number
        End If

        'Clear any errors that occured while setting the connection to no connection string
        On Error GoTo 0

        'If an error did not occur and therefore error = zero then open the connection
        If intTemp_Error_Indicator = True Then

            'On Error, Carry out the following set of commands
            On Error Resume Next

            'Open the Connection
            prDB_ADOConnection.Open(pvStrConnectionString, pvOptStrUserName, pvOptStrPassword, pvOptIntDB_ADO_Options)

            'Flush any events
            Application.DoEvents()

            'If no error occured and therefore the error number is zero AND the database connection is open THEN connection is open THEN...
            If Err.Number = 0 And prDB_ADOConnection.State = ADODB.ObjectStateEnum.adStateOpen Then

                'indicate database has been opened successfully by setting that database has been opened successfully
                gfIntDB_ADO_OpenDatabase = 0

            Else

                'Otherwise an error has occured while opening the database
                'so indicate that the database has not been opened by setting return value as an error number
                gfIntDB_ADO_OpenDatabase = Err.Number

            End If

            'On Error, goto nearest error reference
            On Error GoTo 0

        End If


    End Function
    ''' <summary>
    ''' Closes any ADO object that has a Close method, such as a connection or a recordset. Because
    ''' the parameter is ByRef, it also sets the caller's variable to Nothing. Passing Nothing does
    ''' nothing and returns 0. If Close fails, the function returns Err.Number, but the variable is
    ''' still cleared because Resume Next continues to the next line.
    ''' </summary>
    Public Function gfIntDB_ADO_CloseObject(ByRef prDB_ADO_DatabaseObject As Object) As Int16


        'UPDATED ( and, from 27/1/03 Version 15):                        - 5/6/03
        'UPDATED ( and, from 26/7/02 Version 14 - intVB6_Conversion 1c):  - 4/12/02


        'Paste This Function into all projects you use ADO Object query and update commands in.

        'PARAMETERS:                - DAO: Database Object Name.

        'DETAILS:
        'SUMMARY:                   - CLOSEs A DATABASE OR RECORDSET

        '--------------------------------------------------------------------------------------------------------------------------
        '2 Changes To This Function:-
        '   A)  Changed From VB6_Conversion1c (26/7/02):-
        '               added status code to output function
        '   0)  Changed From Version 15 (27/1/03):-
        '               changed from 2 integer output variables (Close_Result,FunctionResult) to a single variable
        '               So that output result is assigned within function parameters
        '---------------------------------------------------------------------------------------------------------------------------
        'DATE OF UPDATE: 5/6/03


        On Error Resume Next ' Tell Visual Basic to Ignore Any Errors It Finds

        gfIntDB_ADO_CloseObject = -1

        'If DB_ADO_Object is set nothing then object is already closed
        If prDB_ADO_DatabaseObject Is Nothing = False Then

            'close and set object equal to nothing
            prDB_ADO_DatabaseObject.Close()
            ' Clearing the reference matches the Is Nothing test in
            ' gfLngDB_ADO_GetRecordCountOfRecordset, which reports -3 for a released recordset.
            prDB_ADO_DatabaseObject = Nothing ' If Is A Recordset

        End If

        'If an error did not occur then return Object closed sucessfully
        If Err.Number = 0 Then

            gfIntDB_ADO_CloseObject = 0

            'If error occured return the error
        Else

            gfIntDB_ADO_CloseObject = Err.Number

            'Return ADO Error

        End If

        On Error GoTo 0

        Exit Function

    End Function

#End Region

#Region "RecordSet Open Functions - Updated 2 jan '04 for Open Access"

    'UPDATE FOR OPEN ACCESS
    Public Function gfIntDB_ADO_OpenRecordSet(ByRef prDB_ADOConnection As Connection, ByRef prDB_ADORecordset As Recordset, ByVal pvStrRecordSource As String, Optional ByVal pvOptEnmCursorTypeEnum As CursorTypeEnum = CursorTypeEnum.adOpenStatic, Optional ByVal pvOptEnmLockTypeEnum As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal pvOptEnmDB_ADO_RecordSetOptions As IXVATOR_IntDB_ADO_RecordSetOptions = IXVATOR_IntDB_ADO_RecordSetOptions.adCmdText) As Int16

        'PARAMETERS:                                                        - ADO Connection Object
        'prDB_ADORecordset                                                  - ADO Recordset Object
        'pvStrRecordSource                                                  - String (Query name etc)
        'pvOptEnmCursorTypeEnum = CursorTypeEnum.adOpenStatic,              - ADO Cursor Type Enumeration (Optional Var)
        'pvOptEnmLockTypeEnum = LockTypeEnum.adLockUnspecified,             - ADO Lock Type Enumeration (Optional Var)
        'pvOptEnmDB_ADO_RecordSetOptions = IXVATOR_IntDB_ADO_RecordSetOptions.adCmdText - Command Type Enumeration


        'OPENS an Recordset - sets a global ADO Recordset
        'Returns Status Code as Integer

        'UPDATED:                   - 5/2/03
        'VERSION:                   - 1

        'STATUS CODES:---------------------------------------------------------------------------------------------------------------

        'enmIntDB_ADO_RecordSet_Opened_UnSuccessfully           = -1
        'enmIntDB_ADO_RecordSet_Opened_Successfully             =  0
        'enmIntDB_ADO_RecordSet_Sql_Blank                       = -2

        Dim intDB_ADO_RecordSet_Open As Int16, intDB_ADO_Close_Result As Int16

        ' Replaces the caller's recordset variable with a new Recordset and opens it on the given
        ' connection. Returns 0 when the recordset opens, and -2 for an empty record source, in
        ' which case Open is never tried. Any other failure returns Err.Number. After a failed
        ' open, the recordset is closed through gfIntDB_ADO_CloseObject, whose ByRef copy-back
        ' leaves the caller's variable Nothing.
        gfIntDB_ADO_OpenRecordSet = -1

        On Error Resume Next

        'Create an object reference to record set as an ADO Recordset
        prDB_ADORecordset = New Recordset

        If Err.Number = 0 Then
            ' Same Int16/True pattern as the connection helper: -1 means the object exists and
            ' opening may go ahead.
            intDB_ADO_RecordSet_Open = True
        Else
            gfIntDB_ADO_OpenRecordSet = Err.Number
        End If

        On Error GoTo 0

        'If the record source is blank then the recordset cannot be opened
        If intDB_ADO_RecordSet_Open = True Then
            ' Only an empty string is rejected; a record source made only of spaces is still
            ' passed to Open.
            If pvStrRecordSource = "" Then
                intDB_ADO_RecordSet_Open = False
                gfIntDB_ADO_OpenRecordSet = -2
            End If
        End If

        If intDB_ADO_RecordSet_Open = True Then

            On Error Resume Next

            ' DoEvents before and after a possibly slow Open lets the form's message queue run, so
            ' the UI repaints. It also means user events can run in the middle of this call.
            Application.DoEvents()

            'Open the Recordset
            prDB_ADORecordset.Open(pvStrRecordSource, prDB_ADOConnection, pvOptEnmCursorTypeEnum, pvOptEnmLockTypeEnum, pvOptEnmDB_ADO_RecordSetOptions)

            Application.DoEvents()

            If Err.Number = 0 And prDB_ADORecordset.State = ADODB.ObjectStateEnum.adStateOpen Then
                gfIntDB_ADO_OpenRecordSet = 0
            Else
                'If an error is returned then set function return value to error number and close the recordset
                gfIntDB_ADO_OpenRecordSet = Err.Number
                ' Closing through the shared helper releases the half-opened object and sets the
                ' caller's variable to Nothing, so a failed call never hands back a recordset that
                ' looks usable.
                intDB_ADO_Close_Result = gfIntDB_ADO_CloseObject(prDB_ADORecordset)
            End If

            On Error GoTo 0

        End If

    End Function
    ''' <summary>
    ''' Runs a statement with Connection.Execute and discards any recordset it returns. Returns 0
    ''' when no error is raised and Err.Number otherwise, so a statement that affects zero rows
    ''' still counts as success.
    ''' </summary>
    Public Function gfIntDB_ADO_ExecuteSQL(ByRef prDB_ADOConnection As Connection, ByVal pvStrRecordSource As String) As Int16
        'PARAMETERS:                                                        - ADO Connection Object
        'pvStrRecordSource                                                  - String (SQL statement etc)


        'EXECUTES an SQL statement against the connection
        'Returns Status Code as Integer

        'UPDATED:                   - 5/2/03
        'VERSION:                   - 1

        'STATUS CODES:---------------------------------------------------------------------------------------------------------------

        'EnmIntDB_ADO_Query_Unsuccessful                        = -1
        'EnmIntDB_ADO_Query_Successful                          =  0

        gfIntDB_ADO_ExecuteSQL = -1

        On Error Resume Next

        ' Lets pending UI messages run around the statement, the same as the recordset opener
        ' does.
        Application.DoEvents()

        prDB_ADOConnection.Execute(pvStrRecordSource)

        Application.DoEvents()

        If Err.Number = 0 Then
            gfIntDB_ADO_ExecuteSQL = 0
        Else
            'If an error is returned then set function return value to error number
            gfIntDB_ADO_ExecuteSQL = Err.Number
        End If

        On Error GoTo 0

    End Function
    ''' <summary>
    ''' Returns a row count or a negative status: -3 when the recordset is Nothing, -5 when the
    ''' provider reports RecordCount as -1, and 0 for an empty set. Otherwise it moves to the last
    ''' row so the count is complete, reads RecordCount, and moves back to the first row. Example: a
    ''' 12-row set positioned on row 5 returns 12 and is left on row 1.
    ''' </summary>
    Public Function gfLngDB_ADO_GetRecordCountOfRecordset(ByRef prDB_ADORecordset As Recordset) As Int32

        'UPDATED ( and, from 27/1/03 Version 15):                        - 5/2/03


        'Paste This Function into all projects you use ADO Object query and update commands in.

        'PARAMETERS:                - DAO: Database Recordset (Pass Through By Reference)
        'DETAILS:
        'SUMMARY:                   - Obtains Recordcount of database that referes to number of records in recordset
        'RETURNS:
        '--------------------------------------------------------------------------------------------------------------------------
        '2 Changes To This Function:-
        'A)  Changed From VB6_Conversion1c (26/7/02):-
        '       added status code to output function
        '0)  Changed From Version 15 (27/1/03):-
        '       changed from 2 integer output variables (Close_Result,FunctionResult) to a single variable
        '       So that output result is assigned within function parameters
        '---------------------------------------------------------------------------------------------------------------------------
        'DATE OF UPDATE: 5/2/03


        'STATUS CODES:---------------------------------------------------------------------------------------------------------------
        ' enmIntDB_ADO_Recordset_RecordCountZero                     = 0
        ' enmIntDB_ADO_Recordset_ObjectIsNothing                     = -3
        ' enmIntDB_ADO_Recordset_CannotObtainRecordCount             = -5
        Dim lintFunctionResult As Int32, lintFunctionSuccess As Int16

        ' lintFunctionSuccess stays -1 only while no early status has been chosen, and it gates
        ' the counting block below.
        lintFunctionResult = 0
        lintFunctionSuccess = -1

        'If Recordset Object is nothing then return object is nothing
        If prDB_ADORecordset Is Nothing Then
            ' Status values come from IXVATOR_DB_ADO_Recordset_Status, so callers can compare the
            ' result against that enum.
            lintFunctionResult = IXVATOR_DB_ADO_Recordset_Status.EnmIntDB_ADO_Recordset_ObjectIsNothing
            lintFunctionSuccess = 0

            'If returns record count of -1 then ADO cannot obtain record count
        ElseIf prDB_ADORecordset.RecordCount = -1 Then
            lintFunctionResult = IXVATOR_DB_ADO_Recordset_Status.EnmIntDB_ADO_Recordset_CannotObtainRecordCount
            lintFunctionSuccess = 0

        End If

        'UPDATED ( and, from 27/1/03 Version 15) RecordCount
        If lintFunctionSuccess = -1 Then

            'Set record count
            'Move to Last Record
            'Get Recordcount
            'Move back to first record

            '- As Record Count always returns the wrong amount of records have to do following: -
            'If recordcount is zero (no records) then set function result to zero
            If prDB_ADORecordset.RecordCount = 0 Then

                'Return zero records
                lintFunctionSuccess = 0
                ' An empty recordset has no last row, so MoveLast is avoided on this path.
                lintFunctionResult = 0

                'Else Has Records
            Else

                'Move To Last Record
                prDB_ADORecordset.MoveLast()

                'Get recordcount
                lintFunctionResult = prDB_ADORecordset.RecordCount

                'Move Back To First Record
                prDB_ADORecordset.MoveFirst()

            End If

        End If

        ' Counts and status codes share one range of values: 0 is a real empty result, and any
        ' negative number is a status, never a count.
        gfLngDB_ADO_GetRecordCountOfRecordset = lintFunctionResult


    End Function
    ''' <summary>
    ''' With no type given (VariantType.Empty), returns the field's value, or Nothing for DBNull.
    ''' With a type given, DBNull becomes a typed default: 0 for the numeric types, the zero date for Date, "" for
    ''' String, and False for Boolean. Non-null strings come back trimmed. Example: a NULL column
    ''' read as VariantType.String gives "", and "  ABC  " gives "ABC".
    ''' </summary>
    Public Function GetField(ByRef varField As Field, Optional ByRef intType As Integer = VariantType.Empty) As Object
        ' Returns a field from the database as a variant
        ' varField - Field to return
        ' intType - Field type - if you're not sure what type the field is then
        '           ommit this argument - only use when you want to get a specific type

        Select Case intType
            Case VariantType.Empty
                ' Type is unknown we will let VB and ADO handle the type
                ' Check to see if data is DBNull
                If Not IsDBNull(varField.Value) Then
                    ' The result is assigned only when the value is not DBNull, so a null column
                    ' leaves it Nothing.
                    GetField = varField.Value
                End If
            Case Else
                ' We know what type the field is so make sure that the type
                ' of DBNull variant we convert it to is the same
                If IsDBNull(varField.Value) Then
                    Select Case intType
                        Case VariantType.Short : GetField = 0
                        Case VariantType.Integer : GetField = 0
                        Case VariantType.Single : GetField = 0
                        Case VariantType.Double : GetField = 0
                        Case VariantType.Decimal : GetField = 0
                        ' A null Date comes back as the zero date (30 December 1899).
                        Case VariantType.Date : GetField = Date.FromOADate(0)
                        Case VariantType.String : GetField = ""
                        Case VariantType.Boolean : GetField = False
                        ' Object and any unlisted types pass DBNull through unchanged.
                        Case VariantType.Object : GetField = varField.Value
                        Case VariantType.Byte : GetField = 0
                        Case Else : GetField = varField.Value
                    End Select
                Else
                    Select Case intType
                        ' Only strings are trimmed; every other type returns the raw value.
                        Case VariantType.String : GetField = Trim(CStr(varField.Value))
                        Case Else : GetField = varField.Value
                    End Select
                End If

        End Select

    End Function
    ''' <summary>
    ''' Writes varData into varField. When a type is given, DBNull becomes the typed default (0, ""
    ''' or False), so a typed null never reaches the column. Strings are trimmed and cut to the
    ''' field's ActualSize. When no type is given, the value finally stored is varData unchanged.
    ''' </summary>
    Public Sub PutField(ByRef varField As Field, ByRef varData As Object, Optional ByRef varType As Integer = VariantType.Empty)
        ' This sub complements the GetField by putting varData in varField
        ' varField - field to put the value in
        ' varData - the data you want to put in the field
        ' varType - the type of the data

        If Not varType = VariantType.Empty And Not IsDBNull(varType) Then
            ' Object and unlisted types store DBNull as it is; the listed types store their
            ' default instead.
            If IsDBNull(varData) Then
                ' We need to see what type the field is to make sure that 
                ' we put a DBNull variant of the same type in
                Select Case varType
                    Case VariantType.Short : varField.Value = 0
                    Case VariantType.Integer : varField.Value = 0
                    Case VariantType.Single : varField.Value = 0
                    Case VariantType.Double : varField.Value = 0
                    Case VariantType.Decimal : varField.Value = 0
                    Case VariantType.Date : varField.Value = 0
                    Case VariantType.String : varField.Value = ""
                    Case VariantType.Boolean : varField.Value = False
                    Case VariantType.Object : varField.Value = varData
                    Case VariantType.Byte : varField.Value = 0
                    Case Else : varField.Value = varData
                End Select
            Else
                Select Case varType
                    ' Left with DefinedSize cuts the text to the length the column holds.
                    ' For example, a DefinedSize of 4 turns "  ABCDEF " into "ABCD".
                    Case VariantType.String : varField.Value = Left(Trim(CStr(varData)), varField.DefinedSize)
                    Case Else : varField.Value = varData
                End Select
            End If
        Else
            ' Putfield type isn't specified so let ado and VB convert the type
            ' Therefore we need to make sure that the varData var is of the same
            ' type as the filed
            If varField.Type = DataTypeEnum.adChar Then
                ' We're putting in a text so assume that varData isn't really a
                ' string

                ' First right trim the data now to get rid off any trailing zeros
                varField.Value = Left(Trim(CStr(varData)), varField.DefinedSize)
                varField.Value = varData
            Else
                varField.Value = varData
            End If
        End If

    End Sub

#Region "Initialise RS and Related Functions"

    Public Const DB_BIT_TRUE As Byte = 1
    Public Const DB_BIT_FALSE As Byte = 0

    ''' <summary>
    ''' Creates the recordset only when the caller's variable is Nothing, so repeated calls reuse
    ''' one object. Each call then binds it to gdbMain with a client-side cursor and optimistic
    ''' locking, before any Open.
    ''' </summary>
    Public Sub InitialiseRS(ByRef RecordSet As ADODB.Recordset)

        'Settings for the read and report functions
        'This method creates a new ADO recordset and initialises its
        'Settings for reporting functions
        'This method is called often, but because it includes a function to test weather the recordset has already been declared

        If RecordSet Is Nothing Then RecordSet = New ADODB.Recordset

        With RecordSet

            ' gdbMain must already hold the application's connection; nothing in this module
            ' assigns it.
            .ActiveConnection = gdbMain

            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .CursorType = ADODB.CursorTypeEnum.adOpenDynamic
            .LockType = ADODB.LockTypeEnum.adLockOptimistic

        End With

    End Sub
    ''' <summary>
    ''' Returns True when gdbMain's connection string contains MSDASQL anywhere, as in
    ''' "Provider=MSDASQL;DSN=x". Returns False when gdbMain is Nothing or the text is absent.
    ''' </summary>
    Public Function IsMSDASQLProvider() As Boolean

        ' Exiting here leaves the default result of False.
        If gdbMain Is Nothing Then Exit Function

        Dim lstrConnStr As String

        lstrConnStr = gdbMain.ConnectionString

        If InStr(1, lstrConnStr, "MSDASQL") > 0 Then
            IsMSDASQLProvider = True
        End If


    End Function

#End Region

#End Region

#Region "STATUS ENUMERATIONS"
    ''' <summary>
    ''' The open and close codes both use 0 and -1, so a value alone doesn't tell which operation
    ''' produced it.
    ''' </summary>
    Public Enum IXVATOR_DB_ADO_Database_Status
        EnmIntDB_ADO_Opened_Successfully = 0
        EnmIntDB_ADO_Opened_Unsuccessfully = -1
        EnmIntDB_ADO_Path_or_Pass_Through_Blank = -2
        EnmIntDB_ADO_Name_Blank = -3

        EnmIntDB_ADO_Object_Closed_Successfully = 0
        EnmIntDB_ADO_Object_Closed_Unsuccessfully = -1
    End Enum
    Public Enum IXVATOR_DB_ADO_QueryExecute_Status
        EnmIntDB_ADO_Query_Unsuccessful = -1
        EnmIntDB_ADO_Query_Successful = 0

    End Enum
    ''' <summary>
    ''' RecordCountZero and Opened_Successfully are both 0; -3 and -5 are the statuses the
    ''' record-count helper returns.
    ''' </summary>
    Public Enum IXVATOR_DB_ADO_Recordset_Status
        EnmIntDB_ADO_RecordSet_Opened_UnSuccessfully = -1
        EnmIntDB_ADO_RecordSet_Opened_Successfully = 0
        EnmIntDB_ADO_RecordSet_Sql_Blank = -2

        'Used in Get record count of recordset
        EnmIntDB_ADO_Recordset_RecordCountZero = 0
        EnmIntDB_ADO_Recordset_ObjectIsNothing = -3
        EnmIntDB_ADO_Recordset_CannotObtainRecordCount = -5

    End Enum
    ''' <summary>
    ''' gfIntDB_ADO_OpenRecordSet passes this value unchanged as the Options argument of
    ''' Recordset.Open; its default is adCmdText.
    ''' </summary>
    Public Enum IXVATOR_IntDB_ADO_RecordSetOptions

        adCmdText = 1
        adCmdTable = 2
        adCmdTableDirect = 512
        adStoredProc = 4
        adCmdUnknown = 8
        adCommandFile = 256
        asFetchAsync = 32

    End Enum

#End Region

End Module
