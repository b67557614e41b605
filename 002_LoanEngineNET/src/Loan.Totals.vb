Imports System

Partial Public Class Loan
    Inherits EngineDataClassBase

#Region "Member Variables"
    '************************************************************
    'object member variables
    '************************************************************
    '************************************************************
    'property variables
    '************************************************************

    '************************************************************
    'child object variables and collections
    '************************************************************
    '************************************************************
    'child object collections obtained from other objects
    '************************************************************

#End Region
#Region "Installment CollectionDate Calculator"


    ''' <summary>
    ''' Period 1 returns mdteFirstInstallmentDate itself, and each later period adds (Period - 1)
    ''' steps of the collection interval. For example, with Monthly_Period and a first date of 31
    ''' January, period 2 is the end of February, because DateAdd clamps to the last day of the
    ''' month. A collection value not covered here returns the default Date.
    ''' </summary>
    Public Function CalcDueDate(ByRef Period As Integer) As Date
        Select Case menuCollection
            Case PeriodEnum.Daily_Period
                CalcDueDate = DateAdd(DateInterval.Day, Period - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Weekly_Period
                ' WeekOfYear in DateAdd adds whole weeks of 7 days.
                CalcDueDate = DateAdd(DateInterval.WeekOfYear, Period - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Bi_Weekly_Period
                CalcDueDate = DateAdd(DateInterval.WeekOfYear, 2 * (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Weekly_Period_4
                ' Weekly_Period_4 steps 4 weeks per period, whereas Monthly_Period_4 below steps 4
                ' months.
                CalcDueDate = DateAdd(DateInterval.WeekOfYear, 4 * (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Monthly_Period
                CalcDueDate = DateAdd(DateInterval.Month, Period - 1, mdteFirstInstallmentDate)
            Case PeriodEnum.Monthly_Period_2
                CalcDueDate = DateAdd(DateInterval.Month, 2 * (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Quarterly_Period
                CalcDueDate = DateAdd(DateInterval.Month, 3 * (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Monthly_Period_4
                CalcDueDate = DateAdd(DateInterval.Month, 4 * (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Semi_Yearly_Period
                CalcDueDate = DateAdd(DateInterval.Month, 6 * (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Yearly_Period
                CalcDueDate = DateAdd(DateInterval.Year, (Period - 1), mdteFirstInstallmentDate)
            Case PeriodEnum.Custom_Period
                ' The custom interval is counted in days; a mintCollectionDays of 0 gives the same
                ' date for every period.
                CalcDueDate = DateAdd(DateInterval.Day, (Period - 1) * mintCollectionDays, mdteFirstInstallmentDate)
        End Select
    End Function

#End Region
#Region "CalcTotal----Functions"
    '************************************************************
    'loan functions calculating the total of deferred charges
    '************************************************************
    Public Function CalcTotalAmortizations() As Decimal
        Dim lobjAmortization As Installment
        Dim curRunningTotal As Decimal
        ' On any runtime error, SetError receives this method's name and False, and the function
        ' returns 0.
        On Error GoTo ProcError

        lobjAmortization = New Installment
        If mcolAmortizations Is Nothing Then
            Exit Function
        End If
        ' Sums every entry regardless of InstallmentType, so fees and insurance held in the
        ' collection are included.
        For Each lobjAmortization In mcolAmortizations
            ' DoEvents handles pending window messages between items so the form stays responsive,
            ' and mblnCancel is rechecked after each one.
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                ' Cancelling leaves the function before Return, so the caller gets 0 rather than a
                ' partial sum.
                Exit Function
            End If
            curRunningTotal = curRunningTotal + lobjAmortization.Amount
        Next
        Return curRunningTotal
ProcError:
        SetError(Err, "CalcTotalAmortizations", False)
    End Function
    ''' <summary>
    ''' If a collection is passed in, it is totalled; otherwise the loan's own installments are
    ''' used. The function returns 0 when neither exists or when cancelled.
    ''' </summary>
    Public Function CalcTotalInstallments(Optional ByRef Installments As Installments = Nothing) As Decimal
        Dim lobjInstallment As Installment
        Dim curRunningTotal As Decimal
        Dim lcolCollection As Installments
        On Error GoTo ProcError

        lobjInstallment = New Installment
        If Installments Is Nothing Then
            If mcolInstallments Is Nothing Then
                Exit Function
            Else
                lcolCollection = mcolInstallments
            End If
        Else
            lcolCollection = Installments
        End If
        For Each lobjInstallment In lcolCollection
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            curRunningTotal = curRunningTotal + lobjInstallment.Amount
        Next
        Return curRunningTotal
ProcError:
        SetError(Err, "CalcTotalInstallments", False)
    End Function
    ''' <summary>
    ''' Sums the full per-period amount, of all types, for periods 1 through Period by calling
    ''' CalcTotalPeriodAmortization once per period. Each call scans the whole collection, so the
    ''' cost grows with Period times the collection size. A Period of 0 or less returns 0.
    ''' </summary>
    Public Function CalcTotalAmortizationsUpTo(ByVal Period As Integer) As Decimal
        Dim i As Integer
        Dim curPeriodAmortization As Decimal
        Dim curRunningTotal As Decimal
        On Error GoTo ProcError

        For i = 1 To Period
            System.Windows.Forms.Application.DoEvents()
            curPeriodAmortization = CalcTotalPeriodAmortization(i)
            curRunningTotal = curRunningTotal + curPeriodAmortization
        Next
        Return curRunningTotal
ProcError:
        SetError(Err, "CalcTotalAmortizationsUpTo", False)
    End Function
    ''' <summary>
    ''' Same running total as CalcTotalAmortizationsUpTo, but taken from the installments collection
    ''' through CalcTotalPeriodInstallment.
    ''' </summary>
    Public Function CalcTotalInstallmentsUpTo(ByVal Period As Integer) As Decimal
        Dim i As Integer
        Dim curPeriodInstallments As Decimal
        Dim curRunningTotal As Decimal
        On Error GoTo ProcError

        For i = 1 To Period
            System.Windows.Forms.Application.DoEvents()
            curPeriodInstallments = CalcTotalPeriodInstallment(i)
            curRunningTotal = curRunningTotal + curPeriodInstallments
        Next
        Return curRunningTotal
ProcError:
        SetError(Err, "CalcTotalInstallmentsUpTo", False)
    End Function
#End Region
#Region "CalcFirst., CalcNormal., CalcFinal. functions"
    '************************************************************
    'loan functions to calculate the standard installments
    '************************************************************
    Public Function CalcFirstInstallment() As Decimal
        Dim lobjInstallment As Installment
        Dim curPeriodAmortization As Decimal
        On Error GoTo ProcError

        If mcolAmortizations Is Nothing Then
            Exit Function
        End If
        For Each lobjInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If lobjInstallment.Period = 1 Then
                curPeriodAmortization = curPeriodAmortization + lobjInstallment.Amount
            End If
        Next
        Return curPeriodAmortization

ProcError:
        SetError(Err, "CalcFirstInstallment", False)
    End Function
    ''' <summary>
    ''' Averages the middle installments. For a standard loan, the first and last periods are
    ''' excluded, so 12 periods with a middle total of 1000 gives 1000 / 10 = 100. For a balloon
    ''' loan, the count is mlngBalloonPeriod - 1, matching periods 2 through the balloon period in
    ''' CalcTotalNormalInstallment. When the count is 0 or negative, for example with a balloon in
    ''' period 1, the result stays 0 instead of dividing by zero.
    ''' </summary>
    Public Function CalcNormalInstallment() As Decimal
        Dim curTotalNormalInstallment As Decimal
        Dim intNumNormalInstallments As Integer
        On Error GoTo ProcError

        curTotalNormalInstallment = CalcTotalNormalInstallment()
        If mblnBalloon Then
            If mlngBalloonPeriod > 1 Then
                intNumNormalInstallments = mlngBalloonPeriod - 1
            End If
        Else
            intNumNormalInstallments = mlngPeriods - 2
        End If
        If intNumNormalInstallments > 0 Then
            CalcNormalInstallment = curTotalNormalInstallment / intNumNormalInstallments
        End If
        Exit Function
ProcError:
        SetError(Err, "CalcNormalInstallment", False)
    End Function
    ''' <summary>
    ''' Sums amortization entries with 1 &lt; Period &lt; upper bound. The upper bound is
    ''' mlngBalloonPeriod + 1 for a balloon loan and mlngPeriods otherwise. With 12 periods this
    ''' covers periods 2 to 11; with a balloon in period 6 it covers periods 2 to 6.
    ''' </summary>
    Public Function CalcTotalNormalInstallment() As Decimal
        Dim lobjInstallment As Installment
        Dim curInstallment As Decimal
        On Error GoTo ProcError

        If mcolAmortizations Is Nothing Then
            Exit Function
        End If
        For Each lobjInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If lobjInstallment.Period > 1 And lobjInstallment.Period < IIf(mblnBalloon, mlngBalloonPeriod + 1, mlngPeriods) Then
                If Not lobjInstallment.Period = IIf(mblnBalloon, mlngBalloonPeriod + 1, mlngPeriods) Then
                    curInstallment = curInstallment + lobjInstallment.Amount
                Else
                    Exit For
                End If
            End If
        Next
        Return curInstallment
ProcError:
        SetError(Err, "CalcTotalNormalInstallment", False)
    End Function
    ''' <summary>
    ''' Sums installment entries in the last regular period, which is the balloon period for a
    ''' balloon loan and mlngPeriods otherwise.
    ''' </summary>
    Public Function CalcTotalFinalInstallment() As Decimal
        Dim lobjInstallment As Installment
        Dim curFinalInstallment As Decimal
        On Error GoTo ProcError

        If mcolInstallments Is Nothing Then
            Exit Function
        End If
        For Each lobjInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If lobjInstallment.Period = IIf(mblnBalloon, mlngBalloonPeriod, mlngPeriods) Then
                curFinalInstallment = curFinalInstallment + lobjInstallment.Amount
            End If
        Next
        Return curFinalInstallment
ProcError:
        SetError(Err, "CalcTotalFinalInstallment", False)
    End Function
#End Region
#Region "CalcIRR() and CalcAPR() functions"
    '************************************************************
    'functions to calculate the internal rate (per period) and the APR
    '************************************************************
    Public Function CalcIRR() As Double
        Dim dblIRR As Double
        Dim colVectorValue As Installments
        Dim dblValuesArray() As Double
        Dim sngPrecision As Double
        Dim intNumPeriods As Integer
        Dim i As Integer
        Dim lobjInstallment As Installment
        ' Resume Next lets execution continue past any failing statement; if the loop is cancelled
        ' or the amortizations collection is missing, the result is 0.
        On Error Resume Next

        If mcolAmortizations Is Nothing Then
            Exit Function
        End If

        'define the vector of values to be used in the irr
        colVectorValue = BuildTotalInstallments()

        ' This value is passed to IRR as its second argument, the starting guess.
        sngPrecision = 0.0000000001
        intNumPeriods = colVectorValue.Count
        'instantiate the array
        ReDim dblValuesArray(intNumPeriods)
        dblValuesArray(0) = -CDbl(CalcAmountOfCredit())
        i = 1
        For Each lobjInstallment In colVectorValue
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            dblValuesArray(i) = Val(lobjInstallment.Amount)
            i = i + 1
        Next
        ' IRR raises an error if it cannot converge; under Resume Next, dblIRR then stays 0.
        dblIRR = IRR(dblValuesArray, sngPrecision)
        Return dblIRR
    End Function
    ''' <summary>
    ''' Converts the per-period IRR to an effective annual percentage by compounding over
    ''' CalcCollectionFactor / CalcYearAdjust periods. For example, with a monthly collection, a
    ''' year adjustment of 1 and an IRR of 0.01, the result is 100 * (1.01 ^ 12 - 1), about 12.68. A
    ''' collection factor of 0 makes the exponent 0, so the APR is 0.
    ''' </summary>
    Public Function CalcAPR() As Double
        Dim dblRate As Double
        Dim dblCollectionFactor As Double

        On Error GoTo ProcError

        dblCollectionFactor = CalcCollectionFactor()
        dblCollectionFactor = dblCollectionFactor / CalcYearAdjust()
        ' The IRR is computed after the exponent, so an error raised by the factor functions skips
        ' the cash-flow work.
        dblRate = CalcIRR()
        CalcAPR = 100 * ((1 + dblRate) ^ dblCollectionFactor - 1)
        Exit Function

ProcError:
        SetError(Err, "CalcAPR", False)
    End Function
    ''' <summary>
    ''' Returns the number of collection periods per year. This factor compounds the IRR in CalcAPR,
    ''' so it must match the spacing used in CalcDueDate.
    ''' </summary>
    Public Function CalcCollectionFactor() As Double
        Select Case menuCollection
            Case PeriodEnum.Daily_Period
                CalcCollectionFactor = 365
            Case PeriodEnum.Weekly_Period
                CalcCollectionFactor = 52
            Case PeriodEnum.Bi_Weekly_Period
                CalcCollectionFactor = 26
            Case PeriodEnum.Weekly_Period_4
                CalcCollectionFactor = 13
            Case PeriodEnum.Monthly_Period
                CalcCollectionFactor = 12
            Case PeriodEnum.Monthly_Period_2
                CalcCollectionFactor = 6
            Case PeriodEnum.Quarterly_Period
                CalcCollectionFactor = 4
            Case PeriodEnum.Monthly_Period_4
                CalcCollectionFactor = 3
            Case PeriodEnum.Semi_Yearly_Period
                CalcCollectionFactor = 2
            Case PeriodEnum.Yearly_Period
                CalcCollectionFactor = 1
            Case PeriodEnum.Custom_Period
                ' A custom period of 14 days gives 365 / 14, about 26.07 periods per year; 0 or
                ' negative days leave the factor at 0.
                If mintCollectionDays > 0 Then CalcCollectionFactor = 365 / mintCollectionDays
        End Select
    End Function

#End Region
#Region "Other CalcTotalof functions"
    '************************************************************
    'loan functions calculating charge totals
    '************************************************************
    Public Function CalcTotalInsurances() As Decimal
        Dim lobjInsurance As Insurance
        Dim curRunningTotal As Decimal
        On Error GoTo ProcError

        lobjInsurance = New Insurance
        If Insurances Is Nothing Then
            Exit Function
        End If
        For Each lobjInsurance In Insurances
            curRunningTotal = curRunningTotal + lobjInsurance.Premium
        Next
        Return curRunningTotal
ProcError:
        SetError(Err, "CalcTotalInsurances", False)
    End Function
    ''' <summary>
    ''' Adds the Charge of every fee in Fees, and returns 0 when the collection is Nothing.
    ''' </summary>
    Public Function CalcTotalFees() As Decimal
        Dim lobjFee As Fee
        Dim curRunningTotal As Decimal
        On Error GoTo ProcError

        lobjFee = New Fee
        If Fees Is Nothing Then
            Exit Function
        End If
        For Each lobjFee In Fees
            curRunningTotal = curRunningTotal + lobjFee.Charge
        Next
        Return curRunningTotal
ProcError:
        SetError(Err, "CalcTotalFees", False)
    End Function
    ''' <summary>
    ''' There is no error handler here, because each helper traps its own errors and returns 0.
    ''' </summary>
    Public Function CalcTotalCharges() As Decimal
        Dim curTotalFees As Decimal
        Dim curTotalInsurances As Decimal
        curTotalFees = CalcTotalFees()
        curTotalInsurances = CalcTotalInsurances()

        CalcTotalCharges = curTotalFees + curTotalInsurances
    End Function
#End Region
#Region "CalcPeriod..Functions"
    '************************************************************
    'loan functions calculating installment totals for a given period
    '************************************************************
    Public Function CalcPeriodInstallment(ByVal Period As Integer) As Decimal
        Dim lobjInstallment As Installment
        Dim curTotalInstallment As Decimal
        On Error GoTo ProcError

        ' VB's Or evaluates both sides, which is harmless here because the Period test cannot
        ' raise an error.
        If mcolInstallments Is Nothing Or Period = 0 Then
            Exit Function
        End If
        For Each lobjInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If (lobjInstallment.Period = Period) And (lobjInstallment.InstallmentType = Installment.InstallmentTypeEnum.Credit) Then
                curTotalInstallment = curTotalInstallment + lobjInstallment.Amount
            End If
        Next
        Return curTotalInstallment
ProcError:
        SetError(Err, "CalcPeriodInstallment", False)
    End Function
    ''' <summary>
    ''' The Credit-only counterpart for the amortization collection; fee and insurance entries of
    ''' the same period are left out.
    ''' </summary>
    Public Function CalcPeriodAmortization(ByVal Period As Integer) As Decimal
        Dim lobjInstallment As Installment
        Dim curPeriodAmortization As Decimal
        On Error GoTo ProcError

        If mcolAmortizations Is Nothing Or Period = 0 Then
            Exit Function
        End If
        For Each lobjInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If (lobjInstallment.Period = Period) And (lobjInstallment.InstallmentType = Installment.InstallmentTypeEnum.Credit) Then
                curPeriodAmortization = curPeriodAmortization + lobjInstallment.Amount
            End If
        Next
        Return curPeriodAmortization
ProcError:
        SetError(Err, "CalcPeriodAmortization", False)
    End Function
    ''' <summary>
    ''' Unlike CalcPeriodInstallment, this includes every InstallmentType for the period.
    ''' </summary>
    Public Function CalcTotalPeriodInstallment(ByVal Period As Integer) As Decimal
        Dim lobjInstallment As Installment
        Dim curTotalInstallment As Decimal
        On Error GoTo ProcError

        If mcolInstallments Is Nothing Or Period = 0 Then
            Exit Function
        End If
        For Each lobjInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If (lobjInstallment.Period = Period) Then
                curTotalInstallment = curTotalInstallment + lobjInstallment.Amount
            End If
        Next
        Return curTotalInstallment
ProcError:
        SetError(Err, "CalcTotalPeriodInstallment", False)
    End Function
    ''' <summary>
    ''' Includes every InstallmentType for the period; CalcTotalAmortizationsUpTo depends on this
    ''' for its running totals.
    ''' </summary>
    Public Function CalcTotalPeriodAmortization(ByVal Period As Integer) As Decimal
        Dim lobjInstallment As Installment
        Dim curPeriodAmortization As Decimal
        On Error GoTo ProcError

        If mcolAmortizations Is Nothing Or Period = 0 Then
            Exit Function
        End If
        For Each lobjInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If (lobjInstallment.Period = Period) Then
                curPeriodAmortization = curPeriodAmortization + lobjInstallment.Amount
            End If
        Next
        Return curPeriodAmortization
ProcError:
        SetError(Err, "CalcTotalPeriodAmortization", False)
    End Function
    ''' <summary>
    ''' Only Insurance-type amortization entries for the period.
    ''' </summary>
    Public Function CalcTotalPeriodInsurance(ByVal Period As Integer) As Decimal
        Dim lobjInstallment As Installment
        Dim curTotalInsurance As Decimal
        On Error GoTo ProcError

        If mcolAmortizations Is Nothing Or Period = 0 Then
            Exit Function
        End If
        For Each lobjInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If (lobjInstallment.Period = Period) And (lobjInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance) Then
                curTotalInsurance = curTotalInsurance + lobjInstallment.Amount
            End If
        Next
        Return curTotalInsurance
ProcError:
        SetError(Err, "CalcTotalPeriodInsurance", False)

    End Function
    ''' <summary>
    ''' Only Fee-type amortization entries for the period.
    ''' </summary>
    Public Function CalcTotalPeriodFee(ByVal Period As Integer) As Decimal
        Dim lobjInstallment As Installment
        Dim curTotalFee As Decimal
        On Error GoTo ProcError

        If mcolAmortizations Is Nothing Or Period = 0 Then
            Exit Function
        End If
        For Each lobjInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If

            If (lobjInstallment.Period = Period) And (lobjInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee) Then
                curTotalFee = curTotalFee + lobjInstallment.Amount
            End If
        Next
        Return curTotalFee
ProcError:
        SetError(Err, "CalcTotalPeriodFee", False)

    End Function
#End Region
#Region "CalcTotalInterest functions"
    '************************************************************
    'loan function calculating the interest charges due
    '************************************************************
    Public Function CalcTotalInterestCharges() As Decimal
        On Error GoTo ProcError

        If menuInterestMethod = InterestMethodEnum.Variable_Interest Then
            CalcTotalInterestCharges = CalcTotalVariableInterest()
        ElseIf mblnInterestOnly = True Then
            If mblnBalloon = True Then
                CalcTotalInterestCharges = CalcTotalBalloonInterest()
            Else
                CalcTotalInterestCharges = CalcTotalFlatRateInterest()
            End If
        Else
            CalcTotalInterestCharges = CalcTotalInterestDue()
        End If
        Exit Function
ProcError:
        SetError(Err, "CalcTotalInterestCharges", False)
    End Function
#End Region
#Region "CalcAlternate. Functions ----- to reproduce amortization schedules"
    '************************************************************
    'loan functions to calculate the alternate interest rate and charges
    'these functions aound an easy way to reproduce an amortization schedule
    '************************************************************
    Public Function CalcAlternateInterestRate() As Double
        Dim dteAnchor As Date
        Dim dblYearAdjust As Double
        Dim dblRate As Double
        Dim dblPeriodRate As Double
        On Error GoTo ProcError

        dblYearAdjust = CalcYearAdjust()

        Select Case menuInterestFrom
            Case InterestStartFromEnum.Loan_Initial_Date
                dteAnchor = mdteLoanDate
            Case InterestStartFromEnum.Loan_First_Installment
                dteAnchor = mdteFirstInstallmentDate
        End Select
        Select Case menuInterestMethod
            Case InterestMethodEnum.No_Interest
                dblRate = 0
                dblPeriodRate = 0
            Case InterestMethodEnum.Daily_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (365 * dblYearAdjust)
            Case InterestMethodEnum.Weekly_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (52 * dblYearAdjust)
            Case InterestMethodEnum.Bi_Weekly_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (26 * dblYearAdjust)
            Case InterestMethodEnum.Weekly_Interest_4
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (13 * dblYearAdjust)
            Case InterestMethodEnum.Monthly_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (12 * dblYearAdjust)
            Case InterestMethodEnum.Monthly_Interest_2
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (6 * dblYearAdjust)
            Case InterestMethodEnum.Quarterly_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (4 * dblYearAdjust)
            Case InterestMethodEnum.Monthly_Interest_4
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (3 * dblYearAdjust)
            Case InterestMethodEnum.Semi_Yearly_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (2 * dblYearAdjust)
            Case InterestMethodEnum.Yearly_Interest
                dblRate = mdblInterestRate / 100
                dblPeriodRate = dblRate / (1 * dblYearAdjust)
        End Select
        CalcAlternateInterestRate = dblPeriodRate
        Exit Function

ProcError:
        SetError(Err, "CalcAlternateInterestRate", False)
    End Function
    ''' <summary>
    ''' Returns the interest portion of one period's payment from IPmt. The present value is the
    ''' credit amount, entered as negative so the interest comes out positive; for example, 1000 at
    ''' 0.01 over 12 periods gives 10 in period 1. The future value is the balloon amount less the
    ''' residual, or minus the residual when there is no balloon.
    ''' </summary>
    Public Function CalcAlternateInterestCharges(ByRef Period As Integer) As Decimal
        Dim intPeriodsFromLoanDateToFirstInstallment As Double
        Dim dblModifiedPeriods As Double
        Dim curAmountOfCredit As Decimal
        Dim curTotalInstallments As Decimal
        Dim dblPeriodRate As Double
        On Error GoTo ProcError

        ' When interest runs from the loan date, the extra periods before the first installment,
        ' possibly fractional, are added to the term, so IPmt amortizes over a longer schedule.
        If menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date Then
            intPeriodsFromLoanDateToFirstInstallment = CalcPeriodsFromLoanDateToFirstInstallment()
        End If

        dblModifiedPeriods = mlngPeriods + intPeriodsFromLoanDateToFirstInstallment
        curAmountOfCredit = CalcAmountOfCredit()
        If mblnBalloon Then
            curTotalInstallments = mcurBalloonAmount - mcurResidual
        Else
            curTotalInstallments = -mcurResidual
        End If

        ' Variable loans take a rate for each period. Otherwise, only the last regular period can
        ' switch to the final-installment rate, and every other period uses
        ' CalcAlternateInterestRate.
        If menuInterestMethod = InterestMethodEnum.Variable_Interest Then
            dblPeriodRate = CalcPeriodRate2(CalcVariableInterestPeriodRate(Period))
        Else
            If IIf(mblnBalloon, Period = mlngBalloonPeriod, Period = mlngPeriods) Then
                If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
                    dblPeriodRate = CalcAlternateInterestRate()
                Else
                    dblPeriodRate = CalcPeriodRate2(CalcFinalInstallmentInterestRate())
                End If
            Else
                dblPeriodRate = CalcAlternateInterestRate()
            End If
        End If

        ' IPmt needs Period to fall between 1 and the term; outside this guard, and when
        ' mlngPeriods is 0, the function returns 0.
        If (mlngPeriods <> 0) And (Period <> 0) And (Period <= dblModifiedPeriods) Then
            CalcAlternateInterestCharges = IPmt(dblPeriodRate, Period, dblModifiedPeriods, CDbl(-curAmountOfCredit), CDbl(curTotalInstallments), CType(menuInstallmentDue, DueDate))
        End If
        Exit Function

ProcError:
        SetError(Err, "CalcAlternateInterestCharges", False)
    End Function
#End Region
#Region "CalcInterestRate() function"
    '************************************************************
    'function to calculate the interest rate if loan is defined as
    'having a fixed installment amount 
    '************************************************************
    Public Function CalcInterestRate() As Double
        Dim dblYearAdjust As Double
        Dim curInstallmentAmount As Decimal
        Dim dblModifiedRate As Double
        On Error GoTo ProcError

        dblYearAdjust = CalcYearAdjust()
        ' The payment is negated so that it has the opposite sign to the credit amount; Rate needs
        ' the signs of pv and pmt to differ to find a solution.
        curInstallmentAmount = CalcNormalInstallmentDue()

        Select Case menuInterestMethod
            Case InterestMethodEnum.No_Interest
                CalcInterestRate = 0
            Case InterestMethodEnum.Daily_Interest
                dblModifiedRate = 0.03287671232876712 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Weekly_Interest
                dblModifiedRate = 0.23076923076923078 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Bi_Weekly_Interest
                dblModifiedRate = 0.46153846153846156 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Weekly_Interest_4
                dblModifiedRate = 0.9230769230769231 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Monthly_Interest
                dblModifiedRate = 1 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Monthly_Interest_2
                dblModifiedRate = 2 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Quarterly_Interest
                dblModifiedRate = 3 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Monthly_Interest_4
                dblModifiedRate = 4 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Semi_Yearly_Interest
                dblModifiedRate = 6 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
            Case InterestMethodEnum.Yearly_Interest
                dblModifiedRate = 12 * dblYearAdjust
                CalcInterestRate = Rate(mlngPeriods, -curInstallmentAmount, mcurAmountOfCredit, -mcurResidual, CType(menuInstallmentDue, DueDate), 0.1) * dblModifiedRate * 100
        End Select
        Exit Function

ProcError:
        SetError(Err, "CalcInterestRate", False)
    End Function

#End Region
End Class
