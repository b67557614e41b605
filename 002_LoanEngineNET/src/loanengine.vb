Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Xml.XPath
Imports System

Partial Public Class Loan
    Inherits EngineDataClassBase

    ''' <summary>
    ''' Returns one collection period after the final installment date, e.g. monthly with a final
    ''' installment on 15 March gives 15 April; VB DateAdd clamps month ends, so 31 January plus one
    ''' month gives the last day of February.
    ''' </summary>
    Public Function CalcInterestEndDate() As Date
        'Calculates the end date of interest calculation

        On Error GoTo CalcInterestEndDate_Error

        ' A collection value with no matching case leaves the return as the default Date.
        Select Case menuCollection
            Case PeriodEnum.Daily_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, 1, CalcFinalInstallmentDate())
            Case PeriodEnum.Weekly_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, 1, CalcFinalInstallmentDate())
            Case PeriodEnum.Bi_Weekly_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, 2, CalcFinalInstallmentDate())
            Case PeriodEnum.Weekly_Period_4
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, 4, CalcFinalInstallmentDate())
            Case PeriodEnum.Monthly_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, 1, CalcFinalInstallmentDate())
            Case PeriodEnum.Monthly_Period_2
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, 2, CalcFinalInstallmentDate())
            Case PeriodEnum.Quarterly_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, 3, CalcFinalInstallmentDate())
            Case PeriodEnum.Monthly_Period_4
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, 4, CalcFinalInstallmentDate())
            Case PeriodEnum.Semi_Yearly_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, 6, CalcFinalInstallmentDate())
            Case PeriodEnum.Yearly_Period
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Year, 1, CalcFinalInstallmentDate())
            Case PeriodEnum.Custom_Period
                ' Custom periods add mintCollectionDays days rather than a calendar unit.
                CalcInterestEndDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, mintCollectionDays, CalcFinalInstallmentDate())
        End Select
        
        Exit Function
' Errors are passed to SetError, and the function then returns whatever value was assigned before
' the failure.
CalcInterestEndDate_Error:
        SetError(Err, "CalcInterestEndDate", False)
    End Function

    ''' <summary>
    ''' Moves forward from the first installment date by mlngPeriods - 1 periods, since the first
    ''' installment is itself period 1; e.g. 12 monthly periods starting 1 February end on 1 January
    ''' of the next year, and one period returns the first installment date unchanged.
    ''' </summary>
    Public Function CalcFinalInstallmentDate() As Date
        'Calculates the date of the last installment or date on which the loan will be fully paid

        On Error GoTo CalcFinalInstallmentDate_Error


        Select Case menuCollection
            Case PeriodEnum.Daily_Period
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, mlngPeriods - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Weekly_Period
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, mlngPeriods - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Bi_Weekly_Period
                ' Multi-week periods scale the week count, e.g. 10 bi-weekly installments end (10
                ' - 1) * 2 = 18 weeks after the first.
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, (mlngPeriods - 1) * 2, mdteFirstInstallmentDate)
            Case PeriodEnum.Weekly_Period_4
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, (mlngPeriods - 1) * 4, mdteFirstInstallmentDate)
            Case PeriodEnum.Monthly_Period
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, mlngPeriods - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Monthly_Period_2
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, (mlngPeriods - 1) * 2, mdteFirstInstallmentDate)
            Case PeriodEnum.Quarterly_Period
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, (mlngPeriods - 1) * 3, mdteFirstInstallmentDate)
            Case PeriodEnum.Monthly_Period_4
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, (mlngPeriods - 1) * 4, mdteFirstInstallmentDate)
            Case PeriodEnum.Semi_Yearly_Period
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Month, (mlngPeriods - 1) * 6, mdteFirstInstallmentDate)
            Case PeriodEnum.Yearly_Period
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Year, mlngPeriods - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Custom_Period
                ' Custom schedules step by whole days, e.g. 5 periods of 10 days end 40 days after
                ' the first installment.
                CalcFinalInstallmentDate = DateAdd(Microsoft.VisualBasic.DateInterval.Day, (mlngPeriods - 1) * mintCollectionDays, mdteFirstInstallmentDate)
        End Select

        Exit Function

