Option Strict Off
Option Explicit On


Partial Public Class Loan
	Inherits EngineDataClassBase

    ''' <summary>
    ''' Returns how many interest intervals lie between the interest start date and
    ''' CalcInterestEndDate, using the DateDiff unit that matches the interest method. Methods with
    ''' no Case here, such as Variable_Interest, leave the result at 0.
    ''' </summary>
    Public Function CalcIntervals() As Double

        Dim dteStartOfInterest As Date

        ' The start date comes from the loan date or from the first installment date, depending on
        ' where interest is configured to start.
        Select Case menuInterestFrom

            Case InterestStartFromEnum.Loan_Initial_Date

                dteStartOfInterest = mdteLoanDate


            Case InterestStartFromEnum.Loan_First_Installment

                dteStartOfInterest = mdteFirstInstallmentDate

        End Select

        Select Case menuInterestMethod

            Case InterestMethodEnum.No_Interest

                CalcIntervals = 0

            Case InterestMethodEnum.Daily_Interest

                ' Daily counts whole days, so the result is always an integer.
                CalcIntervals = DateDiff(DateInterval.Day, dteStartOfInterest, CalcInterestEndDate)

            Case InterestMethodEnum.Weekly_Interest

                ' WeekOfYear counts week boundaries crossed, not elapsed seven-day spans. Two
                ' dates three days apart give 1 if a week start falls between them and 0
                ' otherwise.
                CalcIntervals = DateDiff(DateInterval.WeekOfYear, dteStartOfInterest, CalcInterestEndDate)

            Case InterestMethodEnum.Bi_Weekly_Interest

                ' DateDiff returns a Long, and the / operator yields a Double, so the result can
                ' be fractional. For example, 5 weeks gives 2.5 bi-weekly intervals.
                CalcIntervals = DateDiff(DateInterval.WeekOfYear, dteStartOfInterest, CalcInterestEndDate) / 2

            Case InterestMethodEnum.Weekly_Interest_4

                CalcIntervals = DateDiff(DateInterval.WeekOfYear, dteStartOfInterest, CalcInterestEndDate) / 4

            Case InterestMethodEnum.Monthly_Interest

                CalcIntervals = DateDiff(DateInterval.Month, dteStartOfInterest, CalcInterestEndDate)

            Case InterestMethodEnum.Monthly_Interest_2

                CalcIntervals = DateDiff(DateInterval.Month, dteStartOfInterest, CalcInterestEndDate) / 2

            Case InterestMethodEnum.Quarterly_Interest

                ' Quarterly intervals are counted months divided by 3. For example, 10 months
                ' gives about 3.33.
                CalcIntervals = DateDiff(DateInterval.Month, dteStartOfInterest, CalcInterestEndDate) / 3

            Case InterestMethodEnum.Monthly_Interest_4

                CalcIntervals = DateDiff(DateInterval.Month, dteStartOfInterest, CalcInterestEndDate) / 4

            Case InterestMethodEnum.Semi_Yearly_Interest

                ' DateInterval.Year counts calendar-year boundaries crossed, so two dates one day
                ' apart on either side of a year end count as 1 year, or 0.5 half-years.
                CalcIntervals = DateDiff(DateInterval.Year, dteStartOfInterest, CalcInterestEndDate) * 2

            Case InterestMethodEnum.Yearly_Interest

                CalcIntervals = DateDiff(DateInterval.Year, dteStartOfInterest, CalcInterestEndDate)

            Case InterestMethodEnum.Rule_of_78

                ' Rule of 78 counts intervals in months, the same way as Monthly_Interest.
                CalcIntervals = DateDiff(DateInterval.Month, dteStartOfInterest, CalcInterestEndDate)

        End Select

    End Function

	
	''' <summary>
	''' Period is ByRef, so when a caller passes a variable holding 0, that variable is set to
	''' mlngPeriods on return.
	''' </summary>
	Public Function CalcDifferenceUpTo(Optional ByRef Period As Integer = 0) As Decimal
		'
		' Calculates the predicted difference between what has been
		' charged and what has been paid for all periods up to a given
		' period.
		'
		On Error GoTo ErrorHandler
		
        Dim curTotalImputableInterestUpTo As Decimal
		Dim curTotalImputableChargesUpTo As Decimal
		Dim curTotalImputableTransactionsUpTo As Decimal
		Dim curTotalImputableInstallmentsUpTo As Decimal
		Dim curTotalChargeAndInterestAndTransactions As Decimal
		
		If Period = 0 Then
			Period = mlngPeriods
		End If
		
	    ' Each of these totals loops over periods 1 to Period on its own, so this one call walks
	    ' the schedule several times.
	    curTotalImputableInstallmentsUpTo = CalcTotalInstallmentsUpTo(Period)
		
	    curTotalImputableChargesUpTo = CalcTotalChargesUpTo(Period)
	    curTotalImputableInterestUpTo = CalcTotalInterestUpTo(Period)
	    curTotalImputableTransactionsUpTo = CalcTotalTransactionsUpTo(Period)
	    curTotalChargeAndInterestAndTransactions = curTotalImputableInterestUpTo + curTotalImputableChargesUpTo + curTotalImputableTransactionsUpTo
	    ' Example: credit 1000, interest 50, charges 20, net transactions -30 and installments 600
	    ' give 1000 + 50 + 20 - 30 - 600 = 440. A positive result means more has been charged than
	    ' paid.
	    CalcDifferenceUpTo = CalcAmountOfCredit + curTotalChargeAndInterestAndTransactions - curTotalImputableInstallmentsUpTo


		Exit Function
' On any error, SetError is called and the function returns whatever value had been assigned so
' far, normally 0.
ErrorHandler: 
		SetError(Err, "CalcDifference", False)
		
    End Function

    ''' <summary>
    ''' Adds up the annual rates of every Interest entry whose Period matches. A Default_Interest
    ''' entry contributes the loan's base rate, and a Fixed_Interest entry contributes its own
    ''' InterestRate. Example: a Default entry with a base rate of 5 plus a Fixed entry of 2 in
    ''' period 3 gives 7.
    ''' </summary>
    Public Function CalcVariableInterestPeriodRate(ByVal Period As Integer) As Double

        On Error GoTo ErrorHandler

        Dim oInterest As Interest
        Dim dblTotal As Double

        ' With no Interests collection, or no entry for the period, the result is 0.
        If Interests Is Nothing Then Exit Function

        For Each oInterest In Interests

            If oInterest.Period = Period Then
                If oInterest.InterestType = Interest.InterestTypeEnum.Default_Interest Then
                    dblTotal += mdblInterestRate
                ElseIf oInterest.InterestType = Interest.InterestTypeEnum.Fixed_Interest Then
                    dblTotal += oInterest.InterestRate
                End If
            End If

        Next

        CalcVariableInterestPeriodRate = dblTotal

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcVariableInterestPeriodRate", False)

    End Function

	''' <summary>
	''' Sums the per-period variable interest from period 1 to the final period, which is the
	''' balloon period for balloon loans and mlngPeriods otherwise.
	''' </summary>
	Public Function CalcTotalVariableInterest() As Decimal
		'
		' Calculate the variable interest charges for the whole period
		'
		On Error GoTo ErrorHandler
		
        Dim intStart As Integer = 1
        Dim lngLoop As Integer
		
		For lngLoop = intStart To IIf(mblnBalloon, mlngBalloonPeriod, mlngPeriods)
            CalcTotalVariableInterest = CalcTotalVariableInterest + CalcVariableInterestPeriodCharges(lngLoop)
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalVariableInterest", False)
		
	End Function
	
	''' <summary>
	''' Each Interest entry in the period adds its own IPmt result, so the total grows with the
	''' number of matching entries. The principal is the amount of credit field alone, without
	''' charges.
	''' </summary>
	Public Function CalcVariableInterestPeriodCharges(ByVal Period As Integer) As Decimal
		'
		' Calculate the variable interest charges for single Period
		'
		On Error GoTo ErrorHandler
		
        Dim curMaxInstallment As Decimal
        Dim dblRate As Double
        Dim dblTotalPeriods As Double
        Dim dblTempRate As Double
        Dim oInterest As Interest

        ' A missing Interests collection returns 0 without computing anything.
        If Interests Is Nothing Then Exit Function

		dblTotalPeriods = mlngPeriods
		
		If mblnBalloon Then
			
			' For balloon loans the future value passed to IPmt is the balloon amount minus the
			' residual. Otherwise it is the negated residual.
			curMaxInstallment = (mcurBalloonAmount - mcurResidual)
			
		Else
			
			curMaxInstallment = -mcurResidual
			
		End If
		
		
		For Each oInterest In Interests
			
			If oInterest.Period = Period Then
				
				If oInterest.InterestType = Interest.InterestTypeEnum.Fixed_Interest Then
					
					' For a Fixed entry, the rate is the combined rate of all entries in the
					' period, converted to a per-period rate by CalcPeriodRate2.
					dblTempRate = CalcVariableInterestPeriodRate(Period)
					dblRate = CalcPeriodRate2(dblTempRate)
					
					' IPmt raises an error when Per is below 1 or above NPer. This guard returns
					' nothing for period 0 or periods beyond the schedule.
					If ( _
						(mlngPeriods <> 0) And _
						(Period <> 0) And _
						(Period <= dblTotalPeriods)) Then
						
						CalcVariableInterestPeriodCharges = CalcVariableInterestPeriodCharges + IPmt(dblRate, Period, dblTotalPeriods, -mcurAmountOfCredit, curMaxInstallment, menuInstallmentDue)
						
					End If
					
				ElseIf oInterest.InterestType = Interest.InterestTypeEnum.Default_Interest Then
                    ' A Default entry uses the loan's ordinary period rate from CalcPeriodRate.
                    dblRate = CalcPeriodRate()
                    If ((mlngPeriods <> 0) And (Period <> 0) And (Period <= dblTotalPeriods)) Then

                        CalcVariableInterestPeriodCharges = CalcVariableInterestPeriodCharges + IPmt(dblRate, Period, dblTotalPeriods, -mcurAmountOfCredit, curMaxInstallment, menuInstallmentDue)

                    End If

                End If
				
			End If
			
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcVariableInterestPeriodCharges", False)
		
	End Function
	
    ''' <summary>
    ''' Sums CalcPeriodTransactionsInterest for periods 1 through Period. A Period of 0 or less
    ''' skips the loop and returns 0.
    ''' </summary>
    Public Function CalcTotalTransactionInterestUpTo(ByVal Period As Integer) As Decimal
        ' This function computes how much interest has accrued on the outstanding
        ' transaction balances up to a given period. That sum is returned to
        ' the calling procedure or function.
        '
        On Error GoTo ErrorHandler

        Dim intStart As Integer = 1
        Dim lngLoop As Integer
        Dim curPeriodTransactionInterest As Decimal

        For lngLoop = intStart To Period

            ' DoEvents lets the Windows Forms message loop process pending messages on each pass,
            ' so the UI keeps responding during long schedules.
            System.Windows.Forms.Application.DoEvents()
            curPeriodTransactionInterest = CalcPeriodTransactionsInterest(lngLoop)
            CalcTotalTransactionInterestUpTo = CalcTotalTransactionInterestUpTo + curPeriodTransactionInterest

        Next

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcTotalTransactionInterestUpTo", False)

    End Function
	''' <summary>
	''' Each period's interest is the scheduled interest on the balance plus the interest on that
	''' period's transactions. Because CalcInterestOnBalance has its own setup cost, this loop runs
	''' in time proportional to Period times that cost.
	''' </summary>
	Public Function CalcTotalInterestUpTo(ByVal Period As Integer) As Decimal
		'
		' This function computes the total accumulation of interest to the 
		' Period indicated. It return that value.
		'
		On Error GoTo ErrorHandler
		
        Dim intStart As Integer = 1
        Dim lngLoop As Integer
		Dim curPeriodInterest As Decimal
		
		For lngLoop = intStart To Period

            System.Windows.Forms.Application.DoEvents()
            curPeriodInterest = CalcInterestOnBalance(lngLoop) + CalcPeriodTransactionsInterest(lngLoop)

			CalcTotalInterestUpTo = CalcTotalInterestUpTo + curPeriodInterest
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalInterestUpTo", False)
		
    End Function

    ''' <summary>
    ''' Net transaction amount for one period. Credit_Transaction amounts add and every other type
    ''' subtracts. Example: a credit of 200 and a debit of 50 in the same period give 150.
    ''' </summary>
    Public Function CalcTotalPeriodTransactions(ByVal Period As Integer) As Decimal
        On Error GoTo ErrorHandler

        Dim curAmount As Decimal
        Dim oTransaction As Transaction

        ' If Transactions is Nothing, For Each raises an error. The handler then calls SetError,
        ' and the function returns 0.
        For Each oTransaction In Transactions

            System.Windows.Forms.Application.DoEvents()

            If oTransaction.Period = Period Then

                curAmount = oTransaction.Amount
                If oTransaction.TransactionType = Transaction.TransactionTypeEnum.Credit_Transaction Then
                    CalcTotalPeriodTransactions = CalcTotalPeriodTransactions + curAmount
                Else
                    CalcTotalPeriodTransactions = CalcTotalPeriodTransactions - curAmount
                End If

            End If

        Next

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcTotalPeriodTransactions", False)

    End Function

	
	''' <summary>
	''' Running net of transactions from period 1 through Period. Transactions whose Period is 0 or
	''' beyond the given period are never counted here.
	''' </summary>
	Public Function CalcTotalTransactionsUpTo(ByVal Period As Integer) As Decimal
        On Error GoTo ErrorHandler

        Dim intStart As Integer = 1
        Dim lngLoop As Integer
		Dim curPeriodTransactions As Decimal
		
		For lngLoop = intStart To Period

            System.Windows.Forms.Application.DoEvents()
            curPeriodTransactions = CalcTotalPeriodTransactions(lngLoop)
			CalcTotalTransactionsUpTo = CalcTotalTransactionsUpTo + curPeriodTransactions
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalTransactionsUpTo", False)
		
    End Function

    ''' <summary>
    ''' Like CalcTotalTransactionsUpTo, but each period also adds its transaction interest, giving
    ''' the transaction balance including accrued interest.
    ''' </summary>
    Public Function CalcTotalTransactionsBalanceUpTo(ByVal Period As Integer) As Decimal
        On Error GoTo ErrorHandler

        Dim intStart As Integer = 1
        Dim lngLoop As Integer
        Dim curTransactionsBalance As Decimal

        For lngLoop = intStart To Period

            System.Windows.Forms.Application.DoEvents()
            curTransactionsBalance = CalcTotalPeriodTransactions(lngLoop) + CalcPeriodTransactionsInterest(lngLoop)
            CalcTotalTransactionsBalanceUpTo = CalcTotalTransactionsBalanceUpTo + curTransactionsBalance
        Next

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcTotalTransactionsBalanceUpTo", False)

    End Function
	''' <summary>
	''' Unlike the per-period versions, this counts every transaction regardless of its Period
	''' value. It can therefore differ from CalcTotalTransactionsUpTo(mlngPeriods) when some
	''' transactions carry periods outside 1 to mlngPeriods.
	''' </summary>
	Public Function CalcTotalTransactions() As Decimal
		'
		' Returns the sum of all the transactions for the 
		' entire loan 
		'
		On Error GoTo ErrorHandler
		
		Dim curAmount As Decimal
        Dim oTransaction As Transaction
		
		For Each oTransaction In Transactions
			
			System.Windows.Forms.Application.DoEvents()
			
            curAmount = oTransaction.Amount

            If oTransaction.TransactionType = Transaction.TransactionTypeEnum.Credit_Transaction Then
                CalcTotalTransactions = CalcTotalTransactions + curAmount
            Else
                CalcTotalTransactions = CalcTotalTransactions - curAmount
            End If
				
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalTransactions", False)
		
	End Function
	
	''' <summary>
	''' Adds every payment's Amount, ignoring periods. There is no type distinction for payments, so
	''' all amounts add.
	''' </summary>
	Public Function CalcTotalPayments() As Decimal
		'
		' Returns the sum of all the payments for the 
		' entire loan 
		'
		On Error GoTo ErrorHandler
		
		Dim curAmount As Decimal
        Dim oPayment As Payment
		
		For Each oPayment In Payments

            System.Windows.Forms.Application.DoEvents()

            curAmount = oPayment.Amount
			CalcTotalPayments = CalcTotalPayments + curAmount
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalPayments", False)
		
	End Function
	
    ''' <summary>
    ''' Sums CalcTotalPeriodPayments for each period, so the work grows with Period times the number
    ''' of payments.
    ''' </summary>
    Public Function CalcTotalPaymentsUpTo(ByVal Period As Integer) As Decimal
        '
        ' Returns the entire amount of payments up to a Period, including that
        ' Period.
        '
        On Error GoTo ErrorHandler

        Dim intStart As Integer = 1
        Dim lngLoop As Integer
        Dim curPeriodCharges As Decimal

        For lngLoop = intStart To Period
            System.Windows.Forms.Application.DoEvents()
            curPeriodCharges = CalcTotalPeriodPayments(lngLoop)
            CalcTotalPaymentsUpTo = CalcTotalPaymentsUpTo + curPeriodCharges
        Next

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcTotalPaymentsUpTo", False)

    End Function
	''' <summary>
	''' Sum of payment amounts whose Period equals the given period. If no payment matches, the
	''' result is 0.
	''' </summary>
	Public Function CalcTotalPeriodPayments(ByVal Period As Integer) As Decimal
		On Error GoTo ErrorHandler
		
		Dim curAmount As Decimal
        Dim Payment As Payment
		
		For Each Payment In Payments

            System.Windows.Forms.Application.DoEvents()

            If Payment.Period = Period Then
                curAmount = Payment.Amount
                CalcTotalPeriodPayments = CalcTotalPeriodPayments + curAmount
            End If
		Next 
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalPeriodPayments", False)
		
	End Function
	
    ''' <summary>
    ''' Principal available at the given period: the amount of credit plus, unless NoTransactions is
    ''' True, the net transactions from period 1 to Period. Period is ByRef but is not changed here.
    ''' </summary>
    Public Function CalcTotalCreditUpTo(ByRef Period As Integer, Optional ByRef NoTransactions As Boolean = False) As Decimal
        '
        ' This function returns the total credit available at the
        ' moment of Period indicated.
        '
        On Error GoTo ErrorHandler

        Dim curTransactions As Decimal
        Dim curLoanAmountsPlusCharges As Decimal
        Dim curAmountOfCredit As Decimal

        ' Sum the loan amount and charges.  (Principal)
        curAmountOfCredit = CalcAmountOfCredit()

        ' Passing NoTransactions = True skips the transaction loop entirely, which is how
        ' CalcInterestOnBalance gets the bare credit amount cheaply.
        If Not NoTransactions Then   ' Find the total transactions up to this operation.
            curTransactions = Me.CalcTotalTransactionsUpTo(Period)
            curLoanAmountsPlusCharges = curAmountOfCredit + curTransactions
        Else   ' Should we NOT account for the transactions?
            curLoanAmountsPlusCharges = curAmountOfCredit
        End If

        CalcTotalCreditUpTo = curLoanAmountsPlusCharges

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcTotalPeriodCreditUpTo", False)

    End Function
	
	
	''' <summary>
	''' Despite the wording above, this is a running total of CalcTotalPeriodFee over periods 1
	''' through Period, not a single period.
	''' </summary>
	Public Function CalcTotalFeesUpTo(ByVal Period As Integer) As Decimal
		'
		' Returns the entire amount of fees for Period specified
		'
		On Error GoTo ErrorHandler
		
		Dim intStart As Integer = 1
		Dim lngLoop As Integer
		Dim curPeriodCharges As Decimal
		
		For lngLoop = intStart To Period
			
			System.Windows.Forms.Application.DoEvents()
			
			curPeriodCharges = CalcTotalPeriodFee(lngLoop)
			
			CalcTotalFeesUpTo = CalcTotalFeesUpTo + curPeriodCharges
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalFeesUpTo", False)
		
	End Function
	
	''' <summary>
	''' Running total of CalcTotalPeriodInsurance over periods 1 through Period.
	''' </summary>
	Public Function CalcTotalInsurancesUpTo(ByVal Period As Integer) As Decimal
		'
		' Returns the entire amount of Insurances
		'
		On Error GoTo ErrorHandler
		
		Dim intStart As Integer = 1
		Dim lngLoop As Integer
		Dim curPeriodCharges As Decimal
		
		For lngLoop = intStart To Period
			
			System.Windows.Forms.Application.DoEvents()
			
			curPeriodCharges = CalcTotalPeriodInsurance(lngLoop)
			
			CalcTotalInsurancesUpTo = CalcTotalInsurancesUpTo + curPeriodCharges
		Next 
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcTotalInsurancesUpTo", False)
		
	End Function
	
	Public Function CalcTotalPeriodCharges(ByVal Period As Integer) As Decimal
		'
		' Returns the total of charges for the especified period
		'
		CalcTotalPeriodCharges = CalcTotalPeriodFee(Period) + CalcTotalPeriodInsurance(Period)
		
	End Function
	
	''' <summary>
	''' Each part loops from period 1 to Period separately, so fees and insurances are each summed
	''' over the same range.
	''' </summary>
	Public Function CalcTotalChargesUpTo(ByVal Period As Integer) As Decimal
		'
		' Returns the entire amount of fees and insurances
		'
		CalcTotalChargesUpTo = CalcTotalFeesUpTo(Period) + CalcTotalInsurancesUpTo(Period)
		
	End Function
	
    ''' <summary>
    ''' Example: payments of 300 in a period whose interest due is 45 give a reduction of 255. A
    ''' negative result means the payments did not cover the interest.
    ''' </summary>
    Public Function CalcTotalPeriodReduction(ByVal Period As Integer) As Decimal
        '
        ' Returns the Period reduction generated after the installment deduction.
        '
        CalcTotalPeriodReduction = CalcTotalPeriodPayments(Period) - CalcInterestDue(Period)

    End Function
	
    ''' <summary>
    ''' This balance is the credit, plus transactions unless excluded, minus payments. Interest and
    ''' charges are not added here, unlike the two balance methods based on amortization and
    ''' installments.
    ''' </summary>
    Public Function CalcTotalBalanceUpTo(ByRef Period As Integer, Optional ByRef NoTransactions As Boolean = False) As Decimal
        '
        ' This function returns the total balance at the
        ' moment of Period indicated.
        '
        CalcTotalBalanceUpTo = CalcTotalCreditUpTo(Period, NoTransactions) - CalcTotalPaymentsUpTo(Period)

    End Function

	''' <summary>
	''' Same as CalcTotalBalanceUpTo evaluated at mlngPeriods.
	''' </summary>
	Public Function CalcTotalBalance(Optional ByRef NoTransactions As Boolean = False) As Decimal
		'
		' Calculate the total balance for the entire loan
		'
		CalcTotalBalance = CalcTotalCreditUpTo(mlngPeriods, NoTransactions) - CalcTotalPaymentsUpTo(mlngPeriods)

    End Function
	
	Public Function CalcTotalBalanceAgainstAmortization(ByVal Period As Integer) As Decimal
		'
		' Used to calculate the total balance for the especified period according to the amortization
		' table.
		'
	    Dim curAmount As Decimal = CalcAmountOfCredit
        Dim curInterest As Decimal = CalcTotalInterestUpTo(Period)
        Dim curCharges As Decimal = CalcTotalChargesUpTo(Period)
        Dim curAmortizations As Decimal = CalcTotalAmortizationsUpTo(Period)
        ' Example: credit 1000, interest 80, charges 20 and amortizations 400 give a balance of
        ' 700.
        CalcTotalBalanceAgainstAmortization = curAmount + curInterest + curCharges - curAmortizations

    End Function
	
	''' <summary>
	''' Same formula as CalcTotalBalanceAgainstAmortization, but it subtracts scheduled installments
	''' instead of amortizations.
	''' </summary>
	Public Function CalcTotalBalanceAgainstInstallment(ByVal Period As Integer) As Decimal
		'
		' Used to calculate the total balance for the especified period according to the installment due
		'
	    Dim curAmount As Decimal = CalcAmountOfCredit
        Dim curInterest As Decimal = CalcTotalInterestUpTo(Period)
        Dim curCharges As Decimal = CalcTotalChargesUpTo(Period)
        Dim curInstallments As Decimal = CalcTotalInstallmentsUpTo(Period)
        CalcTotalBalanceAgainstInstallment = curAmount + curInterest + curCharges - curInstallments

    End Function
	
	Public Function CalcFinalInstallment() As Decimal
		'
		' Returns the final installment
		'
		If mblnBalloon Then
			' For balloon loans the final installment is just the balloon amount. Otherwise it is
			' the regular installment due plus the final period's interest charges.
			CalcFinalInstallment = mcurBalloonAmount
		Else
			CalcFinalInstallment = mcurNormalInstallmentDue + CalcFinalInstallmentInterestCharges
		End If

    End Function
	
	Public Function CalcFinalInstallmentDue() As Decimal
		'
		' This function returns the final installment due.
		'
		On Error GoTo ErrorHandler
		
		' An interest-only loan's final installment due consists only of the final interest
		' charges.
		If mblnInterestOnly Then
			CalcFinalInstallmentDue = CalcFinalInstallmentInterestCharges
		Else
			
			' Otherwise it is the installment due for the last period, which is the balloon period
			' when mblnBalloon is set.
			CalcFinalInstallmentDue = CalcInstallmentDue(IIf(mblnBalloon, mlngBalloonPeriod, mlngPeriods))
			
		End If
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcFinalInstallmentDue", False)
		
	End Function
	
    ''' <summary>
    ''' Chooses the interest rule in a fixed order: Variable_Interest first, then Rule_of_78, then
    ''' interest-only flat-rate interest, and finally IPmt at the period rate. The principal is the
    ''' amount of credit plus total charges, and out-of-range periods return 0.
    ''' </summary>
    Public Function CalcInterestDue(ByVal Period As Integer) As Decimal
        '
        ' This function returns the interest due a given installment
        ' is due.
        '
        On Error GoTo ErrorHandler

        Dim dblRate As Double
        Dim curLoanAmountsPlusCharges As Decimal
        Dim dblTotalPeriods As Double
        Dim curBalloonAfterInstallment As Decimal
        Dim dblStartPeriod As Double
        Dim dblTempRate As Double

        ' When interest runs from the loan date, the periods before the first installment are
        ' added to NPer. Example: 12 installments plus 1.5 lead-in periods give 13.5.
        If menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date Then dblStartPeriod = CalcPeriodsFromLoanDateToFirstInstallment()

        dblTotalPeriods = mlngPeriods + dblStartPeriod

        curLoanAmountsPlusCharges = CalcAmountOfCredit + CalcTotalCharges

        If mblnBalloon Then
            ' The balloon future value is reduced by one regular installment, treating the final
            ' installment as paid along with the balloon.
            curBalloonAfterInstallment = (mcurBalloonAmount - mcurResidual) - mcurNormalInstallment
        Else
            curBalloonAfterInstallment = -mcurResidual
        End If

        ' For variable interest, the period's combined rate from the Interest entries is converted
        ' to a per-period rate.
        If menuInterestMethod = InterestMethodEnum.Variable_Interest Then

            dblTempRate = CalcVariableInterestPeriodRate(Period)
            dblRate = CalcPeriodRate2(dblTempRate)

            ' IPmt example: rate 0.01, period 1, NPer 12, PV -1000, FV 0 and Due at end of period
            ' give 10. With Due at the start of the period, the first period's interest is 0.
            If ((mlngPeriods <> 0) And (Period <> 0) And (Period <= dblTotalPeriods)) Then
                CalcInterestDue = IPmt(dblRate, Period, dblTotalPeriods, -curLoanAmountsPlusCharges, curBalloonAfterInstallment, menuInstallmentDue)
            End If

        ElseIf menuInterestMethod = InterestMethodEnum.Rule_of_78 Then
            ' Rule of 78 takes precedence over the interest-only flag and always uses mlngPeriods
            ' as the term.
            CalcInterestDue = Me.CalcRuleOf78InterestDue(Period, mlngPeriods)
        ElseIf mblnInterestOnly Then
            ' Interest-only loans charge flat-rate interest each period. Only the final period may
            ' switch to the final-installment rate.
            If Period = (If(mblnBalloon, mlngBalloonPeriod, mlngPeriods)) Then
                If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
                    CalcInterestDue = CalcPeriodFlatRateInterest()
                Else
                    dblTempRate = CalcFinalInstallmentInterestRate()
                    CalcInterestDue = CalcPeriodFlatRateInterest2(dblTempRate)
                End If
            Else
                CalcInterestDue = CalcPeriodFlatRateInterest()
            End If
        Else
            ' For ordinary loans, only the final period (the balloon period or mlngPeriods) may
            ' use the alternative final-installment rate. Every other period uses CalcPeriodRate.
            If Period = (If(mblnBalloon, mlngBalloonPeriod, mlngPeriods)) Then
                If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
                    dblRate = CalcPeriodRate()
                Else
                    dblTempRate = CalcFinalInstallmentInterestRate()
                    dblRate = CalcPeriodRate2(dblTempRate)
                End If
            Else
                dblRate = CalcPeriodRate()
            End If

            If ((mlngPeriods <> 0) And (Period <> 0) And (Period <= dblTotalPeriods)) Then
                CalcInterestDue = IPmt(dblRate, Period, dblTotalPeriods, -curLoanAmountsPlusCharges, curBalloonAfterInstallment, menuInstallmentDue)
            End If
        End If

        Exit Function
