Option Strict Off
Option Explicit On
Imports ADODB
Public Class LoanDefault
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Table name handed to the base class in New. The SQL strings below spell out LoanDefaults
    ''' literally, so renaming the table means changing both.
    ''' </summary>
    Private Const cstTableName As String = "LoanDefaults"
    ''' <summary>
    ''' Ends with "WHERE " and a space, so it only forms a complete statement once a condition is
    ''' appended to it.
    ''' </summary>
    Private Const cstDefaultQuery As String = "SELECT * FROM LoanDefaults WHERE "

    ''' <summary>
    ''' Key of the row this object maps to. Zero means the preset has never been stored. IsNew tests
    ''' this value, and Load, Exists, Delete and Kill fall back to it when they are given no ID.
    ''' </summary>
    Private mlngDefaultID As Integer

    Private mstrName As String
    Private mcurAmount As Decimal
    Private mlngPeriods As Integer
    Private menuCollection As Loan.PeriodEnum
    Private mintCollectionDays As Short
    Private mblnInterestOnly As Boolean

    Private mdblInterestRate As Double
    Private menuInterestMethod As Loan.InterestMethodEnum
    Private menuInterestFrom As Loan.InterestStartFromEnum
    Private mlngInterestProfileID As Integer '   New Interest Profile

    Private menuFinalInstallmentInterestMode As Loan.InterestModeEnum
    Private mdblFinalInstallmentInterestRate As Double

    Private menuInstallmentRounding As Loan.InstallmentRoundingMethodEnum
    Private menuInstallmentDue As Loan.InstallmentDueEnum

    Private mintAPRRounding As Short

    Private menuYearType As Loan.YearTypeEnum

    Private mblnShowCurrencySymbol As Boolean
    Private mstrCurrencySymbol As String
    Private mintDecimalPlaces As Short
    Private mstrDecimalSymbol As String
    Private mstrZeroListSpecifier As String

    ''' <summary>
    ''' Marks the preset chosen as the default. ClearDefaults turns the flag off across the whole
    ''' table, and SelectDefault looks for the row where it is set.
    ''' </summary>
    Private mblnFirstDefault As Boolean

    ''' <summary>
    ''' Copied to and from the DateStamp column like any other member. Nothing in this class sets it
    ''' on its own.
    ''' </summary>
    Private mdteDateStamp As Date

    ''' <summary>
    ''' Refresh follows every member read, Loaded or NotFound come from Load, NotSaved means
    ''' SaveChanges refused to write, and Changed comes only from ClearDefaults.
    ''' </summary>
    Public Event Refresh()
    Public Event NotFound()
    Public Event NotSaved()
    Public Event Loaded()
    Public Event Saved()
    Public Event Added()
    Public Event Deleted()
    Public Event Changed()


    ''' <summary>
    ''' The base class works against TableName and DefaultQuery, so they are set first. Starting
    ''' unsynchronised means SaveChanges raises NotSaved and writes nothing until Load,
    ''' RefreshMembers or AddNew has tied the object to a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        TableName = cstTableName
        DefaultQuery = cstDefaultQuery

        IsDirty = False
        IsSynchronised = False

    End Sub


    ''' <summary>
    ''' Changing DefaultID retargets Load, Exists, Delete and Kill when they are called without an
    ''' ID. Setting it to zero makes IsNew true, so Update inserts a new row. SaveMembers never
    ''' writes this value to the table.
    ''' </summary>
    Public Property DefaultID() As Integer
        Get
            DefaultID = mlngDefaultID
        End Get
        Set(ByVal Value As Integer)
            mlngDefaultID = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Every setter in this class marks the object dirty, even when the new value equals the old
    ''' one. SaveChanges without ForceUpdate writes only when that flag is set.
    ''' </summary>
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property Amount() As Decimal
        Get
            Amount = mcurAmount
        End Get
        Set(ByVal theValue As Decimal)
            mcurAmount = theValue
            SetIsDirty(True)
        End Set
    End Property


    Public Property Collection() As Loan.PeriodEnum
        Get
            Collection = menuCollection
        End Get
        Set(ByVal theValue As Loan.PeriodEnum)
            menuCollection = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property CollectionDays() As Short
        Get
            CollectionDays = mintCollectionDays
        End Get
        Set(ByVal Value As Short)
            mintCollectionDays = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestOnly() As Boolean
        Get
            InterestOnly = mblnInterestOnly
        End Get
        Set(ByVal theValue As Boolean)
            mblnInterestOnly = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestMethod() As Loan.InterestMethodEnum
        Get
            InterestMethod = menuInterestMethod
        End Get
        Set(ByVal theValue As Loan.InterestMethodEnum)
            menuInterestMethod = theValue
            SetIsDirty(True)
        End Set
    End Property


    Public Property InterestFrom() As Loan.InterestStartFromEnum
        Get
            InterestFrom = menuInterestFrom
        End Get
        Set(ByVal theValue As Loan.InterestStartFromEnum)
            menuInterestFrom = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property InterestRate() As Double
        Get
            InterestRate = mdblInterestRate
        End Get
        Set(ByVal theValue As Double)
            mdblInterestRate = theValue
            SetIsDirty(True)
        End Set
    End Property


    Public Property Periods() As Integer
        Get
            Periods = mlngPeriods
        End Get
        Set(ByVal theValue As Integer)
            mlngPeriods = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property FinalInstallmentInterestRate() As Double
        Get
            FinalInstallmentInterestRate = mdblFinalInstallmentInterestRate
        End Get
        Set(ByVal theValue As Double)
            mdblFinalInstallmentInterestRate = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property FinalInstallmentInterestMode() As Loan.InterestModeEnum
        Get
            FinalInstallmentInterestMode = menuFinalInstallmentInterestMode
        End Get
        Set(ByVal theValue As Loan.InterestModeEnum)
            menuFinalInstallmentInterestMode = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property InstallmentRounding() As Loan.InstallmentRoundingMethodEnum
        Get
            InstallmentRounding = menuInstallmentRounding
        End Get
        Set(ByVal Value As Loan.InstallmentRoundingMethodEnum)
            menuInstallmentRounding = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property InstallmentDue() As Loan.InstallmentDueEnum
        Get
            InstallmentDue = menuInstallmentDue
        End Get
        Set(ByVal theValue As Loan.InstallmentDueEnum)
            menuInstallmentDue = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property APRRounding() As Short
        Get
            APRRounding = mintAPRRounding
        End Get
        Set(ByVal theValue As Short)
            mintAPRRounding = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property YearType() As Loan.YearTypeEnum
        Get
            YearType = menuYearType
        End Get
        Set(ByVal theValue As Loan.YearTypeEnum)
            menuYearType = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property ShowCurrencySymbol() As Boolean
        Get
            ShowCurrencySymbol = mblnShowCurrencySymbol
        End Get
        Set(ByVal Value As Boolean)
            mblnShowCurrencySymbol = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property DecimalPlaces() As Short
        Get
            DecimalPlaces = mintDecimalPlaces
        End Get
        Set(ByVal theValue As Short)
            mintDecimalPlaces = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property DecimalSymbol() As String
        Get
            DecimalSymbol = mstrDecimalSymbol
        End Get
        Set(ByVal Value As String)
            mstrDecimalSymbol = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property CurrencySymbol() As String
        Get
            CurrencySymbol = mstrCurrencySymbol
        End Get
        Set(ByVal Value As String)
            mstrCurrencySymbol = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property ZeroListSpecifier() As String
        Get
            ZeroListSpecifier = mstrZeroListSpecifier
        End Get
        Set(ByVal Value As String)
            mstrZeroListSpecifier = Value
            SetIsDirty(True)
        End Set
    End Property


    Public Property InterestProfileID() As Integer
        Get
            InterestProfileID = mlngInterestProfileID
        End Get
        Set(ByVal theValue As Integer)
            mlngInterestProfileID = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property FirstDefault() As Boolean
        Get
            FirstDefault = mblnFirstDefault
        End Get
        Set(ByVal theValue As Boolean)
            mblnFirstDefault = theValue
            SetIsDirty(True)
        End Set
    End Property

    Public Property DateStamp() As Date
        Get
            DateStamp = mdteDateStamp
        End Get
        Set(ByVal theValue As Date)
            mdteDateStamp = theValue
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' True only for an ID of zero. AddNew fills the ID from the stored row, so a preset stays new
    ''' until its first insert. Update uses this to choose between inserting and saving.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        Get
            IsNew = IIf((mlngDefaultID = 0), True, False)
        End Get
    End Property

    ''' <summary>
    ''' The parameter is ByRef, so when the caller passes zero, their variable receives the current
    ''' ID. Example: with mlngDefaultID = 7, calling Load(x) where x = 0 searches "DefaultID = 7"
    ''' and leaves x at 7.
    ''' </summary>
    Public Function Load(Optional ByRef DefaultID As Integer = 0) As Boolean
        On Error GoTo LoadVer

        ' Reopens the table when the recordset was never created or is closed (State 0), so the
        ' search below always runs against an open table.
        If TableTemp Is Nothing Then Call OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call OpenTable()

        If DefaultID = 0 Then
            DefaultID = Me.mlngDefaultID
        End If

        ' ADO's MoveFirst fails on an empty recordset. An empty table therefore returns False here
        ' without raising NotFound and without changing IsSynchronised.
        If TableTemp.BOF And TableTemp.EOF Then
            Exit Function
        End If

        ' ADO's Find searches forward from the current record, so the cursor is moved to the top
        ' first to search the whole table. When nothing matches, Find leaves the cursor at
        ' end-of-file, and the EOF check picks that up.
        TableTemp.MoveFirst()
        TableTemp.Find("DefaultID = " & CStr(DefaultID))
        NoMatch = EOF()

        ' On a match the row becomes the object's state and IsDirty is cleared, so any unsaved
        ' property changes are dropped. On a miss the members keep their old values, but the
        ' object is marked unsynchronised.
        If Not NoMatch Then
            Call RefreshMembers()
            Load = True
            IsSynchronised = True
            IsDirty = False
            RaiseEvent Loaded()
        Else
            RaiseEvent NotFound()
            Load = False
            IsSynchronised = False
        End If

LoadExit:
        Exit Function

LoadVer:
        ' Any failure is re-raised as a numbered object error that carries the original number and
        ' description. Every method in this class follows this pattern with its own offset.
        Err.Raise(vbObjectError + 8, "LoanDefault.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume LoadExit

    End Function

    ''' <summary>
    ''' Runs a separate query through gdbMain, so the TableTemp cursor and the members stay where
    ''' they were; only NoMatch changes. As in Load, a zero ID falls back to the current one and is
    ''' written back to the caller.
    ''' </summary>
    Public Function Exists(Optional ByRef DefaultID As Integer = 0) As Boolean
        ' DESCRIPTION:  See if a record exists

        On Error GoTo ExistsVer
        Dim objTemp As ADODB.Recordset

        If DefaultID = 0 Then
            DefaultID = Me.mlngDefaultID
        End If

        objTemp = gdbMain.Execute("SELECT DISTINCT DefaultID FROM LoanDefaults WHERE DefaultID = " & CStr(DefaultID))

        ' BOF and EOF both true is ADO's sign of an empty result, meaning no row has that ID.
        If objTemp.BOF And objTemp.EOF Then
            NoMatch = True
        Else
            NoMatch = False
        End If

        Exists = Not NoMatch