CalcFinalInstallmentDate_Error:

        SetError(Err, "CalcFinalInstallmentDate", False)
    End Function

    ''' <summary>
    ''' e.g. amount 1000 with advance 100 gives 900 of credit.
    ''' </summary>
    Public Function CalcAmountOfCredit() As Decimal
        'Calculates the net amount of credit - amount received by the customer
        'Also called amount financed

        CalcAmountOfCredit = mcurAmount - mcurAdvance

    End Function

    ''' <summary>
    ''' Depends on mcurInterestCharges having been set beforehand; it is read here, not
    ''' recalculated.
    ''' </summary>
    Public Function CalcTotalChargeForCredit() As Decimal
        'The total charge for credit is the sum of the interest charge and the credit-linked charges

        CalcTotalChargeForCredit = mcurInterestCharges + CalcTotalCharges()

    End Function

    ''' <summary>
    ''' The amount of credit plus the advance and the charge for credit, e.g. amount 1000, advance
    ''' 100 and charge for credit 200 give 900 + 100 + 200 = 1200.
    ''' </summary>
    Public Function CalcTotalAmountPayable() As Decimal
        'total amount payable by the customer under the terms of the loan agreement

        CalcTotalAmountPayable = CalcAmountOfCredit() + mcurAdvance + CalcTotalChargeForCredit()

    End Function

    Public Function CalcBalancePayable() As Decimal
        'Calculate the balance payable by the customer
        'not including the nominal rate amortization

        If mblnInterestOnly Then
            ' With interest-only loans no principal is included, so the balance is the charge for
            ' credit alone.
            CalcBalancePayable = CalcTotalChargeForCredit()
        Else
            CalcBalancePayable = CalcAmountOfCredit() + CalcTotalChargeForCredit()
        End If
    End Function

    ''' <summary>
    ''' Uses the loan's own mdblInterestRate; the 2-suffixed variants take a rate argument so other
    ''' rates can be priced with the same formula.
    ''' </summary>
    Public Function CalcAnnualFlatRateInterest() As Decimal
        'Alias to flat rate interest

        CalcAnnualFlatRateInterest = CalcFlatRateInterest2(mdblInterestRate)
    End Function

    Public Function CalcAnnualFlatRateInterest2(ByRef InterestRate As Double) As Decimal
        'Alias to flat rate interest

        CalcAnnualFlatRateInterest2 = CalcFlatRateInterest2(InterestRate)

    End Function

    Public Function CalcPeriodFlatRateInterest() As Decimal
        'The period implicit annual rate can be calculated by dividing the annual rate of interest
        'by the number of collections in each year

        CalcPeriodFlatRateInterest = CalcPeriodFlatRateInterest2(mdblInterestRate)
    End Function

    ''' <summary>
    ''' Spreads the annual flat interest over the collections in a year, e.g. annual flat interest
    ''' 120 with CalcCollectionFactor returning 12 gives 10 per collection.
    ''' </summary>
    Public Function CalcPeriodFlatRateInterest2(ByRef InterestRate As Double) As Decimal
        'The period implicit annual rate can be calculated by dividing the annual rate of interest
        'by the number of collections in each year

        CalcPeriodFlatRateInterest2 = CalcAnnualFlatRateInterest2(InterestRate) / CalcCollectionFactor()
    End Function

    Public Function CalcTotalFlatRateInterest() As Decimal
        'The nominal interest charge in flat rate loans is
        'the period implicit amount of interest multiplied by the number
        'of collections

        CalcTotalFlatRateInterest = CalcTotalFlatRateInterest2(mdblInterestRate)
    End Function

    ''' <summary>
    ''' Default_Rate charges the period interest on every installment; otherwise mlngPeriods - 1
    ''' installments use the given rate and the last uses CalcFinalInstallmentInterestRate, e.g. 12
    ''' periods at 10 plus a final period at 4 gives 11 * 10 + 4 = 114.
    ''' </summary>
    Public Function CalcTotalFlatRateInterest2(ByRef InterestRate As Double) As Decimal
        'The nominal interest charge in flat rate loans is
        'multiplied by the number of collections except for the final payment
       
        If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
            CalcTotalFlatRateInterest2 = CalcPeriodFlatRateInterest2(InterestRate) * mlngPeriods
        Else
            CalcTotalFlatRateInterest2 = CalcPeriodFlatRateInterest2(InterestRate) * (mlngPeriods - 1) + CalcPeriodFlatRateInterest2(CalcFinalInstallmentInterestRate())
        End If
    End Function

    ''' <summary>
    ''' Annualises the rate by the interest-period factor and applies it to credit plus charges,
    ''' e.g. monthly interest in a 365-day year gives factor 12, a 1% rate gives 0.12, and 1000 of
    ''' credit gives 120.
    ''' </summary>
    Public Function CalcFlatRateInterest2(ByRef InterestRate As Double) As Decimal
        'Total interest for average balance based on implicit nominal
        'annual rate and number of years represented by the lump sum

        Dim curCredit As Decimal
        Dim sngAnnualPeriods As Double

        ' Charges are added to the credit, so they bear interest as well.
        curCredit = CalcAmountOfCredit() + CalcTotalCharges()

        ' Despite its name, this holds the rate fraction for a year (factor times rate / 100), not
        ' a count of periods.
        sngAnnualPeriods = CalcAnnualInterestFactor() * (InterestRate / 100)

        CalcFlatRateInterest2 = curCredit * sngAnnualPeriods

    End Function

    ''' <summary>
    ''' Always runs exactly eight passes with no convergence test; each pass values the up-front
    ''' installments from the current normal installment, stores the interest and the up-front
    ''' total, and then re-runs Calculate and CalculateInstallments, so the next pass works from the
    ''' values those calls leave behind.
    ''' </summary>
    Public Function CalcUpFrontTotal(ByRef NumberInstallments As Double) As Decimal
        Dim intCount As Short
        Dim curClientInstallments As Decimal

        On Error GoTo CalcUpFrontTotal_Error

        'Up Front is
        ' I = Interest charges * P
        ' n = Number of installment
        ' a = Acquired number of installments
        ' u Total collectable up front = ( ( ( I / n ) * P ) * a )

        For intCount = 1 To 8
            ' NumberInstallments is the count taken up front, e.g. 2 installments of 150 give 300.
            curClientInstallments = CalcNormalInstallment() * NumberInstallments
            mcurAmortizationInterest = CalcTotalInterestCharges()
            mcurUpFrontTotal = curClientInstallments
            Calculate()
            CalculateInstallments()
        Next

        ' Returns only the value stored on the eighth pass.
        CalcUpFrontTotal = mcurUpFrontTotal

        Exit Function

CalcUpFrontTotal_Error:

        SetError(Err, "CalcUpFrontTotal", False)
    End Function

    ''' <summary>
    ''' Scales a shortened year against 365 days, e.g. a 360-day year gives 360 / 365 ≈ 0.9863; a
    ''' year type not listed returns 0.
    ''' </summary>
    Public Function CalcYearAdjust() As Double
        Select Case menuYearType
            Case YearTypeEnum.Day_Year_365
                CalcYearAdjust = 1
            Case YearTypeEnum.Day_Year_364
                CalcYearAdjust = 364 / 365
            Case YearTypeEnum.Day_Year_360
                CalcYearAdjust = 360 / 365
        End Select

    End Function

    ''' <summary>
    ''' Returns how many interest periods make up a year, adjusted for year length, e.g. monthly
    ''' interest in a 360-day year gives 12 / (360 / 365) ≈ 12.1667; No_Interest returns 0, so every
    ''' interest amount built on it is zero.
    ''' </summary>
    Public Function CalcAnnualInterestFactor() As Double
        Dim sngYearAdjust As Double

        sngYearAdjust = CalcYearAdjust()

        Select Case menuInterestMethod
            Case InterestMethodEnum.No_Interest
                CalcAnnualInterestFactor = 0
            Case InterestMethodEnum.Daily_Interest
                CalcAnnualInterestFactor = 365
            Case InterestMethodEnum.Weekly_Interest
                CalcAnnualInterestFactor = 52
            Case InterestMethodEnum.Bi_Weekly_Interest
                CalcAnnualInterestFactor = 26
            Case InterestMethodEnum.Weekly_Interest_4
                CalcAnnualInterestFactor = 13
            Case InterestMethodEnum.Monthly_Interest
                CalcAnnualInterestFactor = 12
            Case InterestMethodEnum.Monthly_Interest_2
                CalcAnnualInterestFactor = 6
            Case InterestMethodEnum.Quarterly_Interest
                CalcAnnualInterestFactor = 4
            Case InterestMethodEnum.Monthly_Interest_4
                CalcAnnualInterestFactor = 3
            Case InterestMethodEnum.Semi_Yearly_Interest
                CalcAnnualInterestFactor = 2
            Case InterestMethodEnum.Yearly_Interest
                CalcAnnualInterestFactor = 1
            ' Rule_of_78 is weighted the same as Yearly_Interest, so its rate is treated as
            ' annual; so are a Variable_Interest profile's rates, which its Default entries take
            ' from the loan's own rate.
            Case InterestMethodEnum.Rule_of_78, InterestMethodEnum.Variable_Interest
                CalcAnnualInterestFactor = 1
        End Select

        ' A year adjust below 1 raises the factor, so short-year loans accrue slightly more
        ' interest per year.
        CalcAnnualInterestFactor = CalcAnnualInterestFactor / sngYearAdjust
    End Function

    Public Function CalcPeriodRate() As Double
        'Calculates the periodic interest rate
        CalcPeriodRate = CalcPeriodRate2(mdblInterestRate)
    End Function

    ''' <summary>
    ''' Converts the rate to an annual fraction and then divides it across collections, e.g. monthly
    ''' interest at 1% in a 365-day year gives 0.12, and 12 collections a year give 0.01 per
    ''' collection.
    ''' </summary>
    Public Function CalcPeriodRate2(ByRef InterestRate As Double) As Double
        'Calculates the periodic interest rate
        Dim sngAnnualFactor As Double

        sngAnnualFactor = CalcAnnualInterestFactor()
        CalcPeriodRate2 = sngAnnualFactor * InterestRate / 100
        CalcPeriodRate2 = CalcCollectionRate(CalcPeriodRate2)
    End Function
    ''' <summary>
    ''' Divides by the collection factor only when it is positive; otherwise the result stays 0,
    ''' which avoids dividing by zero.
    ''' </summary>
    Public Function CalcCollectionRate(ByRef InterestRate As Double) As Double
        Dim sngCollectionFactor As Double

        sngCollectionFactor = CalcCollectionFactor()
        If sngCollectionFactor > 0 Then CalcCollectionRate = InterestRate / sngCollectionFactor
    End Function
    ''' <summary>
    ''' Converts the lead-in days into collection periods on a fixed 365-day basis whatever
    ''' menuYearType is, e.g. 61 days with a collection factor of 12 gives about 2.005 periods.
    ''' </summary>
    Public Function CalcPeriodsFromLoanDateToFirstInstallment() As Double
        Dim sngDaysDifference As Double

        'Calculates the number of periods from the loan date to the first installment
        'Used to calculate interest in advance

        sngDaysDifference = VB.DateDiff("d", mdteLoanDate, mdteFirstInstallmentDate)

        ' A first installment on or before the loan date gives 0 periods.
        If sngDaysDifference > 0 Then
            CalcPeriodsFromLoanDateToFirstInstallment = (sngDaysDifference / 365) * CalcCollectionFactor()
        End If

    End Function

    ''' <summary>
    ''' With Default_Rate, the total to collect (less any balloon) is split evenly over all periods
    ''' or the balloon period; otherwise CalcFinalInstallmentDue is taken out first and the rest is
    ''' split over one fewer period, e.g. credit 1000 plus interest 200 over 12 periods gives 100,
    ''' and with a final installment of 90 gives (1200 - 90) / 11 ≈ 100.91.
    ''' </summary>
    Public Function CalcNormalInstallmentDue() As Decimal
        Dim curInterest As Decimal

        'The normal installment is calculated as the sum of
        'the amortization interest, one instalment of nominal
        'amortization and the amount of repayment from merme

        On Error GoTo CalcNormalInstallmentDue_Error

        If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
            If mblnInterestOnly Then
                If mblnBalloon Then
                    ' Interest-only balloon loans spread the interest over mlngBalloonPeriod + 1
                    ' installments.
                    curInterest = mcurInterestCharges / (mlngBalloonPeriod + 1)
                Else
                    curInterest = mcurAmortizationInterest / mlngPeriods
                End If
            Else
                If mblnBalloon Then
                    ' The balloon amount is excluded here because it is collected as its own lump
                    ' sum.
                    curInterest = (CalcAmountOfCredit() + mcurInterestCharges - mcurBalloonAmount) / mlngBalloonPeriod
                Else
                    curInterest = (CalcAmountOfCredit() + mcurAmortizationInterest) / mlngPeriods
                End If
            End If
        Else
            If mblnInterestOnly Then
                If mblnBalloon Then
                    curInterest = (mcurInterestCharges - CalcFinalInstallmentDue()) / mlngBalloonPeriod
                Else
                    ' With mlngPeriods = 1 the divisor is zero; the division raises an error, the
                    ' handler runs, and 0 is returned.
                    curInterest = (mcurAmortizationInterest - CalcFinalInstallmentDue()) / (mlngPeriods - 1)
                End If
            Else
                If mblnBalloon Then
                    curInterest = (CalcAmountOfCredit() + mcurInterestCharges - CalcFinalInstallmentDue() - mcurBalloonAmount) / mlngBalloonPeriod
                Else
                    curInterest = (CalcAmountOfCredit() + mcurAmortizationInterest - CalcFinalInstallmentDue()) / (mlngPeriods - 1)
                End If
            End If
        End If

        ' curInterest holds the whole installment amount, not only its interest part.
        CalcNormalInstallmentDue = curInterest

        Exit Function

CalcNormalInstallmentDue_Error:

        SetError(Err, "CalcNormalInstallmentDue", False)
    End Function

    ''' <summary>
    ''' Sums CalcInstallmentDue period by period, leaving out the last period when it is priced at a
    ''' separate final rate.
    ''' </summary>
    Public Function CalcTotalNormalInstallmentDue() As Decimal

        'This is to be used to calculate the amount
        'of installment for schedules with interest charged
        'on final installment also
        Dim intCount As Integer
        Dim intEndCount As Integer

        On Error GoTo CalcTotalNormalInstallmentDue_Error


        If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
            intEndCount = mlngPeriods
        Else
            intEndCount = mlngPeriods - 1
        End If

        For intCount = 1 To intEndCount
            CalcTotalNormalInstallmentDue = CalcTotalNormalInstallmentDue + CalcInstallmentDue(intCount)
        Next


        Exit Function

CalcTotalNormalInstallmentDue_Error:

        SetError(Err, "CalcTotalNormalInstallmentDue", False)
    End Function

    Public Function CalcTotalInstallmentsDue() As Decimal

        'sums all installments due up to the last period
        'useful for calculating the early payoff quotations

        On Error GoTo CalcTotalInstallmentsDue_Error

        ' Covers every period, including the final one, regardless of
        ' menuFinalInstallmentInterestMode.
        CalcTotalInstallmentsDue = CalcInstallmentDueUpTo(mlngPeriods)

        Exit Function

CalcTotalInstallmentsDue_Error:

        SetError(Err, "CalcTotalInstallmentsDue", False)
    End Function

    Public Function CalcTotalPrincipalDue() As Decimal
        'Calculates the total amount of principal due on the loan

        On Error GoTo CalcTotalPrincipalDue_Error


        CalcTotalPrincipalDue = CalcPrincipalDueUpTo(mlngPeriods)
        Exit Function


CalcTotalPrincipalDue_Error:

        SetError(Err, "CalcTotalPrincipalDue", False)
    End Function

    Public Function CalcTotalAmortizationInterest() As Decimal
        'Total amount of interest due on the loan under the flat rate policy

        On Error GoTo CalcTotalInterestCharges_Error

        CalcTotalAmortizationInterest = CalcAmortizationInterestDueUpTo(mlngPeriods)


        Exit Function


CalcTotalInterestCharges_Error:

        SetError(Err, "CalcTotalAmortizationInterest", False)
    End Function


    ''' <summary>
    ''' Balloon loans take their interest from CalcTotalBalloonInterest; all other loans sum the
    ''' per-period amortization interest.
    ''' </summary>
    Public Function CalcTotalInterestDue() As Decimal
        'Returns the amount of total interest due on the loan
        'regardless of the interest method

        On Error GoTo CalcTotalInterestDue_Error

        If mblnBalloon Then
            CalcTotalInterestDue = CalcTotalBalloonInterest()
        Else
            CalcTotalInterestDue = CalcTotalAmortizationInterest()
        End If

        Exit Function


CalcTotalInterestDue_Error:

        SetError(Err, "CalcTotalInterestDue", False)
    End Function

    ''' <summary>
    ''' Periodic rate times the number of interest-bearing periods times credit plus charges, e.g.
    ''' 0.01 per period, 12 periods plus 2 lead-in periods and 1000 of credit give 14 * 0.01 * 1000
    ''' = 140.
    ''' </summary>
    Public Function CalcTotalDueInterestCharges() As Decimal
        Dim sngPeriodTotal As Double
        Dim sngPeriodsFromLoanToFirstInstallment As Double


        'The total interest incharges including interest charged
        'for the first installment when payments begin a period
        'after the loan is disbursed
        On Error GoTo CalcTotalDueInterestCharges_Error

        ' Only Loan_Initial_Date adds the fractional periods between disbursement and the first
        ' installment.
        If menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date Then
            sngPeriodTotal = mlngPeriods + CalcPeriodsFromLoanDateToFirstInstallment()
        Else
            sngPeriodTotal = mlngPeriods
        End If

        CalcTotalDueInterestCharges = CalcPeriodRate() * sngPeriodTotal * (CalcAmountOfCredit() + CalcTotalCharges())

        Exit Function