ErrorHandler:
        Call SetError(Err, "CalcInterestDue", False)

    End Function
	
	''' <summary>
	''' Same rule order and principal as CalcInterestDue, but the future value is always the negated
	''' residual. The balloon amount therefore only affects which period counts as final.
	''' </summary>
	Public Function CalcAmortizationInterestDue(ByVal Period As Long) As Decimal
		'
		' This function returns the interest due a given installment
		' is due.
		'
		On Error GoTo ErrorHandler
		
		Dim dblRate As Double
		Dim curLoanAmountsPlusCharges As Decimal
		Dim dblTotalPeriods As Double
		Dim curBalloonAfterInstallment As Decimal
		Dim dblStartPeriod As Double
		Dim dblTempRate As Double
		
		curLoanAmountsPlusCharges = CalcAmountOfCredit + CalcTotalCharges
		
		
		curBalloonAfterInstallment = -mcurResidual
		
		
		' The lead-in periods extend NPer here exactly as in CalcInterestDue, so both methods
		' agree on the schedule length.
		If menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date Then dblStartPeriod = CalcPeriodsFromLoanDateToFirstInstallment
		
		dblTotalPeriods = mlngPeriods + dblStartPeriod
		
		
		
		If menuInterestMethod = InterestMethodEnum.Variable_Interest Then
			
			dblTempRate = CalcVariableInterestPeriodRate(Period)
			dblRate = CalcPeriodRate2(dblTempRate)
			
			If ( _
				(mlngPeriods <> 0) And _
				(Period <> 0) And _
				(Period <= dblTotalPeriods)) Then
				
				CalcAmortizationInterestDue = IPmt(dblRate, Period, dblTotalPeriods, -curLoanAmountsPlusCharges, curBalloonAfterInstallment, menuInstallmentDue)
				
			End If
			
		ElseIf menuInterestMethod = InterestMethodEnum.Rule_of_78 Then
            ' Rule of 78 gives the same value here as in CalcInterestDue and
            ' CalcInterestOnBalance.
            CalcAmortizationInterestDue = Me.CalcRuleOf78InterestDue(Period, mlngPeriods)
        ElseIf mblnInterestOnly Then			
			If Period = (If(mblnBalloon, mlngBalloonPeriod, mlngPeriods)) Then
				If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
					CalcAmortizationInterestDue = CalcPeriodFlatRateInterest
				Else
					dblTempRate = CalcFinalInstallmentInterestRate()
					CalcAmortizationInterestDue = CalcPeriodFlatRateInterest2(dblTempRate)
				End If
			Else
				CalcAmortizationInterestDue = CalcPeriodFlatRateInterest
			End If
			
		Else
			
			If Period = (If(mblnBalloon, mlngBalloonPeriod, mlngPeriods)) Then

                If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
                    dblRate = CalcPeriodRate()
                Else
                    dblTempRate = CalcFinalInstallmentInterestRate()
                    dblRate = CalcPeriodRate2(dblTempRate)
                End If
			Else
                dblRate = CalcPeriodRate()
			End If
			
			If ( _
				(mlngPeriods <> 0) And _
				(Period <> 0) And _
				(Period <= dblTotalPeriods)) Then
				
				CalcAmortizationInterestDue = IPmt(dblRate, Period, dblTotalPeriods, -curLoanAmountsPlusCharges, curBalloonAfterInstallment, menuInstallmentDue)
				
			End If
			
		End If
		
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcAmortizationInterestDue", False)
		
	End Function
	
	''' <summary>
	''' Scheduled interest on the balance for one period, before transaction interest;
	''' CalcTotalInterestUpTo adds transaction interest separately. The principal is the bare amount
	''' of credit plus total charges. Passing NoTransactions = True means no transactions enter the
	''' principal, even though the Period is passed along.
	''' </summary>
	Public Function CalcInterestOnBalance(ByVal Period As Integer) As Decimal
		'
		' This function returns the interest due on the balance for a given
		' installment due.
		'
		On Error GoTo ErrorHandler
		
		Dim dblRate As Double
		Dim dblTotalPeriods As Double
		Dim dblStartPeriod As Double
		Dim dblTempRate As Double
		
		Dim curLoanAmountsPlusCharges As Decimal
		
		Dim curTransactionsAverage As Decimal
		
		
		If menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date Then dblStartPeriod = CalcPeriodsFromLoanDateToFirstInstallment
		
		
		dblTotalPeriods = mlngPeriods + dblStartPeriod
		
		' Sum the loan amount, the charges, but not the transactions.
		curLoanAmountsPlusCharges = CalcTotalCreditUpTo(Period, True) + CalcTotalCharges
		
		' Regular installments falling after the balloon period, used to shrink the balloon future
		' value. Example: 36 periods, balloon at 24 and an installment of 100 give 1200.
		curTransactionsAverage = (mlngPeriods - mlngBalloonPeriod) * mcurNormalInstallment
		
		Dim curBalloonAfterInstallment As Decimal
		
		If mblnBalloon Then
			
			' Continuing the example, a balloon amount of 5000 with residual 0 gives a future
			' value of 3800. A balloon of 1200 or less falls back to the negated residual.
			If mcurBalloonAmount - curTransactionsAverage > 0 Then
				
				curBalloonAfterInstallment = (mcurBalloonAmount - curTransactionsAverage - mcurResidual)
				
			Else
				
				curBalloonAfterInstallment = -mcurResidual
				
			End If
			
			
		Else
			
			curBalloonAfterInstallment = -mcurResidual
			
		End If
		
		If menuInterestMethod = InterestMethodEnum.Variable_Interest Then
            dblTempRate = CalcVariableInterestPeriodRate(Period)
            dblRate = CalcPeriodRate2(dblTempRate)

			If ( _
				(mlngPeriods <> 0) And _
				(Period <> 0) And _
				(Period <= dblTotalPeriods)) Then
				
				CalcInterestOnBalance = IPmt(dblRate, Period, dblTotalPeriods, -curLoanAmountsPlusCharges, curBalloonAfterInstallment, menuInstallmentDue)
				
			End If
			
		ElseIf menuInterestMethod = InterestMethodEnum.Rule_of_78 Then
            ' Rule of 78 ignores the balloon adjustment computed above.
            CalcInterestOnBalance = Me.CalcRuleOf78InterestDue(Period, mlngPeriods)
        ElseIf mblnInterestOnly Then
			
			If Period = (If(mblnBalloon, mlngBalloonPeriod, mlngPeriods)) Then
				
				If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
					CalcInterestOnBalance = CalcPeriodFlatRateInterest
				Else
					dblTempRate = CalcFinalInstallmentInterestRate()
                    CalcInterestOnBalance = CalcPeriodFlatRateInterest2(dblTempRate)
				End If
				
			Else
				
				CalcInterestOnBalance = CalcPeriodFlatRateInterest
				
			End If
			
		Else
			
			If Period = (If(mblnBalloon, mlngBalloonPeriod, mlngPeriods)) Then
				
                If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
                    dblRate = CalcPeriodRate()
                Else
                    dblTempRate = CalcFinalInstallmentInterestRate()
                    dblRate = CalcPeriodRate2(dblTempRate)
                End If
			Else
                dblRate = CalcPeriodRate()
			End If
			
			If ( _
				(mlngPeriods <> 0) And _
				(Period <> 0) And _
				(Period <= dblTotalPeriods)) Then
				
				' Only this IPmt branch and the variable-interest branch use the adjusted balloon
				' future value. The flat-rate and Rule of 78 branches never read it.
				CalcInterestOnBalance = IPmt(dblRate, Period, dblTotalPeriods, -curLoanAmountsPlusCharges, curBalloonAfterInstallment, menuInstallmentDue)
				
			End If
			
		End If
		
		Exit Function
ErrorHandler: 
		SetError(Err, "CalcInterestOnBalance", False)
		
	End Function
	
End Class