ExistsExit:
        ' Errors are ignored during cleanup, so closing and disposing the temporary recordset
        ' cannot hide the result or the error being raised.
        On Error Resume Next
        objTemp.Close()
        CObj(objTemp).dispose()
        Exit Function

ExistsVer:
        Err.Raise(vbObjectError + 18, "LoanDefault.Exists", "Data Engine Misbehaved on Exists, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ExistsExit

    End Function

    ''' <summary>
    ''' Copies whichever row TableTemp is positioned on into the members; callers such as Load
    ''' position the cursor first. IsDirty is not checked, so unsaved property changes are
    ''' overwritten.
    ''' </summary>
    Public Overrides Sub RefreshMembers(Optional ByRef QuickRefresh As Boolean = False)
        On Error GoTo RefreshMembersVer


        ' With no current row, the members keep their values and IsSynchronised is left as it was.
        If TableTemp.BOF Or TableTemp.EOF Then
            Exit Sub
        End If

        With TableTemp

            mlngDefaultID = GetField(.Fields.Item("DefaultID"), DataTypeEnum.adInteger)
            mstrName = GetField(.Fields.Item("Name"), DataTypeEnum.adBSTR)

            mcurAmount = GetField(.Fields.Item("Amount"), DataTypeEnum.adDecimal)
            menuCollection = GetField(.Fields.Item("Collection"), DataTypeEnum.adSmallInt)
            mintCollectionDays = GetField(.Fields.Item("CollectionDays"), DataTypeEnum.adSmallInt)
            mlngPeriods = GetField(.Fields.Item("Periods"), DataTypeEnum.adInteger)
            ' Each value passes through GetField with the ADO type of its column. Enum members are
            ' read from small-integer columns.
            menuFinalInstallmentInterestMode = CType(GetField(.Fields.Item("FinalInstallmentInterestMode"), DataTypeEnum.adSmallInt), Loan.InterestModeEnum)
            mdblFinalInstallmentInterestRate = CType(GetField(.Fields.Item("FinalInstallmentInterestRate"), DataTypeEnum.adDouble), Double)
            menuInstallmentRounding = GetField(.Fields.Item("InstallmentRounding"), DataTypeEnum.adSmallInt)
            menuInstallmentDue = GetField(.Fields.Item("InstallmentDue"), DataTypeEnum.adSmallInt)
            mintAPRRounding = GetField(.Fields.Item("APRRounding"), DataTypeEnum.adSmallInt)
            mblnInterestOnly = GetField(.Fields.Item("InterestOnly"), DataTypeEnum.adBoolean)
            menuInterestFrom = GetField(.Fields.Item("InterestFrom"), DataTypeEnum.adSmallInt)
            menuInterestMethod = GetField(.Fields.Item("InterestMethod"), DataTypeEnum.adSmallInt)
            mdblInterestRate = GetField(.Fields.Item("InterestRate"), DataTypeEnum.adDouble)
            mlngInterestProfileID = GetField(.Fields.Item("InterestProfileID"), DataTypeEnum.adInteger)
            menuYearType = GetField(.Fields.Item("YearType"), DataTypeEnum.adSmallInt)
            mblnShowCurrencySymbol = CType(GetField(.Fields.Item("ShowCurrencySymbol"), DataTypeEnum.adBoolean), Boolean)
            mintDecimalPlaces = CType(GetField(.Fields.Item("DecimalPlaces"), DataTypeEnum.adSmallInt), Short)
            mstrDecimalSymbol = CType(GetField(.Fields.Item("DecimalSymbol"), DataTypeEnum.adBSTR), String)
            mstrCurrencySymbol = CType(GetField(.Fields.Item("CurrencySymbol"), DataTypeEnum.adBSTR), String)
            mstrZeroListSpecifier = CType(GetField(.Fields.Item("ZeroListSpecifier"), DataTypeEnum.adBSTR), String)
            mblnFirstDefault = CType(GetField(.Fields.Item("FirstDefault"), DataTypeEnum.adBoolean), Boolean)
            mdteDateStamp = CType(GetField(.Fields.Item("DateStamp"), DataTypeEnum.adDate), Date)

        End With

        IsSynchronised = True

        RaiseEvent Refresh()

RefreshMembersExit:
        Exit Sub

RefreshMembersVer:
        ' When the global ignore flag is set, a field that fails to read is skipped. The copy then
        ' continues with the next field, and that member keeps its earlier value.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 13, "LoanDefault.RefreshMembers", "Data Engine Misbehaved on RefreshMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume RefreshMembersExit

    End Sub

    ''' <summary>
    ''' New presets are inserted, and the result is True when AddNew returns a nonzero ID. Existing
    ''' presets are saved by forcing SaveChanges. IsSynchronised must be set first, or SaveChanges
    ''' would refuse with NotSaved.
    ''' </summary>
    Public Function Update() As Boolean
        On Error GoTo UpdateVer

        If TableTemp Is Nothing Then Call OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call OpenTable()

        If IsNew Then
            Update = (AddNew() <> 0)
        Else
            Me.IsSynchronised = True
            SaveChanges(True)
            Update = Not NoMatch
        End If

UpdateExit:
        Exit Function

UpdateVer:
        Err.Raise(vbObjectError + 10, "LoanDefault.Update", "Data Engine Misbehaved on Update, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume UpdateExit

    End Function


    ''' <summary>
    ''' Deletes with SQL rather than through the cursor, then requeries an open TableTemp so it no
    ''' longer shows the row. Returns True and raises Deleted only when exactly one row was removed;
    ''' an unknown ID returns False. A zero ID falls back to the current one and is written back to
    ''' the caller.
    ''' </summary>
    Public Function Delete(Optional ByRef DefaultID As Integer = 0) As Boolean
        Dim lngRecordCount As Integer
        On Error GoTo DeleteVer

        If DefaultID = 0 Then
            DefaultID = mlngDefaultID
        End If

        gdbMain.Execute("DELETE FROM LoanDefaults WHERE DefaultID = " & CStr(DefaultID), lngRecordCount)

        If (Not TableTemp Is Nothing) Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRecordCount = 1 Then
            Delete = True
            RaiseEvent Deleted()
        End If

DeleteExit:
        Exit Function

DeleteVer:
        Err.Raise(vbObjectError + 10, "LoanDefault.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteExit

    End Function

    ''' <summary>
    ''' Empties the whole table. Returns True when at least one row was removed and False for a
    ''' table that was already empty. Raises no event.
    ''' </summary>
    Public Function DeleteAll() As Boolean
        Dim lngRecordCount As Integer
        On Error GoTo DeleteAllVer

        gdbMain.Execute("DELETE FROM LoanDefaults", lngRecordCount)

        If (Not TableTemp Is Nothing) Then
            If TableTemp.State = ADODB.ObjectStateEnum.adStateOpen Then
                TableTemp.Requery()
            End If
        End If

        If lngRecordCount > 0 Then
            DeleteAll = True
        End If

DeleteAllExit:
        Exit Function

DeleteAllVer:
        Err.Raise(vbObjectError + 10, "LoanDefault.DeleteAll", "Data Engine Misbehaved on DeleteAll, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume DeleteAllExit

    End Function

    ''' <summary>
    ''' Removes the row through the TableTemp cursor instead of SQL. It uses the same empty-table
    ''' guard and top-then-Find search as Load. The members are not cleared, so the object still
    ''' holds the deleted preset's values and ID.
    ''' </summary>
    Public Function Kill(Optional ByRef DefaultID As Integer = 0) As Boolean
        On Error GoTo KillVer

        If TableTemp Is Nothing Then Call Me.OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call Me.OpenTable()

        If DefaultID = 0 Then
            DefaultID = Me.mlngDefaultID
        End If

        If Me.TableTemp.BOF And Me.TableTemp.EOF Then
            Exit Function
        End If

        Me.TableTemp.MoveFirst()

        Me.TableTemp.Find("DefaultID = " & CStr(DefaultID))

        If Not EOF() Then
            Me.TableTemp.Delete()
            Kill = True
            RaiseEvent Deleted()
        End If

KillExit:
        Exit Function

KillVer:
        Err.Raise(vbObjectError + 10, "LoanDefault.Kill", "Data Engine Misbehaved on Kill, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume KillExit

    End Function

    ''' <summary>
    ''' Inserts the members as a new row and returns its DefaultID. The ID is read after Update
    ''' while the new row is still current, so it is the value the table stored. Listeners receive
    ''' Saved and then Added.
    ''' </summary>
    Public Function AddNew() As Integer
        On Error GoTo AddNewVer

        If TableTemp Is Nothing Then Call OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call OpenTable()

        TableTemp.AddNew()

        SaveMembers()

        TableTemp.Update()
        mlngDefaultID = GetField(TableTemp.Fields.Item("DefaultID"), DataTypeEnum.adInteger)

        AddNew = mlngDefaultID
        IsDirty = False
        RaiseEvent Saved()
        RaiseEvent Added()

AddNewExit:
        Exit Function

AddNewVer:
        Err.Raise(vbObjectError + 3, "LoanDefault.AddNew", "Data Engine Misbehaved on AddNew, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume AddNewExit

    End Function

    ''' <summary>
    ''' Writes only when the object is synchronised and is either dirty or forced. Without
    ''' ForceUpdate it saves into whatever row TableTemp is on, so the cursor must still be on this
    ''' preset's row. With ForceUpdate it first searches for mlngDefaultID.
    ''' </summary>
    Public Sub SaveChanges(Optional ByRef ForceUpdate As Boolean = False)
        On Error GoTo SaveChangesVer

        If TableTemp Is Nothing Then Call OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call OpenTable()

        If Not IsSynchronised Then
            RaiseEvent NotSaved()
            Exit Sub
        End If

        If (IsDirty = True) Or (ForceUpdate = True) Then

            If ForceUpdate Then
                TableTemp.MoveFirst()
                TableTemp.Find("DefaultID = " & CStr(mlngDefaultID))
            End If

            ' If the forced search found nothing, or the cursor is past the end, nothing is
            ' written and no event is raised.
            NoMatch = EOF()

            If NoMatch = False Then

                SaveMembers()
                TableTemp.Update()
                IsDirty = False
                RaiseEvent Saved()
            End If
        End If

SaveChangesExit:
        Exit Sub

SaveChangesVer:
        Err.Raise(vbObjectError + 4, "LoanDefault.SaveChanges", "Data Engine Misbehaved on SaveChanges, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SaveChangesExit

    End Sub

    ''' <summary>
    ''' Copies every member except DefaultID into the current recordset row. The caller must be
    ''' inside AddNew or positioned on an existing row, and must call Update afterwards to store the
    ''' row.
    ''' </summary>
    Private Sub SaveMembers()
        On Error GoTo SaveMembersVer

        With TableTemp
            PutField(.Fields.Item("Name"), mstrName, 0)

            PutField(.Fields.Item("Amount"), mcurAmount, 0)
            PutField(.Fields.Item("Collection"), menuCollection, 0)
            PutField(.Fields.Item("CollectionDays"), mintCollectionDays, 0)
            PutField(.Fields.Item("Periods"), mlngPeriods, 0)
            PutField(.Fields.Item("FinalInstallmentInterestMode"), menuFinalInstallmentInterestMode, 0)
            PutField(.Fields.Item("FinalInstallmentInterestRate"), mdblFinalInstallmentInterestRate, 0)
            PutField(.Fields.Item("InstallmentRounding"), menuInstallmentRounding, 0)
            PutField(.Fields.Item("InstallmentDue"), menuInstallmentDue, 0)
            PutField(.Fields.Item("APRRounding"), mintAPRRounding, 0)
            PutField(.Fields.Item("InterestOnly"), mblnInterestOnly, 0)
            PutField(.Fields.Item("InterestFrom"), menuInterestFrom, 0)
            PutField(.Fields.Item("InterestMethod"), menuInterestMethod, 0)
            PutField(.Fields.Item("InterestRate"), mdblInterestRate, 0)
            PutField(.Fields.Item("InterestProfileID"), mlngInterestProfileID, 0)
            PutField(.Fields.Item("YearType"), menuYearType, 0)
            PutField(.Fields.Item("ShowCurrencySymbol"), mblnShowCurrencySymbol, 0)
            PutField(.Fields.Item("DecimalPlaces"), mintDecimalPlaces, 0)
            PutField(.Fields.Item("DecimalSymbol"), mstrDecimalSymbol, 0)
            PutField(.Fields.Item("CurrencySymbol"), mstrCurrencySymbol, 0)
            PutField(.Fields.Item("ZeroListSpecifier"), mstrZeroListSpecifier, 0)
            PutField(.Fields.Item("FirstDefault"), mblnFirstDefault, 0)
            PutField(.Fields.Item("DateStamp"), mdteDateStamp, 0)

        End With

        IsSynchronised = True

SaveMembersExit:
        Exit Sub

SaveMembersVer:
        ' Same flag as in RefreshMembers: a field that fails to write is skipped, and the
        ' remaining fields are still copied.
        If gblnIgnoreSyncErrors Then Resume Next
        Err.Raise(vbObjectError + 19, "LoanDefault.SaveMembers", "Data Engine Misbehaved on SaveMembers, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SaveMembersExit

    End Sub


    ''' <summary>
    ''' Turns off the default flag on every flagged row. The flag value matched is -1 for Jet and
    ''' ODBC connections and 1 for any other provider. Example on Jet: UPDATE LoanDefaults SET
    ''' FirstDefault = 0 WHERE FirstDefault = -1.
    ''' </summary>
    Public Function ClearDefaults() As Boolean
        Dim lngRecordCount As Integer
        On Error GoTo ClearDefaultsVer

        If TableTemp Is Nothing Then Call OpenTable()
        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then Call OpenTable()

        If (gstrProvider = "Microsoft.Jet.OLEDB.4.0") Or IsMSDASQLProvider() Then
            gdbMain.Execute("UPDATE LoanDefaults SET FirstDefault = " + CStr(0) + " WHERE FirstDefault = " + CStr(-1), lngRecordCount)
        Else
            gdbMain.Execute("UPDATE LoanDefaults SET FirstDefault = " + CStr(0) + " WHERE FirstDefault = " + CStr(1), lngRecordCount)

        End If

        ' Requeries so the open recordset shows the cleared flags rather than the values it held
        ' before the UPDATE.
        If Not TableTemp Is Nothing Then
            TableTemp.Requery()
        End If

        ' Returns True and raises Changed only when exactly one row was cleared. With no flagged
        ' row, or with several, it returns False even though the UPDATE still ran.
        If lngRecordCount = 1 Then
            ClearDefaults = True
            RaiseEvent Changed()
        End If

ClearDefaultsExit:
        Exit Function

ClearDefaultsVer:
        Err.Raise(vbObjectError + 10, "LoanDefault.ClearDefaults", "Data Engine Misbehaved on ClearDefaults, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ClearDefaultsExit

    End Function

    ''' <summary>
    ''' Builds a query for the flagged row, using the same provider rule as ClearDefaults, and
    ''' assigns it to the inherited SQL property. The result is then read through EOF() and
    ''' MoveFirst().
    ''' </summary>
    Public Function SelectDefault() As Boolean
        On Error GoTo SelectDefaultVer

        If (gstrProvider = "Microsoft.Jet.OLEDB.4.0") Or IsMSDASQLProvider() Then
            SQL = "SELECT * FROM LoanDefaults WHERE FirstDefault = " + CStr(-1)
        Else
            SQL = "SELECT * FROM LoanDefaults WHERE FirstDefault = " + CStr(1)
        End If

        NoMatch = EOF()

        If Not NoMatch Then
            Call MoveFirst()
        End If

        ' True when a flagged row was found. The members are not refreshed here.
        SelectDefault = Not NoMatch

SelectDefaultExit:
        Exit Function

SelectDefaultVer:
        Err.Raise(vbObjectError + 10, "LoanDefault.SelectDefault", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume SelectDefaultExit

    End Function

End Class