CalcTotalDueInterestCharges_Error:

        SetError(Err, "CalcTotalDueInterestCharges", False)
    End Function

    ''' <summary>
    ''' Cumulative sums like this one call the per-period method once for each period from 1 up to
    ''' Period, so a Period of 0 or less returns 0.
    ''' </summary>
    Public Function CalcPrincipalDueUpTo(ByVal Period As Integer) As Decimal
        'Calculates the total principal amount due upto the specified period (inclusive)
        Dim intCounter As Integer

        On Error GoTo CalcPrincipalDueUpTo_Error


        For intCounter = 1 To Period
            CalcPrincipalDueUpTo = CalcPrincipalDueUpTo + CalcPrincipalDue(intCounter)
        Next

        Exit Function

CalcPrincipalDueUpTo_Error:

        SetError(Err, "CalcPrincipalDueUpTo", False)
    End Function

    Public Function CalcInterestDueUpTo(ByVal Period As Integer) As Decimal
        'Calculates the total interest amount due upto the specified period (inclusive)
        Dim intCounter As Integer

        On Error GoTo CalcInterestDueUpTo_Error


        For intCounter = 1 To Period
            CalcInterestDueUpTo = CalcInterestDueUpTo + CalcInterestDue(intCounter)
        Next


        Exit Function

