Option Strict Off
Option Explicit On

Imports ADODB
Imports ADOX
Imports ADOX.DataTypeEnum
Imports ADOX.ColumnAttributesEnum

''' <summary>
''' Creates the loan-management schema through an ADOX catalog, adding only the tables that are not
''' already in the database. BuildMDBTables points the shared catalog at the Connection field or,
''' failing that, at gdbMain. It then checks each of sixteen table names in a fixed order with
''' IADOUtils.TableExists and calls the matching Build method only for tables that are missing,
''' stepping the progress bar after every name. Each Build method assembles a detached Table object
''' column by column and creates it with a single append to the catalog at the end. Existing tables
''' are never altered, and no keys, indexes or relationships are created, so ID columns that point
''' at other tables are plain integers.
''' </summary>
Public Class IDBStructures

	'ADOX Objects----------------------------------------------------------------

	Private mdbCatalog As Catalog
	
	'Table counts-------------------------------------------------------------------------------
	Const DB_TABLE_COUNT As Short = 16

    ' Public Members
	Public Connection As ADODB.Connection 'Optional
    ''' <summary>
    ''' Supplies TableExists, the only way this class decides whether a table is built. The check
    ''' goes through this helper while creation goes through mdbCatalog, so both must be looking at
    ''' the same database for the skip logic to hold.
    ''' </summary>
    Public IADOUtils As New IADOUtils

	''' <summary>
	''' Prepares the catalog object without a connection, so building a new instance touches no
	''' database; the work is deferred until BuildMDBTables is called.
	''' </summary>
	Public Sub New()
		' A fresh, unconnected catalog; its ActiveConnection is assigned later, each time
		' BuildMDBTables runs.
		mdbCatalog = New CatalogClass
		If IADOUtils Is Nothing Then IADOUtils = New IADOUtils

	End Sub

	''' <summary>
	''' Drives schema creation: connects the catalog, then walks the sixteen tables in a fixed
	''' order, creating only the missing ones. ProgressBar is optional and is passed through
	''' untouched to UpdateProgressBar after every table, whether or not that table was built. For
	''' example, if only Fees and Payments are missing, just those two Build methods run, yet the
	''' bar is still updated sixteen times, from 1 of 16 up to 16 of 16.
	''' </summary>
	Public Function BuildMDBTables(Optional ByRef ProgressBar As Object = Nothing) As Boolean
        Dim TotalTables As Short
        Dim CurrentTable As Short

		' An explicitly assigned Connection wins; otherwise the catalog falls back to the shared
		' gdbMain connection. Assigning Connection before this call is the only way to target a
		' different database.
		If Not Connection Is Nothing Then
			mdbCatalog.ActiveConnection = Connection
		Else
			mdbCatalog.ActiveConnection = gdbMain
		End If
		
		If mdbCatalog Is Nothing Then Exit Function
		
		' Progress bookkeeping. CurrentTable counts table names visited, not tables created, so it
		' always runs from 1 to 16 in order.
		TotalTables = DB_TABLE_COUNT
		CurrentTable = 1
		
        ' Each table follows the same three steps: check whether it exists, build it if absent,
        ' then report progress. Skipping an existing table is what lets this method run repeatedly
        ' against a database that is already partly set up, because appending a table whose name
        ' already exists makes the catalog reject it.
        If IADOUtils.TableExists("Loans") = False Then
            BuildMDBLoansTable()
        End If
        ' Reports the position reached, here 1 of 16, after Loans has been checked or created.
        UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		' Advances to the next slot before the next table's check; the update that follows for
		' LoanDefaults therefore reports 2 of 16.
		CurrentTable = CurrentTable + 1
		' The remaining tables use the same check, build and report pattern on one line each; none
		' of them depends on another existing first, since no constraints link them.
		If IADOUtils.TableExists("LoanDefaults") = False Then BuildMDBLoanDefaultsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Installments") = False Then BuildMDBInstallmentsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Insurances") = False Then BuildMDBInsurancesTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("InsuranceDefaults") = False Then BuildMDBInsuranceDefaultsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Fees") = False Then BuildMDBFeesTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("FeeDefaults") = False Then BuildMDBFeeDefaultsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("InterestProfiles") = False Then BuildMDBInterestProfilesTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Interests") = False Then BuildMDBInterestsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Payments") = False Then BuildMDBPaymentsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Transactions") = False Then BuildMDBTransactionsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		
		' StatusCodes is twelfth in the order; the update after it reports 12 of 16.
		If IADOUtils.TableExists("StatusCodes") = False Then BuildMDBStatusCodesTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("LoanActivities") = False Then BuildMDBLoanActivitiesTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("Accounts") = False Then BuildMDBAccountsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		If IADOUtils.TableExists("AccountItems") = False Then BuildMDBAccountItemsTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		CurrentTable = CurrentTable + 1
		' Last of the sixteen; the update on the next line reports 16 of 16, which is where the
		' bar ends on every run.
		If IADOUtils.TableExists("AccountActivities") = False Then BuildMDBAccountActivitiesTable()
		UpdateProgressBar(ProgressBar, CurrentTable, TotalTables, False, Nothing, False)
		' Leaves CurrentTable at 17; nothing after this reads it.
		CurrentTable = CurrentTable + 1
		BuildMDBTables = True
		
	End Function
	''' <summary>
	''' Builds the Loans table: an auto-numbered LoanID followed by the loan terms, display
	''' settings, audit fields, recycle fields and record-lock fields, all created together by the
	''' single catalog append at the end.
	''' </summary>
	Public Sub BuildMDBLoansTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Loans"
		
		' Every table starts with an auto-numbered integer ID column built the same way. It is
		' prepared outside the With block and appended as the first column, so it comes first in
		' the table's column order.
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "LoanID"
			.Type = adInteger
			' ParentCatalog must be set before the provider-specific Properties collection is used
			' on the next line; a detached column has no access to properties such as
			' Autoincrement until it is bound to a catalog.
			.ParentCatalog = mdbCatalog
			' Makes the database assign LoanID values itself, so inserts should leave this column
			' out. This is not made a primary key or index here.
			.Properties("Autoincrement").Value = True
			
		End With
		
		' Columns are created in the order they are appended, and that order is the table's column
		' order. Each block builds a fresh ColumnClass before reusing the oneColumn variable, so a
		' column already appended is never changed afterwards.
		With mdbTable.Columns
			' The parentheses around oneColumn turn it into an expression, so Visual Basic passes
			' a copy of the reference rather than the variable itself. The later reassignment of
			' oneColumn therefore cannot reach back into the Append call.
			.Append((oneColumn), (adVarWChar), 0)
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' BranchId, CustomerId and StatusId are plain nullable integers that hold IDs from
				' elsewhere. No relationship enforces them, so a loan row can carry an ID that
				' matches no row in another table.
				.Name = "BranchId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				' Setting the provider's Nullable property to True lets the column hold no value.
				' It depends on ParentCatalog having been set on the line above.
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "StatusId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' Text columns use adVarWChar, a variable-length Unicode string, and DefinedSize
				' caps its length in characters; Name and Reference each hold at most 50.
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Reference"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' adDate columns store a full date and time value.
				.Name = "LoanDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Collection"
				' Collection and the other adSmallInt columns hold 16-bit whole numbers, from
				' -32768 to 32767.
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CollectionDays"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Periods"
				' Periods is a 32-bit integer, so it is not limited by the smallint range used for
				' the option columns.
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amount"
				' Money amounts use adCurrency, a fixed-point type with four decimal places, so
				' sums such as Amount minus Deposit do not pick up the binary rounding a Double
				' would add.
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Deposit"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Advance"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Residual"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "UpFrontInstallments"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "UpFrontTotal"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			' Boolean columns are appended by name and type alone. No ParentCatalog or Nullable
			' property is set for them, unlike the columns built as objects.
			.Append("Balloon", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "BalloonPeriod"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "BalloonAmount"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			.Append("InterestOnly", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestRate"
				' Rates use adDouble, a floating-point type, which keeps fractional rates at full
				' precision rather than rounding them to currency's four places.
				.Type = adDouble
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestMethod"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestFrom"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AmortizationInterest"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestCharges"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' Holds the ID of an InterestProfiles row. It is an unconstrained integer like the
				' other cross-table IDs, and nothing checks that it refers to an existing profile.
				.Name = "InterestProfileID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FinalInstallmentInterestRate"
				.Type = adDouble
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FinalInstallmentInterestMode"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FirstInstallmentDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FinalInstallmentDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FinalInstallment"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InstallmentRounding"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InstallmentDue"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "APRRounding"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "YearType"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			' ShowCurrencySymbol opens the group of display settings stored on each loan. The same
			' group is repeated in LoanDefaults.
			.Append("ShowCurrencySymbol", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CurrencySymbol"
				.Type = adVarWChar
				' DefinedSize 1 limits CurrencySymbol to a single character. A multi-character
				' symbol cannot be stored here.
				.DefinedSize = 1
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DecimalPlaces"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DecimalSymbol"
				.Type = adVarWChar
				.DefinedSize = 1
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "ZeroListSpecifier"
				.Type = adVarWChar
				' ZeroListSpecifier is capped at ten characters.
				.DefinedSize = 10
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			' Completed is a Boolean flag on the loan row itself, created in the same
			' name-and-type way as Balloon.
			.Append("Completed", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LateDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Creator"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				' From here on, nullability is set through the standard adColNullable attribute
				' instead of the provider's Nullable property. Both forms leave the column able to
				' hold no value.
				.Attributes = adColNullable
			End With
			' Creator and Amendor hold at most 20 characters each, the same width used for
			' RecycledBy and LockedBy.
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amendor"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CreateDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AmendDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Notes"
				' Notes uses adLongVarWChar with DefinedSize 0, a long Unicode text column with no
				' fixed length. In StatusCodes and the activity tables, Notes is instead a
				' 255-character adVarWChar.
				.Type = adLongVarWChar
				.DefinedSize = 0
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			' The recycle fields follow: a Boolean flag, then who recycled the row and when.
			.Append("Recycled", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "RecycledBy"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "RecycledDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			' The lock fields follow: a Boolean flag, then the locking user, the location and the
			' time.
			.Append("LockedRecord", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LockedBy"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LockedOn"
				' LockedOn is text of up to 50 characters, while LockedAt on the next column is a
				' date and time.
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LockedAt"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
		End With
		
		' The table and all its columns are created in the database only at this point. An error
		' from any earlier property assignment leaves nothing created, whereas an error raised
		' here leaves the table absent, so the next BuildMDBTables run will try it again.
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
		
	''' <summary>
	''' Builds LoanDefaults: an auto-numbered DefaultID, a Name, and a subset of the Loans terms and
	''' display columns with matching names, types and sizes, ending with a FirstDefault flag and a
	''' DateStamp.
	''' </summary>
	Public Sub BuildMDBLoanDefaultsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "LoanDefaults"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "DefaultID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Collection"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CollectionDays"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Periods"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amount"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			' LoanDefaults keeps InterestOnly but has none of the Balloon, Deposit, Advance or
			' Residual columns that Loans has.
			.Append("InterestOnly", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestRate"
				.Type = adDouble
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestMethod"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestFrom"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestProfileID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FinalInstallmentInterestRate"
				.Type = adDouble
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "FinalInstallmentInterestMode"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InstallmentRounding"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InstallmentDue"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "APRRounding"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "YearType"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			.Append("ShowCurrencySymbol", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CurrencySymbol"
				.Type = adVarWChar
				.DefinedSize = 1
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DecimalPlaces"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DecimalSymbol"
				.Type = adVarWChar
				.DefinedSize = 1
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "ZeroListSpecifier"
				.Type = adVarWChar
				.DefinedSize = 10
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			' FirstDefault is a Boolean flag. Nothing in this class limits how many rows may have
			' it set.
			.Append("FirstDefault", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DateStamp"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				' DateStamp is made nullable through the attribute rather than the provider
				' property, so a row can be written without it.
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Installments: one row per installment, with a LoanID and CustomerId, a Period number,
	''' Amount and Interest in currency, a DueDate, and an InstallmentType code.
	''' </summary>
	Public Sub BuildMDBInstallmentsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Installments"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "InstallmentID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' LoanID links an installment back to Loans only by value; deleting a loan does
				' not remove its installments, because no relationship is created.
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' Period is a 32-bit integer, so long schedules are not limited to the smallint
				' range.
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amount"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Interest"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DueDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' InstallmentType is a smallint code, stored as a bare number with no lookup table
				' created for it.
				.Name = "InstallmentType"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Insurances: charges attached to a loan and customer, each with a Period, a Spread, a
	''' currency Premium and a PaidWhen code.
	''' </summary>
	Public Sub BuildMDBInsurancesTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Insurances"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "InsuranceID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' Spread is an integer stored as-is; no column here holds its unit.
				.Name = "Spread"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Premium"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "PaidWhen"
				' PaidWhen is a smallint code, the same type and name used in InsuranceDefaults,
				' Fees and FeeDefaults.
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds InsuranceDefaults: the Insurances columns without LoanID and CustomerId, keyed by its
	''' own auto-numbered DefaultID.
	''' </summary>
	Public Sub BuildMDBInsuranceDefaultsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "InsuranceDefaults"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "DefaultID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Spread"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Premium"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "PaidWhen"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Fees, which has the same shape as Insurances except that the currency column is named
	''' Charge instead of Premium.
	''' </summary>
	Public Sub BuildMDBFeesTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Fees"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "FeeID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Spread"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' Charge is stored in currency, in the same fixed-point form as Premium in
				' Insurances.
				.Name = "Charge"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "PaidWhen"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds FeeDefaults: the Fees columns without LoanID and CustomerId, mirroring
	''' InsuranceDefaults with Charge in place of Premium.
	''' </summary>
	Public Sub BuildMDBFeeDefaultsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "FeeDefaults"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "DefaultID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Spread"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Charge"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "PaidWhen"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Payments: a row per payment, carrying LoanID, CustomerId, Name, Period, a currency
	''' Amount, a DateStamp and a PaymentType code.
	''' </summary>
	Public Sub BuildMDBPaymentsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Payments"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "PaymentID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amount"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' Unlike DateStamp in LoanDefaults, this one is made nullable through the
				' provider's Nullable property; the effect is the same.
				.Name = "DateStamp"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "PaymentType"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds InterestProfiles, which holds only an auto-numbered ProfileID, a Name and a
	''' DateStamp; the rates for a profile live in Interests.
	''' </summary>
	Public Sub BuildMDBInterestProfilesTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "InterestProfiles"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "ProfileID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DateStamp"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Interests: rate entries grouped under a profile by ProfileID, each with a Period, an
	''' InterestRate, an InterestDate and an InterestType code.
	''' </summary>
	Public Sub BuildMDBInterestsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Interests"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "InterestID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' ProfileID matches InterestProfiles.ProfileID and Loans.InterestProfileID by
				' value only. Removing a profile leaves its Interests rows in place.
				.Name = "ProfileID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestRate"
				.Type = adDouble
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestType"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Transactions: a per-loan, per-customer entry with a Period, a currency Amount, a
	''' Double InterestRate, two smallint codes and a DateStamp.
	''' </summary>
	Public Sub BuildMDBTransactionsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Transactions"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "TransactionID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Period"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amount"
				.Type = adCurrency
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "InterestRate"
				.Type = adDouble
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' TransactionInterest is a smallint code, separate from the Double InterestRate
				' column above it.
				.Name = "TransactionInterest"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "TransactionType"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "DateStamp"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds StatusCodes: a named workflow step with a StepNumber, a TimeScale, a PercentCompleted
	''' value, five state flags, notes and audit fields.
	''' </summary>
	Public Sub BuildMDBStatusCodesTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "StatusCodes"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "StatusID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			' StatusID is the number stored in the StatusId columns of Loans, LoanActivities and
			' AccountActivities, and in StatusID in Accounts; those copies are linked to it only
			' by value.
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "StatusName"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				' Every non-Boolean column in StatusCodes is made nullable through the attribute;
				' none uses the provider's Nullable property.
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "StepNumber"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "TimeScale"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "PercentCompleted"
				' PercentCompleted is a smallint. Nothing here restricts it to 0 through 100.
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			' Five separate Boolean flags are created rather than one code column, so the schema
			' does not stop more than one of them being set on the same row.
			.Append("NotStarted", (adBoolean))
			.Append("InProgress", (adBoolean))
			.Append("Completed", (adBoolean))
			.Append("Waiting", (adBoolean))
			.Append("Deferred", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Notes"
				.Type = adVarWChar
				' Notes here is limited to 255 characters, unlike the long-text Notes in Loans and
				' Accounts.
				.DefinedSize = 255
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Creator"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amendor"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CreateDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AmendDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds LoanActivities, a log of actions against loans: LoanID, StatusId, an Action code,
	''' Notes, and the user, computer and address the action came from, with a TimeStamp.
	''' </summary>
	Public Sub BuildMDBLoanActivitiesTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "LoanActivities"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "ActivityID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "StatusId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Action"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Notes"
				.Type = adVarWChar
				.DefinedSize = 255
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' UserLogin and Computer hold at most 20 characters each.
				.Name = "UserLogin"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Computer"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' IPAddress is limited to 20 characters, enough for a dotted IPv4 address, which
				' is at most 15, but not for every IPv6 text form.
				.Name = "IPAddress"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' TimeStamp is an adDate column, so it holds a date and time value.
				.Name = "TimeStamp"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds Accounts: a record like Loans without the loan terms, keeping BranchId, Name,
	''' Reference, AccountDate, StatusID, the Completed flag, LateDate and the same audit, recycle
	''' and lock fields.
	''' </summary>
	Public Sub BuildMDBAccountsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "Accounts"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "AccountID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			' Auto-numbered like the other tables' first columns; Account reads it back after
			' AddNew.
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "BranchId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Name"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Reference"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AccountDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "StatusID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			' Completed is created by name and type, like the Boolean columns in Loans.
			.Append("Completed", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LateDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Creator"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Amendor"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CreateDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AmendDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Notes"
				.Type = adLongVarWChar
				.DefinedSize = 0
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			' Notes here is the same long-text column as in Loans, created with DefinedSize 0.
			.Append((oneColumn), (adVarWChar), 0)
			.Append("Recycled", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "RecycledBy"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "RecycledDate"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			.Append("LockedRecord", (adBoolean))
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LockedBy"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LockedOn"
				.Type = adVarWChar
				.DefinedSize = 50
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LockedAt"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		' Creates Accounts in one step, as with the other tables; the table is not created until
		' this append succeeds.
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds AccountItems, which links an account to a loan and a customer through ItemID,
	''' AccountID, LoanID and CustomerId, all nullable integers.
	''' </summary>
	Public Sub BuildMDBAccountItemsTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "AccountItems"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "ItemID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			' ItemID, like AccountID in Accounts, is auto-numbered; AccountItem reads it back.
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AccountID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "LoanID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "CustomerId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Properties("Nullable").Value = True
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
	''' <summary>
	''' Builds AccountActivities, the account-side counterpart of LoanActivities: the same columns,
	''' with AccountID in place of LoanID and an auto-numbered ActivityID.
	''' </summary>
	Public Sub BuildMDBAccountActivitiesTable()
		Dim mdbTable As New TableClass
		Dim oneColumn As ADOX.Column
		
		mdbTable.Name = "AccountActivities"
		
		oneColumn = New ADOX.ColumnClass
		With oneColumn
			.Name = "ActivityID"
			.Type = adInteger
			.ParentCatalog = mdbCatalog
			.Properties("Autoincrement").Value = True
			
		End With
		
		With mdbTable.Columns
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "AccountID"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "StatusId"
				.Type = adInteger
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Action"
				.Type = adSmallInt
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Notes"
				.Type = adVarWChar
				.DefinedSize = 255
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "UserLogin"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "Computer"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				' The same 20-character IPAddress limit as in LoanActivities applies.
				.Name = "IPAddress"
				.Type = adVarWChar
				.DefinedSize = 20
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
			oneColumn = New ADOX.ColumnClass
			With oneColumn
				.Name = "TimeStamp"
				.Type = adDate
				.ParentCatalog = mdbCatalog
				.Attributes = adColNullable
			End With
			.Append((oneColumn), (adVarWChar), 0)
			
		End With
		
		' The last table created by BuildMDBTables; after this append all sixteen tables exist,
		' whether created now or on an earlier run.
		mdbCatalog.Tables.Append((mdbTable))
	End Sub
	
End Class
