Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class Loan
	Inherits EngineDataClassBase

    ''' <summary>
    ''' Each of these five public fields gets a new instance when a Loan is constructed. They are
    ''' public and writable, so a caller can swap any of them for another instance after
    ''' construction.
    ''' </summary>
    Public ISetup As ISetup = New ISetup
    Public IDBServer As IDBServer = New IDBServer
    Public IDBStructures As IDBStructures = New IDBStructures
    Public IADOUtils As IADOUtils = New IADOUtils
    Public IAuthentication As IAuthentication = New IAuthentication

	'Local variable(s) to hold property value(s)
	Private Const cstTableName As String = "Loans"
	''' <summary>
	''' The constructor passes this to the base class as DefaultQuery. It ends with "WHERE ", so any
	''' query built from it needs a condition appended before it can run.
	''' </summary>
	Private Const cstDefaultQuery As String = "SELECT * FROM Loans WHERE "
	''' <summary>
	''' Of the events declared here, only Cancelled is raised by a method in this class, from
	''' Cancel.
	''' </summary>
	Public Event Refresh As RefreshEventHandler
	Public Event NotFound As NotFoundEventHandler
	Public Event NotSaved As NotSavedEventHandler
	Public Event Loaded As LoadedEventHandler
	Public Event Saved As SavedEventHandler
	Public Event Added As AddedEventHandler
	Public Event Deleted As DeletedEventHandler
	Public Event Changed As ChangedEventHandler

	''' <summary>
	''' The lock details have no setters in this class, so callers can only read them through
	''' LockedRecord, LockedBy, LockedOn and LockedAt. Reset leaves them untouched.
	''' </summary>
	Private mblnLockedRecord As Boolean
	Private mstrLockedBy As String
	Private mstrLockedOn As String
	Private mdteLockedAt As Date
	''' <summary>
	''' Fixed at 1 for every loan and exposed through FirstInstallmenetPeriod, so the first
	''' installment period cannot be changed per loan.
	''' </summary>
	Private Const cstFirstInstallmentPeriod As Integer = 1 'force first installment on period 1
	''' <summary>
	''' Read through the read-only Progress property. It stays at its default of 0 until something
	''' assigns it.
	''' </summary>
	Private mlngProgress As Integer
	''' <summary>
	''' Cancel sets the flag. Reset and the start of Calculate clear it, so a cancel request made
	''' before a calculation starts does not carry into that calculation.
	''' </summary>
	Private mblnCancel As Boolean

	'local variable(s) to hold property value(s)
	Private mlngLoanID As Integer
	Private mlngBranchID As Integer
	Private mlngCustomerID As Integer
	Private mlngStatusID As Integer
	Private mstrName As String
	Private mstrReference As String
	''' <summary>
	''' Validated requires this to be non-zero before Calculate does any work.
	''' </summary>
	Private mcurAmount As Decimal
	''' <summary>
	''' Calculate overwrites this with CalcAdvance, the deposit plus the up-front total. A value
	''' written through the Advance setter therefore lasts only until the next calculation that
	''' passes validation.
	''' </summary>
	Private mcurAdvance As Decimal
	Private mcurDeposit As Decimal
	''' <summary>
	''' Validated requires at least 1 period. With 0 or a negative count, Calculate returns without
	''' changing any result.
	''' </summary>
	Private mlngPeriods As Integer
	Private menuCollection As PeriodEnum
	''' <summary>
	''' Reset sets this back to 0 alongside the collection period, which goes back to Daily_Period.
	''' </summary>
	Private mintCollectionDays As Short
	Private mdteLoanDate As Date
	Private mlngUpFrontInstallments As Integer
	Private mcurUpFrontTotal As Decimal
	Private mblnBalloon As Boolean
	Private mlngBalloonPeriod As Integer
	Private mcurBalloonAmount As Decimal
	Private mcurResidual As Decimal
	Private mblnInterestOnly As Boolean
	Private mdblInterestRate As Double
	Private menuInterestMethod As InterestMethodEnum
	Private menuInterestFrom As InterestStartFromEnum
	Private mlngInterestProfileID As Integer
	Private mcurAmortizationInterest As Decimal
	Private mcurInterestCharges As Decimal
	Private menuInstallmentDue As InstallmentDueEnum
	Private menuInstallmentRounding As InstallmentRoundingMethodEnum
	Private mintAPRRounding As Short

	''' <summary>
	''' Reset zeroes the final installment interest rate but leaves the final installment interest
	''' mode as it was.
	''' </summary>
	Private mdblFinalInstallmentInterestRate As Double
	Private menuFinalInstallmentInterestMode As InterestModeEnum

	''' <summary>
	''' These result fields hold what Calculate last produced, and Reset zeroes all of them. Most
	''' are exposed read-only. FirstInstallmentDate, FinalInstallmentDate and FinalInstallment also
	''' have setters.
	''' </summary>
	Private mcurTotalChargeForCredit As Decimal
	Private mcurTotalAmountPayable As Decimal
	Private mcurAmountOfCredit As Decimal
	Private mdteFirstInstallmentDate As Date
	Private mdteFinalInstallmentDate As Date
	Private mcurTotalFees As Decimal
	Private mcurTotalInsurances As Decimal
	Private mdblAPR As Double
	Private mcurFirstInstallment As Decimal
	Private mcurNormalInstallment As Decimal
	Private mcurFinalInstallment As Decimal
	Private mcurNormalInstallmentDue As Decimal
	Private mcurTotalInstallments As Decimal
	Private mcurBalancePayable As Decimal

	''' <summary>
	''' Of the display settings, Reset clears only DecimalPlaces. ShowCurrencySymbol,
	''' CurrencySymbol, DecimalSymbol, ZeroListSpecifier and YearType survive a Reset.
	''' </summary>
	Private mblnShowCurrencySymbol As Boolean
	Private mstrCurrencySymbol As String
	Private mintDecimalPlaces As Short
	Private mstrDecimalSymbol As String
	Private mstrZeroListSpecifier As String
	Private menuYearType As YearTypeEnum

	''' <summary>
	''' Completed, LateDate, the audit fields, Recycled details and Notes are not touched by Reset.
	''' </summary>
	Private mblnCompleted As Boolean
	Private mdteLateDate As Date

	Private mstrCreator As String
	Private mstrAmendor As String
	Private mdteCreateDate As Date
	Private mdteAmendDate As Date
	Private mblnRecycled As Boolean
	Private mdteRecycledDate As Date
	Private mstrRecycledBy As String

	Private mstrNotes As String

	''' <summary>
	''' Both collections are created with the object. Reset replaces them with new empty instances,
	''' and their property setters let a caller replace them too.
	''' </summary>
	Private mcolAmortizations As Installments = New Installments
	Private mcolInstallments As Installments = New Installments

	'warning - inherited classes must be initialised in ClassInitialise
	Public Fees As Fees
	Public Insurances As Insurances
	Public Interests As Interests
	Public Payments As Payments
	Public Transactions As Transactions

	''' <summary>
	''' Cancel raises Cancelled directly.
	''' </summary>
	Public Event ProgressUpdated As ProgressUpdatedEventHandler
	Public Event Cancelled As CancelledEventHandler


	''' <summary>
	''' Builds the five child collections first, then gives the base class its class name, table
	''' name and default query. A freshly constructed Loan therefore has empty child collections.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Me.Fees = New Fees
		Me.Insurances = New Insurances
		Me.Interests = New Interests
		Me.Payments = New Payments
		Me.Transactions = New Transactions

        ClassName = "Loan"
		TableName = cstTableName
		DefaultQuery = cstDefaultQuery

		' Clearing both flags last means a new Loan reports no pending change and is not marked
		' synchronised, whatever the earlier assignments did to them.
		IsDirty = False
		IsSynchronised = False
	End Sub

	''' <summary>
	''' Exposes mlngProgress, which stays 0 unless assigned.
	''' </summary>
	Public ReadOnly Property Progress() As Integer
		Get
			Progress = mlngProgress
		End Get
	End Property

	''' <summary>
	''' True when the loan record is locked, as held in mblnLockedRecord.
	''' </summary>
	Public ReadOnly Property LockedRecord() As Boolean
		Get
			LockedRecord = mblnLockedRecord
		End Get
	End Property
	Public ReadOnly Property LockedBy() As String
		Get
			LockedBy = mstrLockedBy
		End Get
	End Property
	Public ReadOnly Property LockedOn() As String
		Get
			LockedOn = mstrLockedOn
		End Get
	End Property
	Public ReadOnly Property LockedAt() As System.DateTime
		Get
			LockedAt = mdteLockedAt
		End Get
	End Property

    ''' <summary>
    ''' Always returns the constant 1, so every loan reports its first installment on period 1.
    ''' </summary>
    Public ReadOnly Property FirstInstallmenetPeriod() As Integer
        Get
            FirstInstallmenetPeriod = cstFirstInstallmentPeriod
        End Get
    End Property


    ''' <summary>
    ''' Returns the collection held in mcolAmortizations. Assigning a new collection replaces it
    ''' outright, and Reset swaps in a new empty one.
    ''' </summary>
    Public Property Amortizations() As Installments
        'Get all the installments that have been set up for the loan
        Get
            Amortizations = mcolAmortizations
        End Get
        Set(ByVal value As Installments)
            mcolAmortizations = value
        End Set
    End Property


    ''' <summary>
    ''' Backed by mcolInstallments, which Reset replaces with a new empty collection.
    ''' </summary>
    Public Property Installments() As Installments
        'Get all the installments that have been set up for the loan
        Get
            Installments = mcolInstallments
        End Get
        Set(ByVal value As Installments)
            mcolInstallments = value
        End Set
    End Property


	''' <summary>
	''' IsNew is derived from this value. Setting it to 0 makes IsNew True, and any other value
	''' makes it False. The setter marks the object dirty through SetIsDirty.
	''' </summary>
	Public Property LoanID() As Integer
		'Read the LoanID
		Get
			LoanID = mlngLoanID
		End Get
		Set(ByVal Value As Integer)
			mlngLoanID = Value
			SetIsDirty(True)
		End Set
	End Property

	''' <summary>
	''' Unlike most setters here, BranchID marks the object dirty by assigning IsDirty directly
	''' rather than calling SetIsDirty. Reset returns it to 0.
	''' </summary>
	Public Property BranchID() As Integer
		'Read/Write the BranchID
		'This property stores the ID of the branch to which this loan belongs
		Get
			BranchID = mlngBranchID
		End Get
		Set(ByVal Value As Integer)
			mlngBranchID = Value
			IsDirty = True
		End Set
	End Property

	''' <summary>
	''' Reset returns the customer ID to 0. The setter assigns IsDirty directly.
	''' </summary>
	Public Property CustomerID() As Integer
		'Read/Write the CustomerID
		'This property stores the ID of the customer to which the loan is given
		Get
            CustomerID = mlngCustomerID
		End Get
		Set(ByVal Value As Integer)
            mlngCustomerID = Value
			IsDirty = True
		End Set
	End Property

    ''' <summary>
    ''' Reset does not clear StatusID, so a reset loan keeps its previous status.
    ''' </summary>
    Public Property StatusID() As Integer
		'Read/write the StatusID
		'The property stores the StatusID of the loan
		Get
            StatusID = mlngStatusID
		End Get
		Set(ByVal Value As Integer)
            mlngStatusID = Value
			IsDirty = True
		End Set
	End Property

	Public Property Name() As String
		Get
			Name = mstrName
		End Get
		Set(ByVal Value As String)
			mstrName = Value
			SetIsDirty(True)
		End Set
	End Property

	Public Property Reference() As String
		'Read/write loan reference
		Get
			Reference = mstrReference
		End Get
		Set(ByVal Value As String)
			mstrReference = Value
			SetIsDirty(True)
		End Set
	End Property

	''' <summary>
	''' Filled by Calculate from CalcBalancePayable, after the total charge for credit and before
	''' the total amount payable. It is 0 after Reset.
	''' </summary>
	Public ReadOnly Property BalancePayable() As Decimal
		'Read the Balance of the loan
		Get
			BalancePayable = mcurBalancePayable
		End Get
    End Property

    ''' <summary>
    ''' Reset sets this to PeriodEnum.Daily_Period.
    ''' </summary>
    Public Property Collection() As PeriodEnum
        'Read/write of the periods
        Get
            Collection = menuCollection
        End Get
        Set(ByVal Value As PeriodEnum)
            menuCollection = Value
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


    ''' <summary>
    ''' Reset sets this to DateTime.FromOADate(0), the OLE Automation base date of 30 December 1899,
    ''' which stands in for "no date".
    ''' </summary>
    Public Property LoanDate() As Date
        'Read/Write the date for this loan
        Get
            LoanDate = mdteLoanDate
        End Get
        Set(ByVal Value As Date)
            mdteLoanDate = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Reset returns this to the OLE Automation base date.
    ''' </summary>
    Public Property FirstInstallmentDate() As System.DateTime
        'Read/write the first installment date
        Get
            FirstInstallmentDate = mdteFirstInstallmentDate
        End Get
        Set(ByVal Value As System.DateTime)
            mdteFirstInstallmentDate = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Calculate overwrites this with CalcFinalInstallmentDate as its last step. A value set here
    ''' lasts only until a calculation gets past validation without an error.
    ''' </summary>
    Public Property FinalInstallmentDate() As System.DateTime
        'Read/write the final installment date
        Get
            FinalInstallmentDate = mdteFinalInstallmentDate
        End Get
        Set(ByVal Value As System.DateTime)
            mdteFinalInstallmentDate = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Read-only. It is 0 after Reset.
    ''' </summary>
    Public ReadOnly Property FirstInstallment() As Decimal
        Get
            FirstInstallment = mcurFirstInstallment
        End Get
    End Property


    ''' <summary>
    ''' Read-only. It is 0 after Reset.
    ''' </summary>
    Public ReadOnly Property NormalInstallment() As Decimal
        'Read only - Dosh for each normal installment
        Get
            NormalInstallment = mcurNormalInstallment
        End Get
    End Property

    ''' <summary>
    ''' Unlike FirstInstallment and NormalInstallment, the final installment can also be written by
    ''' a caller.
    ''' </summary>
    Public Property FinalInstallment() As Decimal
        'Read/write - Dosh for the final installment
        Get
            FinalInstallment = mcurFinalInstallment
        End Get
        Set(ByVal Value As Decimal)
            'Set the final installment
            mcurFinalInstallment = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Calculate fills this from CalcTotalFees, after the amount of credit and before the
    ''' insurances.
    ''' </summary>
    Public ReadOnly Property TotalFees() As Decimal
        'Read only - total of the fees
        Get
            TotalFees = mcurTotalFees
        End Get
    End Property

    ''' <summary>
    ''' Calculate fills this from CalcTotalInsurances, straight after the fees.
    ''' </summary>
    Public ReadOnly Property TotalInsurances() As Decimal
        'Read only - total of the insurances
        Get
            TotalInsurances = mcurTotalInsurances
        End Get
    End Property

    ''' <summary>
    ''' Filled by Calculate from CalcTotalChargeForCredit, after the interest and normal installment
    ''' due fields have been updated.
    ''' </summary>
    Public ReadOnly Property TotalChargeForCredit() As Decimal
        'Read only - total charge for credit
        Get
            TotalChargeForCredit = mcurTotalChargeForCredit
        End Get
    End Property

    ''' <summary>
    ''' Filled by Calculate from CalcTotalAmountPayable, the last of the totals, after the balance
    ''' payable.
    ''' </summary>
    Public ReadOnly Property TotalAmountPayable() As Decimal
        'Read only - total amount payable
        Get
            TotalAmountPayable = mcurTotalAmountPayable
        End Get
    End Property

    ''' <summary>
    ''' Read-only. It is 0 after Reset.
    ''' </summary>
    Public ReadOnly Property TotalInstallments() As Decimal
        'Read only - total of the installments
        Get
            TotalInstallments = mcurTotalInstallments
        End Get
    End Property


    ''' <summary>
    ''' Any non-zero value passes Validated. A negative amount is not rejected there.
    ''' </summary>
    Public Property Amount() As Decimal
        Get
            Amount = mcurAmount
        End Get
        Set(ByVal Value As Decimal)
            mcurAmount = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Calculate fills this from CalcAmountOfCredit, straight after the advance is set, so
    ''' CalcAmountOfCredit sees the new advance.
    ''' </summary>
    Public ReadOnly Property AmountOfCredit() As Decimal
        'Read only
        'Funds available for lending the customer
        'TotalInstallments + InitialFees - (TotalChargesForCredit + TotalAmountPayable)
        'This is Amount for simple loans
        'For max headroom - ie for fixed or interest only loans the amount payable and the charge
        'for credit will be set to zero
        Get
            AmountOfCredit = mcurAmountOfCredit
        End Get
    End Property

    ''' <summary>
    ''' CalcAdvance uses only UpFrontTotal, not this count. Changing the number of up-front
    ''' installments alone does not change the advance.
    ''' </summary>
    Public Property UpFrontInstallments() As Integer
        'Read/write the number of installments paid up-front
        Get
            UpFrontInstallments = mlngUpFrontInstallments
        End Get
        Set(ByVal Value As Integer)
            mlngUpFrontInstallments = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Feeds CalcAdvance. For example, a deposit of 500 and an up-front total of 200 give an
    ''' advance of 700.
    ''' </summary>
    Public Property UpFrontTotal() As Decimal
        'Read/write the total of installments paid up-front
        Get
            UpFrontTotal = mcurUpFrontTotal
        End Get
        Set(ByVal Value As Decimal)
            mcurUpFrontTotal = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset sets this to False and zeroes the balloon period and balloon amount.
    ''' </summary>
    Public Property Balloon() As Boolean
        'Set whether or not the loan has a balloon clause
        Get
            Balloon = mblnBalloon
        End Get
        Set(ByVal Value As Boolean)
            mblnBalloon = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property BalloonPeriod() As Integer
        'Read/write the period on which the balloon will be paid
        Get
            BalloonPeriod = mlngBalloonPeriod
        End Get
        Set(ByVal Value As Integer)
            mlngBalloonPeriod = Value
            SetIsDirty(True)
        End Set
    End Property


    Public Property BalloonAmount() As Decimal
        'Read/write the amount of the balloon payment
        Get
            BalloonAmount = mcurBalloonAmount
        End Get
        Set(ByVal Value As Decimal)
            mcurBalloonAmount = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset zeroes the residual.
    ''' </summary>
    Public Property Residual() As Decimal
        'Read/Write the Residual value
        Get
            Residual = mcurResidual
        End Get
        Set(ByVal Value As Decimal)
            mcurResidual = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset sets this to False.
    ''' </summary>
    Public Property InterestOnly() As Boolean
        'Read/write whether or not interest on loan is interest only
        Get
            InterestOnly = mblnInterestOnly
        End Get
        Set(ByVal Value As Boolean)
            mblnInterestOnly = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Reset sets the rate to 0 along with the interest method, which becomes No_Interest.
    ''' </summary>
    Public Property InterestRate() As Double
        'Read/write the interest rate
        Get
            InterestRate = mdblInterestRate
        End Get
        Set(ByVal Value As Double)
            mdblInterestRate = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset zeroes this rate.
    ''' </summary>
    Public Property FinalInstallmentInterestRate() As Double
        'Read/write the final installment interest rate for the 3 option
        Get
            FinalInstallmentInterestRate = mdblFinalInstallmentInterestRate
        End Get
        Set(ByVal Value As Double)
            mdblFinalInstallmentInterestRate = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Reset does not change this mode, so it survives while the matching rate is zeroed.
    ''' </summary>
    Public Property FinalInstallmentInterestMode() As InterestModeEnum
        Get
            FinalInstallmentInterestMode = menuFinalInstallmentInterestMode
        End Get
        Set(ByVal Value As InterestModeEnum)
            menuFinalInstallmentInterestMode = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' When this is Variable_Interest, Calculate reloads Interests for InterestProfileID. Reset
    ''' sets it to No_Interest.
    ''' </summary>
    Public Property InterestMethod() As InterestMethodEnum
        'Read/write the interest method
        Get
            InterestMethod = menuInterestMethod
        End Get
        Set(ByVal Value As InterestMethodEnum)
            menuInterestMethod = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Reset sets this to InterestStartFromEnum.Loan_Initial_Date.
    ''' </summary>
    Public Property InterestFrom() As InterestStartFromEnum
        'Read/write the Interest Start From
        Get
            InterestFrom = menuInterestFrom
        End Get
        Set(ByVal Value As InterestStartFromEnum)
            menuInterestFrom = Value
            SetIsDirty(True)
        End Set
    End Property
    ''' <summary>
    ''' Calculate overwrites this with CalcTotalAmortizationInterest, so a value set here lasts only
    ''' until the next calculation that passes validation.
    ''' </summary>
    Public Property AmortizationInterest() As Decimal
        'Read/write the amount of the Amortization Interest
        Get
            AmortizationInterest = mcurAmortizationInterest
        End Get
        Set(ByVal Value As Decimal)
            mcurAmortizationInterest = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Calculate overwrites this with CalcTotalInterestCharges, computed just before the
    ''' amortization interest.
    ''' </summary>
    Public Property InterestCharges() As Decimal
        'Get/set what the interest charges have  to be
        Get
            InterestCharges = mcurInterestCharges
        End Get
        Set(ByVal Value As Decimal)
            mcurInterestCharges = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset sets this to InstallmentDueEnum.End_of_Period.
    ''' </summary>
    Public Property InstallmentDue() As InstallmentDueEnum
        'Read/write the period of the interest calculation - end/advance
        Get
            InstallmentDue = menuInstallmentDue
        End Get
        Set(ByVal Value As InstallmentDueEnum)
            menuInstallmentDue = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Calculate replaces whatever is written here with CalcAdvance.
    ''' </summary>
    Public Property Advance() As Decimal
        'Read/write the advance total
        Get
            Advance = mcurAdvance
        End Get
        Set(ByVal Value As Decimal)
            mcurAdvance = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' One of the two terms CalcAdvance adds up.
    ''' </summary>
    Public Property Deposit() As Decimal
        'Read/write the deposit total
        Get
            Deposit = mcurDeposit
        End Get
        Set(ByVal Value As Decimal)
            mcurDeposit = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Must be at least 1 for Validated to pass.
    ''' </summary>
    Public Property Periods() As Integer
        'Read/write the number of periods
        Get
            Periods = mlngPeriods
        End Get
        Set(ByVal Value As Integer)
            mlngPeriods = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Reset sets this to InstallmentRoundingMethodEnum.No_Rounding.
    ''' </summary>
    Public Property InstallmentRounding() As InstallmentRoundingMethodEnum
        'Read/write the Installment Rounding method
        Get
            InstallmentRounding = menuInstallmentRounding
        End Get
        Set(ByVal Value As InstallmentRoundingMethodEnum)
            menuInstallmentRounding = Value
            SetIsDirty(True)
        End Set
    End Property


    ''' <summary>
    ''' Reset sets this to 0.
    ''' </summary>
    Public Property APRRounding() As Short
        'Read/write the number of rounding digits for the APR
        Get
            APRRounding = mintAPRRounding
        End Get
        Set(ByVal Value As Short)
            mintAPRRounding = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset does not change this setting.
    ''' </summary>
    Public Property ShowCurrencySymbol() As Boolean
        Get
            ShowCurrencySymbol = mblnShowCurrencySymbol
        End Get
        Set(ByVal Value As Boolean)
            mblnShowCurrencySymbol = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' The only display setting Reset clears. It becomes 0.
    ''' </summary>
    Public Property DecimalPlaces() As Short
        Get
            DecimalPlaces = mintDecimalPlaces
        End Get
        Set(ByVal Value As Short)
            mintDecimalPlaces = Value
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

    Public Property YearType() As YearTypeEnum
        Get
            YearType = menuYearType
        End Get
        Set(ByVal Value As YearTypeEnum)
            menuYearType = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Used by Calculate to reload Interests when the interest method is Variable_Interest. Reset
    ''' does not clear it.
    ''' </summary>
    Public Property InterestProfileID() As Integer
        'Read/write the InterestProfileID
        Get
            InterestProfileID = mlngInterestProfileID
        End Get
        Set(ByVal Value As Integer)
            mlngInterestProfileID = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset does not clear this flag.
    ''' </summary>
    Public Property Completed() As Boolean
        'Read/write Completed
        Get
            Completed = mblnCompleted
        End Get
        Set(ByVal Value As Boolean)
            mblnCompleted = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' Reset does not clear this date.
    ''' </summary>
    Public Property LateDate() As System.DateTime
        'Read/write the LateDate
        Get
            LateDate = mdteLateDate
        End Get
        Set(ByVal Value As System.DateTime)
            mdteLateDate = Value
            SetIsDirty(True)
        End Set
    End Property

    ''' <summary>
    ''' The audit setters for Creator, Amendor, CreateDate and AmendDate assign IsDirty directly.
    ''' Reset never touches these values.
    ''' </summary>
    Public Property Creator() As String
        'Read/Write the creator of of the loan
        Get
            Creator = mstrCreator
        End Get
        Set(ByVal Value As String)
            mstrCreator = Value
            IsDirty = True
        End Set
    End Property

    Public Property Amendor() As String
        'Read/Write the amendor of of the loan
        Get
            Amendor = mstrAmendor
        End Get
        Set(ByVal Value As String)
            mstrAmendor = Value
            IsDirty = True
        End Set
    End Property

    Public Property CreateDate() As System.DateTime
        'Read/Write the create date of of the loan
        Get
            CreateDate = mdteCreateDate
        End Get
        Set(ByVal Value As System.DateTime)
            mdteCreateDate = Value
            IsDirty = True
        End Set
    End Property

    Public Property AmendDate() As System.DateTime
        'Read/Write the amend date of of the loan
        Get
            AmendDate = mdteAmendDate
        End Get
        Set(ByVal Value As System.DateTime)
            mdteAmendDate = Value
            IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Recycled marks the object dirty through SetIsDirty, while RecycledDate and RecycledBy assign
    ''' IsDirty directly.
    ''' </summary>
    Public Property Recycled() As Boolean
        'Read/write if the loan is recyled
        Get
            Recycled = mblnRecycled
        End Get
        Set(ByVal Value As Boolean)
            mblnRecycled = Value
            SetIsDirty(True)
        End Set
    End Property

    Public Property RecycledDate() As System.DateTime
        'Read/Write the recylced date of of the loan
        Get
            RecycledDate = mdteRecycledDate
        End Get
        Set(ByVal Value As System.DateTime)
            mdteRecycledDate = Value
            IsDirty = True
        End Set
    End Property

    Public Property RecycledBy() As String
        'Read/Write the recyled by of of the loan
        Get
            RecycledBy = mstrRecycledBy
        End Get
        Set(ByVal Value As String)
            mstrRecycledBy = Value
            IsDirty = True
        End Set
    End Property

    ''' <summary>
    ''' Reset does not clear the notes.
    ''' </summary>
    Public Property Notes() As String
        'Read/write notes
        Get
            Notes = mstrNotes
        End Get
        Set(ByVal Value As String)
            mstrNotes = Value
            SetIsDirty(True)
        End Set
    End Property
    ''' <summary>
    ''' Calculate fills this from CalcNormalInstallmentDue, after both interest totals.
    ''' </summary>
    Public ReadOnly Property NormalInstallmentDue() As Decimal
        'Read only - Dosh on the due date of normal installment
        Get
            NormalInstallmentDue = mcurNormalInstallmentDue
        End Get
    End Property

    ''' <summary>
    ''' Read-only. It is 0 after Reset.
    ''' </summary>
    Public ReadOnly Property APR() As Double
        'Read only
        Get
            APR = mdblAPR
        End Get
    End Property

    ''' <summary>
    ''' True only when LoanID is 0. For example, a loan whose LoanID is 42 returns False.
    ''' </summary>
    Public ReadOnly Property IsNew() As Boolean
        'Read only
        Get
            IsNew = IIf(mlngLoanID = 0, True, False)
        End Get
    End Property


	''' <summary>
	''' Sets the cancel flag, then raises Cancelled, so handlers run before Cancel returns.
	''' Calculate clears the flag when it starts, so calling Cancel before Calculate has no effect
	''' on that run.
	''' </summary>
	Public Sub Cancel()
		mblnCancel = True
		RaiseEvent Cancelled()
	End Sub
	''' <summary>
	''' Clears the loan terms and computed results, and replaces every child collection with a new
	''' empty one. It works on the fields directly rather than through the setters, so it never
	''' calls SetIsDirty or assigns IsDirty. It leaves untouched LoanID, StatusID,
	''' InterestProfileID, FinalInstallmentInterestMode, Completed, LateDate, Notes, the lock and
	''' audit details, and every display setting except DecimalPlaces.
	''' </summary>
	Public Sub Reset()
		mblnCancel = False

		mstrName = ""
		mstrReference = ""
		mlngCustomerID = 0
        mlngBranchID = 0

		mblnInterestOnly = False
		mdblInterestRate = 0
		mdblFinalInstallmentInterestRate = 0
		menuInterestMethod = InterestMethodEnum.No_Interest
		mcurAmortizationInterest = 0
		mcurInterestCharges = 0
		menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date
		menuInstallmentDue = InstallmentDueEnum.End_of_Period

		mcurAmount = 0
		mcurDeposit = 0
		mcurAdvance = 0
		mcurUpFrontTotal = 0
		mlngUpFrontInstallments = 0
		mblnBalloon = False
		mlngBalloonPeriod = 0
		mcurBalloonAmount = 0
		mcurResidual = 0
		mcurTotalChargeForCredit = 0
		mcurTotalAmountPayable = 0
		mcurAmountOfCredit = 0
		mlngPeriods = 0
        menuCollection = PeriodEnum.Daily_Period
        mintCollectionDays = 0
        ' The three dates are set to the OLE Automation base date rather than Date.MinValue.
        mdteLoanDate = System.DateTime.FromOADate(0)
		mdteFirstInstallmentDate = System.DateTime.FromOADate(0)
		mdteFinalInstallmentDate = System.DateTime.FromOADate(0)

		mcurTotalFees = 0
		mcurTotalInsurances = 0
		mdblAPR = 0
		mcurFirstInstallment = 0
		mcurNormalInstallment = 0
		mcurFinalInstallment = 0
		mcurNormalInstallmentDue = 0
		mcurTotalInstallments = 0
        mcurBalancePayable = 0

		menuInstallmentRounding = InstallmentRoundingMethodEnum.No_Rounding
		mintAPRRounding = 0
		mintDecimalPlaces = 0

		' Callers still holding the old collections keep them, but the Loan no longer refers to
		' them.
		mcolAmortizations = New Installments
		mcolInstallments = New Installments

		' Rebuilt in the same order as in the constructor, so a reset Loan's child collections
		' start empty, just like a new one's.
		Me.Fees = New Fees
		Me.Insurances = New Insurances
		Me.Interests = New Interests
		Me.Payments = New Payments
		Me.Transactions = New Transactions

	End Sub

	''' <summary>
	''' Adds deposit and up-front total without storing the result. For example, 1000 plus 250
	''' returns 1250. Calculate is what writes the result into mcurAdvance.
	''' </summary>
	Public Function CalcAdvance() As Decimal
		CalcAdvance = mcurDeposit + mcurUpFrontTotal
	End Function

    ''' <summary>
    ''' Each step writes one field. Any Calc function that reads another of these fields sees the
    ''' new value only if it runs later in this sequence, so reordering the steps can change the
    ''' results.
    ''' </summary>
    Public Sub Calculate()
        'Purpose       : Calculate all the values of the loan
        'Action
        'Calculate all of the installments and fees

        On Error GoTo ErrorTrap
        ' Cleared before validation, so an earlier Cancel never stops this run.
        mblnCancel = False 'reset cancel
        ' When validation fails, for example with Periods at 0, Calculate returns silently. No
        ' error is passed to SetError, and every result keeps its previous value.
        If Not Validated() Then
            Exit Sub
        End If

        ' The reload runs before the totals, so they are computed from the profile's rates.
        If InterestMethod = InterestMethodEnum.Variable_Interest Then
            ' in case of variable interest, the interest profile has to be recalculated
            Interests.LoadInterests(mlngInterestProfileID)
        End If

        '== calculate the advance amounts
        mcurAdvance = CalcAdvance() 'populate the advance amount

        '== calculates how much money will be successfully lend to the customer
        mcurAmountOfCredit = CalcAmountOfCredit()

        ' calculate the total fees
        mcurTotalFees = CalcTotalFees
        'calculate the total insurances
        mcurTotalInsurances = CalcTotalInsurances

        '== calculates total interest amount 
        mcurInterestCharges = CalcTotalInterestCharges

        '== calculate the total amortization interest
        mcurAmortizationInterest = CalcTotalAmortizationInterest

        '== calculate normal installment due
        mcurNormalInstallmentDue = CalcNormalInstallmentDue

        '== now the total amounts
        mcurTotalChargeForCredit = CalcTotalChargeForCredit
        ' Computed after the total charge for credit and before the total amount payable.
        mcurBalancePayable = CalcBalancePayable
        mcurTotalAmountPayable = CalcTotalAmountPayable

        '== Calculate the last installment date
        mdteFinalInstallmentDate = CalcFinalInstallmentDate()

        '== finished
        Exit Sub

' Any error in the steps above lands here. Fields written before the failing step keep their new
' values, and later ones keep their old values.
ErrorTrap:
        ' Passes the error object and the name "Calculate" on to SetError. Execution then leaves
        ' the sub.
        SetError(Err, "Calculate")
    End Sub

    ''' <summary>
    ''' Runs the amount calculation first, then the installments.
    ''' </summary>
    Public Function CalculateAll() As Boolean
        'Purpose: Fully populate the installments and calculate everything
        'Action
        'Calculate, the amounts
        'Then, calculate the installments

        Calculate()
        ' Runs even when Calculate exited on failed validation or after a trapped error, so
        ' installments may be built from the previous results.
        CalculateInstallments()

    End Function


    ''' <summary>
    ''' Returns False unless Periods is at least 1 and Amount is non-zero. For example, Periods 12
    ''' with Amount 0 fails, while Periods 12 with Amount -500 passes.
    ''' </summary>
    Public Function Validated() As Boolean

        ' Exit Function here returns the function's default value, False.
        If mlngPeriods < 1 Then Exit Function
        If mcurAmount = 0 Then Exit Function

        Validated = True

    End Function


End Class