CalcInterestDueUpTo_Error:

        SetError(Err, "CalcInterestDueUpTo", False)
    End Function

    ''' <summary>
    ''' Takes a Long, unlike the Integer-based cumulative methods next to it.
    ''' </summary>
    Public Function CalcAmortizationInterestDueUpTo(ByVal Period As Long) As Decimal
        'Calculates the total interest amount due upto the specified period (inclusive)
        Dim intCounter As Long

        On Error GoTo CalcInterestDueUpTo_Error


        For intCounter = 1 To Period
            CalcAmortizationInterestDueUpTo = CalcAmortizationInterestDueUpTo + CalcAmortizationInterestDue(intCounter)
        Next

        Exit Function

CalcInterestDueUpTo_Error:

        SetError(Err, "CalcInterestDueUpTo", False)
    End Function

    Public Function CalcInstallmentDueUpTo(ByVal Period As Integer) As Decimal
        'Calculates the total installment amount due upto the specified period (inclusive)
        Dim intCounter As Integer

        On Error GoTo CalcPrincipalDueUpTo_Error

        For intCounter = 1 To Period
            CalcInstallmentDueUpTo = CalcInstallmentDueUpTo + CalcInstallmentDue(intCounter)
        Next

        Exit Function

CalcPrincipalDueUpTo_Error:

        SetError(Err, "CalcInstallmentDueUpTo", False)
    End Function

    ''' <summary>
    ''' Arrears over the whole term, taken as arrears up to mlngPeriods.
    ''' </summary>
    Public Function CalcTotalArrears() As Decimal
        Dim curTotalInstallmentsDue As Decimal

        On Error GoTo CalcTotalArrears_Error

        'the actual balance due till date is calculated by subtracting
        'what is collected (payments) from the installments that were expected to be
        'collected till date
        CalcTotalArrears = CalcTotalArrearsUpTo(mlngPeriods)
        Exit Function

CalcTotalArrears_Error:
        SetError(Err, "CalcTotalArrears", False)
    End Function
    ''' <summary>
    ''' Adds up each period's arrears independently, so a period that was overpaid (negative
    ''' arrears) offsets a shortfall elsewhere, e.g. 50 and -20 give 30.
    ''' </summary>
    Public Function CalcTotalArrearsUpTo(ByVal Period As Integer) As Decimal

        'Calculates the total arrears up to the specified period (inclusive)
        Dim curTotalSubsidized As Decimal
        Dim curInstallmentsDue As Decimal
        Dim curTotalPeriodArrears As Decimal
        Dim intPeriodCounter As Integer

        On Error GoTo CalcTotalArrearsUpTo_Error

        For intPeriodCounter = 1 To Period
            curTotalPeriodArrears = CalcTotalPeriodArrears(intPeriodCounter)
            CalcTotalArrearsUpTo = CalcTotalArrearsUpTo + curTotalPeriodArrears
        Next

        Exit Function
CalcTotalArrearsUpTo_Error:
        SetError(Err, "CalcTotalArrearsUpTo", False)
    End Function
    ''' <summary>
    ''' Arrears for one period are the scheduled installment plus that period's extra transactions
    ''' minus the payments received, e.g. 100 + 20 - 90 = 30, and they go negative when payments
    ''' exceed the amount due.
    ''' </summary>
    Public Function CalcTotalPeriodArrears(ByVal Period As Integer) As Decimal
        Dim curPayments As Decimal
        Dim curInstallmentsDue As Decimal
        Dim curPeriodInterest As Decimal
        Dim curPeriodCharges As Decimal
        Dim curTotalPeriodInstallment As Decimal


        On Error GoTo CalcTotalPeriodArrears_Error

        curPayments = CalcTotalPeriodPayments(Period)
        curTotalPeriodInstallment = CalcTotalPeriodInstallment(Period)
        curPeriodInterest = CalcTotalPeriodInterest(Period)
        curPeriodCharges = CalcTotalPeriodCharges(Period)


        'the total to be deducted from the total installments due is
        'the actual collected plus the subsidized and or maked up amounts for the
        'specified period
        Dim curTotalPeriodTransactions As Decimal = CalcTotalPeriodTransactions(Period)

        CalcTotalPeriodArrears = curTotalPeriodInstallment + curTotalPeriodTransactions _
                                 - curPayments

        Exit Function

CalcTotalPeriodArrears_Error:

        SetError(Err, "CalcTotalPeriodArrears", False)
    End Function
    ''' <summary>
    ''' Scheduled interest for the period plus interest accruing on extra transactions made up to
    ''' that period.
    ''' </summary>
    Public Function CalcTotalPeriodInterest(ByVal Period As Integer) As Decimal

        'Calculates total tolal interest charged and paid in a particular month

        CalcTotalPeriodInterest = CalcInterestDue(Period) + CalcPeriodTransactionsInterest(Period)

    End Function


    ''' <summary>
    ''' Prices each transaction as a child loan running from its own period to the end of the parent
    ''' schedule, then reads the child's interest for the point that matches the requested parent
    ''' period.
    ''' </summary>
    Public Function CalcPeriodTransactionsInterest(ByVal Period As Integer) As Decimal
        Dim objTransaction As New Transaction
        Dim objLoan As Loan
        Dim objItem As Loan


        'calculates the interest charged on the credit transactions
        'for a particular month

        On Error GoTo CalcPeriodTransactionsInterest_Error

        For Each objTransaction In Transactions

            'Only considers transactions done on or before the current period
            If Not objTransaction.Period > Period Then

                objLoan = New Loan
                With objLoan
                    .Amount = objTransaction.Amount
                    .LoanDate = objTransaction.DateStamp
                    ' The child loan copies the parent's collection frequency and interest method,
                    ' so its periods line up with the parent's.
                    .Collection = menuCollection
                    .CollectionDays = mintCollectionDays
                    .InterestMethod = menuInterestMethod

                    ' Default interest takes the parent rate, Fixed uses the transaction's own
                    ' rate, and any other type makes the child loan interest-free.
                    If objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.Default_Transaction_Interest Then
                        .InterestRate = mdblInterestRate
                    ElseIf objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.Fixed_Transaction_Interest Then
                        .InterestRate = objTransaction.InterestRate
                    Else
                        .InterestRate = 0
                    End If

                    ' Remaining installments including the transaction's period, e.g. a 12-period
                    ' loan with a transaction in period 4 gives 9.
                    .Periods = mlngPeriods - objTransaction.Period + 1

                    .Calculate()

                    ' This works out to objTransaction.Period - 1, so intMonth = Period -
                    ' objTransaction.Period + 1; e.g. a transaction in period 4 queried at period
                    ' 6 reads the child loan's third period.
                    Dim intStartMonth As Integer = (0 - (mlngPeriods - objTransaction.Period)) + (mlngPeriods - 1)
                    Dim intMonth As Integer = Period - intStartMonth
                    CalcPeriodTransactionsInterest += objLoan.CalcInterestOnBalance(intMonth)
                End With
            End If
        Next

        Exit Function

CalcPeriodTransactionsInterest_Error:

        SetError(Err, "CalcPeriodTransactionsInterest", False)
    End Function
    ''' <summary>
    ''' Prices one credit transaction as a single period of an annuity on the sum of all
    ''' transactions, using IPmt with the transaction's period as the period number over
    ''' mlngPeriods; non-credit transactions and Nothing return 0.
    ''' </summary>
    Public Function CalcTransactionInterest(ByRef objTransaction As Transaction) As Decimal
        Dim objLoan As New Loan
        ' Despite its name, intMonth holds the periodic rate passed to IPmt.
        Dim intMonth As Double
        'calculates the interest charged on the credit transactions
        'for a particular month

        On Error GoTo CalcTransactionInterest_Error

        With objLoan
            .Amount = CalcTotalTransactions()
            .LoanDate = mdteLoanDate
            .Collection = menuCollection
            .CollectionDays = mintCollectionDays
            .InterestMethod = menuInterestMethod
        End With

        With objLoan
            If Not objTransaction Is Nothing Then
                If objTransaction.TransactionType = Transaction.TransactionTypeEnum.Credit_Transaction Then
                    If objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.Default_Transaction_Interest Then
                        ' The periodic rate comes from the child loan, whose interest method and
                        ' collection settings were copied from this loan.
                        intMonth = .CalcPeriodRate2(mdblInterestRate)
                        ' IPmt needs a period count, so a zero mlngPeriods leaves the result 0;
                        ' passing the amount negated makes IPmt return the interest as a positive
                        ' figure, and a transaction period outside 1 to mlngPeriods sends IPmt to
                        ' the error handler.
                        If mlngPeriods <> 0 Then CalcTransactionInterest = _
                                               Microsoft.VisualBasic.Financial.IPmt(intMonth,
                                                                                         objTransaction.Period, mlngPeriods,
                                                                                         -objLoan.Amount, , menuInstallmentDue)

                    ElseIf objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.Fixed_Transaction_Interest Then
                        intMonth = .CalcPeriodRate2(objTransaction.InterestRate)
                        If mlngPeriods <> 0 Then CalcTransactionInterest = _
                                               Microsoft.VisualBasic.Financial.IPmt(intMonth,
                                                                                         objTransaction.Period, mlngPeriods,
                                                                                         -objLoan.Amount, , menuInstallmentDue)

                    ElseIf objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.No_Transaction_Interest Then
                        CalcTransactionInterest = 0
                    End If
                End If
            End If
        End With

        Exit Function

CalcTransactionInterest_Error:

        SetError(Err, "CalcTransactionInterest", False)
    End Function
    ''' <summary>
    ''' Loops through each transaction calculating the interest due, where as
    ''' the calcTransactioninterest() above calculate the interest based upon the
    ''' amount + all transactions (not sequencially calculated by transaction)
    ''' </summary>
    ''' <returns>The total amount of interest charged with respect to transactions</returns>
    ''' <remarks></remarks>
    Public Function CalcTotalTransactionInterest() As Decimal
        ' Unlike CalcPeriodTransactionsInterest, this applies no period filter: every transaction
        ' contributes its full-term interest from its own period to the end of the schedule.
        Dim objTransaction As New Transaction
        Dim objLoan As Loan
        Dim objLoans As New Loans
        Dim sngTransactionsInterestRate As Double

        On Error GoTo CalcTotalTransactionInterest_Error

        objLoans = New Loans
        ' The default rate is read once, before the loop, and applied to every Default-interest
        ' transaction.
        sngTransactionsInterestRate = mdblInterestRate

        'Calculate interest charged for each transaction
        For Each objTransaction In Transactions
            objLoan = New Loan
            With objLoan
                .Amount = objTransaction.Amount
                .LoanDate = objTransaction.DateStamp
                .Collection = menuCollection
                .CollectionDays = mintCollectionDays
                .InterestMethod = menuInterestMethod

                'Transaction interest rate should default to default else calculate the rate based on transaction
                If objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.Default_Transaction_Interest Then
                    .InterestRate = sngTransactionsInterestRate
                ElseIf objTransaction.TransactionInterest = Transaction.TransactionInterestEnum.Fixed_Transaction_Interest Then
                    .InterestRate = objTransaction.InterestRate
                Else
                    .InterestRate = 0
                End If

                ' e.g. a transaction in period 1 of a 12-period loan bears interest for all 12
                ' periods.
                .Periods = mlngPeriods - objTransaction.Period + 1

                .Calculate()
            End With
            objLoans.Add(objLoan, "")
        Next

        'Sum up the obligations
        Dim objChildLoan As Loan
        ' The total is the sum of each child loan's CalcTotalInterestCharges, taken after every
        ' child has been built and calculated.
        For Each objChildLoan In objLoans
            CalcTotalTransactionInterest += objChildLoan.CalcTotalInterestCharges()
        Next

        Exit Function
CalcTotalTransactionInterest_Error:
        SetError(Err, "CalcTotalTransactionInterest", False)
    End Function

End Class
