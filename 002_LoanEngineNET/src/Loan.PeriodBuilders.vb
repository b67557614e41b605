Option Strict Off
Option Explicit On

Imports System
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Math

Partial Public Class Loan
    Inherits LoanEngineNET.EngineDataClassBase

#Region "Private Members"

    ' Identification

    ' Partial Payment Information

    ' Interest Profile of a Loan
#End Region


#Region "Public Members"

    ' Collection of charges (not funded)
    'Collection of Payments
    'Collection of Transactions
#End Region


    ''' <summary>
    ''' Adds the installments due up to Period, that period's fees and insurances and its net
    ''' transactions to the amount of credit, then takes off payments. Example: credit 10000,
    ''' installments 3000, charges 50, transactions 0, payments 2500 gives 10550.
    ''' </summary>
    Public Function CalcBalanceOnPeriod(ByVal Period As Integer, Optional ByRef NoInterest As Boolean = False) As Decimal
        On Error GoTo ERR_CalcBalanceOnPeriod

        Dim curInterest As Decimal
        Dim curPeriodCharges As Decimal
        Dim curInstallmentDue As Decimal
        Dim curTotalDue As Decimal
        Dim curTransactions As Decimal
        Dim curPayments As Decimal

        ' Calc Loan Amount
        CalcBalanceOnPeriod = CalcAmountOfCredit()
        ' Calc total installments due (including settable ones)
        curInstallmentDue = CalcTotalInstallmentsUpTo(Period)
        ' Calc total period charges (fees + insurances)
        curPeriodCharges = CalcTotalPeriodCharges(Period)
        curTotalDue = curInstallmentDue + curPeriodCharges
        curPayments = CalcTotalPeriodPayments(Period)
        ' Calc total interest due
        If Not NoInterest Then
            curInterest = CalcTotalPeriodInterest(Period)
        End If
        ' Calc net transactions
        curTransactions = CalcTotalPeriodTransactions(Period)
        ' Calc total period balance
        CalcBalanceOnPeriod = CalcAmountOfCredit() + curTotalDue + curTransactions - curPayments

        Exit Function

ERR_CalcBalanceOnPeriod:
        ' If a step fails, the function returns the value it last assigned, which after the first
        ' line is the amount of credit alone.
        SetError(Err, "CalcBalanceOnPeriod", False)
    End Function

    ''' <summary>
    ''' Finds the principal part of an annuity installment with PPmt, using a per-period rate chosen
    ''' by interest method and final-period mode, and a future value made from the balloon and
    ''' residual.
    ''' </summary>
    Public Function CalcPrincipalDue(ByVal Period As Integer) As Decimal
        On Error GoTo ERR_CalcPrincipalDue
        Dim curTotalAmount As Decimal
        Dim sngFirstInstallmentOffset As Double
        Dim sngInterestRate As Double
        Dim lngPeriods As Long
        Dim curNormalInstallments As Decimal
        Dim curCalculatedBalloon As Decimal

        ' The offset can be fractional; CLng rounds the sum to the nearest whole number, with
        ' halves going to the even one, so 12 plus 0.5 gives 12 and 12 plus 1.5 gives 14.
        If menuInterestFrom = InterestStartFromEnum.Loan_Initial_Date Then
            sngFirstInstallmentOffset = CalcPeriodsFromLoanDateToFirstInstallment()
        End If
        lngPeriods = CLng(mlngPeriods + sngFirstInstallmentOffset)
        curTotalAmount = CalcAmountOfCredit()
        ' Example: 36 periods, balloon period 24 and normal installment 100 give 12 times 100, so
        ' 1200.
        curNormalInstallments = (mlngPeriods - mlngBalloonPeriod) * mcurNormalInstallment

        If mblnBalloon Then
            ' Continuing the example, a balloon amount of 5000 with residual 0 gives a future
            ' value of 3800. If the normal installments already reach the balloon amount, only the
            ' negated residual is used.
            If mcurBalloonAmount - curNormalInstallments > 0 Then
                curCalculatedBalloon = mcurBalloonAmount - curNormalInstallments - mcurResidual
            Else
                curCalculatedBalloon = -mcurResidual
            End If
        Else
            curCalculatedBalloon = -mcurResidual
        End If

        ' An interest-only loan repays no principal in any period.
        If mblnInterestOnly Then
            CalcPrincipalDue = 0
        Else
            If menuInterestMethod = InterestMethodEnum.Variable_Interest Then
                sngInterestRate = CalcPeriodRate2(CalcVariableInterestPeriodRate(Period))
            Else
                ' The final period is the balloon period for balloon loans and the last period
                ' otherwise; only it may use a rate other than the default.
                If Period = IIf(mblnBalloon, mlngBalloonPeriod, mlngPeriods) Then
                    If menuFinalInstallmentInterestMode = InterestModeEnum.Default_Rate Then
                        sngInterestRate = CalcPeriodRate()
                    Else
                        sngInterestRate = CalcPeriodRate2(CalcFinalInstallmentInterestRate())
                    End If
                Else
                    sngInterestRate = CalcPeriodRate()
                End If
            End If

            ' Period 0, a loan with no periods or a period beyond the adjusted count leave the
            ' result at 0, and PPmt is not called with an out-of-range period.
            If mlngPeriods <> 0 And Period <> 0 And Period <= lngPeriods Then
                ' The amount of credit goes in as a negative present value, so PPmt returns a
                ' positive principal. A positive future value leaves that balance unamortized and
                ' lowers each period's principal.
                CalcPrincipalDue = PPmt(sngInterestRate, Period, lngPeriods, CDbl(-curTotalAmount), CDbl(curCalculatedBalloon), menuInstallmentDue)
            End If
        End If

        Exit Function
ERR_CalcPrincipalDue:
        SetError(Err, "CalcPrincipalDue", False)
    End Function

    ''' <summary>
    ''' Principal plus interest for the period; for an interest-only loan the principal is 0, so
    ''' this is the interest alone.
    ''' </summary>
    Public Function CalcInstallmentDue(ByVal Period As Integer) As Decimal
        On Error GoTo ERR_CalcInstallmentDue

        Dim curPrincipal As Decimal
        Dim curInterest As Decimal

        curPrincipal = CalcPrincipalDue(Period)
        curInterest = CalcInterestDue(Period)
        CalcInstallmentDue = curPrincipal + curInterest

        Exit Function

ERR_CalcInstallmentDue:
        SetError(Err, "CalcInstallmentDue", False)
    End Function

    Public Function CalcFinalInstallmentInterestCharges() As Decimal
        On Error GoTo ERR_CalcFinalInstallmentInterestCharges

        ' The final period is the balloon period for balloon loans, otherwise the last period.
        CalcFinalInstallmentInterestCharges = CalcInterestDue(IIf(mblnBalloon, mlngBalloonPeriod, mlngPeriods))

        Exit Function
ERR_CalcFinalInstallmentInterestCharges:
        SetError(Err, "CalcFinalInstallmentInterestCharges", False)
    End Function

    Public Function CalcFinalInstallmentInterestRate() As Double
        ' Actuarial turns the final flat rate into an equivalent actuarial annual rate over the
        ' whole term. Flat_Rate returns it as given, Default_Rate returns the loan's nominal rate,
        ' and any other mode gives 0.
        Select Case menuFinalInstallmentInterestMode
            Case InterestModeEnum.Actuarial
                CalcFinalInstallmentInterestRate = CalcActuarialInterest(mdblFinalInstallmentInterestRate, mlngPeriods)
            Case InterestModeEnum.Flat_Rate
                CalcFinalInstallmentInterestRate = mdblFinalInstallmentInterestRate
            Case InterestModeEnum.Default_Rate
                CalcFinalInstallmentInterestRate = mdblInterestRate
            Case Else
                CalcFinalInstallmentInterestRate = 0
        End Select
    End Function

    ''' <summary>
    ''' Finds by bisection the per-period rate r at which the annuity factor
    ''' r(1+r)^Term/((1+r)^Term-1) equals the flat-rate payment per unit of principal, then returns
    ''' 1200 times r as an annual percentage.
    ''' </summary>
    Public Function CalcActuarialInterest(ByRef FlatRate As Double, ByRef Term As Integer) As Double
        On Error GoTo ERR_CalcActuarialInterest

        Dim dblVPfactor As Double
        Dim sngMin As Double
        Dim sngMax As Double
        Dim sngResult As Double
        Dim dblVP As Double

        ' Payment per unit of principal under the flat rate. Example: 12 percent over 12 periods
        ' gives 1.12/12, about 0.0933. This also serves as the upper bound, since the annuity
        ' factor is always above r. A Term of 0 divides by zero and ends in the error handler.
        dblVPfactor = (1 + Term * FlatRate / 1200) / Term
        sngMin = 0
        sngMax = dblVPfactor

        Do
            sngResult = (sngMax + sngMin) / 2
            dblVP = (1 + sngResult) ^ Term
            ' A negative value means the annuity factor at this guess is still below the target,
            ' so the rate must be higher and the lower bound moves up.
            If dblVP - dblVPfactor * (dblVP - 1) / sngResult < 0 Then
                sngMin = sngResult
            Else
                sngMax = sngResult
            End If
        Loop Until sngMax - sngMin < 0.000000001

        CalcActuarialInterest = sngResult * 1200

        Exit Function
ERR_CalcActuarialInterest:
        SetError(Err, "CalcActuarialInterest", False)
    End Function

    Public Function BuildPeriodInstallments(ByVal Period As Integer) As Installments
        On Error GoTo ERR_Handler

        Dim colInstallments As New Installments
        Dim oCurrentInstallment As Installment

        ' Returns Nothing, not an empty collection, when there are no installments or Period is 0.
        If mcolInstallments Is Nothing Or Period = 0 Then Exit Function

        For Each oCurrentInstallment In mcolInstallments
            ' Lets the UI process messages during long loops; the cancel flag is checked right
            ' after, so a cancellation stops the loop and the function returns Nothing.
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If oCurrentInstallment.Period = Period Then
                With oCurrentInstallment
                    ' Each matching installment gets a new GUID key before it is added, so keys
                    ' are unique within every collection built, and the key it had before is
                    ' overwritten.
                    .ItemKey = GetGUID()
                    colInstallments.Add(oCurrentInstallment, .ItemKey)
                End With
            End If
        Next

        BuildPeriodInstallments = colInstallments

        Exit Function
ERR_Handler:
        SetError(Err, "BuildPeriodInstallments", False)
    End Function

    Public Function BuildPeriodAmortizations(ByVal Period As Integer) As Installments
        On Error GoTo ERR_BuildPeriodAmortizations
        Dim colInstallments As New Installments
        Dim oCurrentInstallment As Installment

        ' Same filter as BuildPeriodInstallments but over fees and insurances, returning Nothing
        ' when there are none or Period is 0.
        If mcolAmortizations Is Nothing Or Period = 0 Then Exit Function

        For Each oCurrentInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If oCurrentInstallment.Period = Period Then
                With oCurrentInstallment
                    .ItemKey = GetGUID()
                    colInstallments.Add(oCurrentInstallment, .ItemKey)
                End With
            End If
        Next

        BuildPeriodAmortizations = colInstallments

        Exit Function
ERR_BuildPeriodAmortizations:
        SetError(Err, "BuildPeriodAmortizations", False)
    End Function

    Public Function GetCreditInstallment(ByVal Period As Integer) As Installment
        On Error GoTo ERR_Handler

        Dim oCurrentInstallment As Installment

        If mcolInstallments Is Nothing Or Period = 0 Then Exit Function

        For Each oCurrentInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            ' Returns the first credit-type installment of the period, or Nothing if there is
            ' none.
            If oCurrentInstallment.Period = Period And oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Credit Then
                GetCreditInstallment = oCurrentInstallment
                Exit For
            End If
        Next

        Exit Function
ERR_Handler:
        SetError(Err, "GetCreditInstallment", False)
    End Function

    Public Sub SetCreditInstallment(ByRef Period As Integer, ByRef NewInstallment As Installment)
        On Error GoTo ERR_Handler

        Dim oCurrentInstallment As Installment

        ' Does nothing when there is no installment collection, no new installment or Period is 0.
        If mcolInstallments Is Nothing Or NewInstallment Is Nothing Or Period = 0 Then Exit Sub

        For Each oCurrentInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Sub
            End If
            If oCurrentInstallment.Period = Period And oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Credit Then
                CType(mcolInstallments, IList).Item(CType(mcolInstallments, IList).IndexOf(oCurrentInstallment)) = NewInstallment
                Exit For
            End If
        Next

        Exit Sub
ERR_Handler:
        SetError(Err, "SetCreditInstallment", False)
    End Sub

    Public Function BuildCreditInstallments() As Installments
        On Error GoTo ERR_Handler
        Dim colInstallments As New Installments
        Dim oCurrentInstallment As Installment

        If mcolInstallments Is Nothing Then Exit Function

        For Each oCurrentInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            ' Takes credit installments of every period; fee and insurance types are not in this
            ' collection.
            If oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Credit Then
                With oCurrentInstallment
                    .ItemKey = GetGUID()
                    colInstallments.Add(oCurrentInstallment, .ItemKey)
                End With
            End If
        Next

        BuildCreditInstallments = colInstallments

        Exit Function
ERR_Handler:
        SetError(Err, "BuildCreditInstallments", False)
    End Function

    Public Function BuildTotalInstallments() As Installments
        '  This Function Is made only to compare Models!! (It works With PERIOD installments, not TOTAL of them)
        '  It returns a Collection of TOTAL period Not split installments

        On Error GoTo ERR_BuildTotalInstallments

        Dim oInstallment As Installment
        Dim lngMax As Integer
        Dim lngPeriod As Integer
        Dim colTotalInstallments As New Installments

        'Check installment's collection
        If mcolInstallments Is Nothing Then
            Exit Function
        End If

        'Calc Time adjustment parts and ask for Interest due for adj. period
        If mblnBalloon Then
            ' For balloon loans, goes one period past the balloon period, where
            ' GetBalloonInstallment places the balloon installment.
            lngMax = mlngBalloonPeriod + 1
        Else
            lngMax = mlngPeriods
        End If

        For lngPeriod = 1 To lngMax
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            'raise an event so client can show progress
            mlngProgress = lngPeriod
            RaiseEvent ProgressUpdated(mlngProgress)

            oInstallment = GetTotalPeriodInstallment(lngPeriod)
            ' Periods with no installments are skipped, so the result can hold fewer items than
            ' lngMax.
            If oInstallment IsNot Nothing Then
                With oInstallment
                    .ItemKey = GetGUID()
                    colTotalInstallments.Add(oInstallment, .ItemKey)
                End With
            End If
        Next

        BuildTotalInstallments = colTotalInstallments

        Exit Function

ERR_BuildTotalInstallments:
        SetError(Err, "BuildTotalInstallments", False)
    End Function

    Public Function BuildInterestCharges() As Collection
        On Error GoTo ERR_CalcInterestCharges
        Dim curInterest As Decimal
        Dim lngPeriod As Integer
        Dim colTotalInstallments As New Installments
        Dim colInterests As Collection

        'If no periods returns null
        If mlngPeriods = 0 Then Exit Function

        'Initializes the interestdue's collection
        colInterests = New Collection

        'Calculates
        For lngPeriod = 1 To IIf(mblnBalloon, mlngBalloonPeriod, mlngPeriods)
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            'raise an event so client can show progress
            mlngProgress = lngPeriod
            RaiseEvent ProgressUpdated(mlngProgress)

            ' Interest-only loans charge the same flat-rate interest every period; others take the
            ' period's calculated interest.
            If mblnInterestOnly Then
                curInterest = CalcPeriodFlatRateInterest()
            Else
                curInterest = CalcInterestDue(lngPeriod)
            End If

            ' The collection has no keys and holds one Decimal per period, so item n is period n's
            ' interest.
            colInterests.Add(curInterest)
        Next

        BuildInterestCharges = colInterests

        Exit Function

ERR_CalcInterestCharges:
        SetError(Err, "BuildInterestCharges", False)
    End Function

    Public Function BuildFeeInstallments() As Installments
        On Error GoTo ERR_Handler
        Dim colInstallments As New Installments
        Dim oCurrentInstallment As Installment

        If mcolAmortizations Is Nothing Then Exit Function

        For Each oCurrentInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            ' Fee items only; insurances go to BuildInsuranceInstallments, and
            ' BuildChargesInstallments takes both.
            If oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee Then
                With oCurrentInstallment
                    .ItemKey = GetGUID()
                    colInstallments.Add(oCurrentInstallment, .ItemKey)
                End With
            End If
        Next

        BuildFeeInstallments = colInstallments

        Exit Function
ERR_Handler:
        SetError(Err, "BuildFeeInstallments", False)
    End Function

    Public Function BuildInsuranceInstallments() As Installments
        On Error GoTo ERR_Handler
        Dim colInstallments As New Installments
        Dim oCurrentInstallment As Installment

        If mcolAmortizations Is Nothing Then Exit Function

        For Each oCurrentInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance Then
                With oCurrentInstallment
                    .ItemKey = GetGUID()
                    colInstallments.Add(oCurrentInstallment, .ItemKey)
                End With
            End If
        Next

        BuildInsuranceInstallments = colInstallments

        Exit Function
ERR_Handler:
        SetError(Err, "BuildInsuranceInstallments", False)
    End Function

    Public Function BuildChargesInstallments() As Installments
        On Error GoTo ERR_Handler
        Dim colInstallments As New Installments
        Dim oCurrentInstallment As Installment

        If mcolAmortizations Is Nothing Then Exit Function

        For Each oCurrentInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee Or oCurrentInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance Then
                With oCurrentInstallment
                    .ItemKey = GetGUID()
                    colInstallments.Add(oCurrentInstallment, .ItemKey)
                End With
            End If
        Next

        BuildChargesInstallments = colInstallments

        Exit Function
ERR_Handler:
        SetError(Err, "BuildChargesInstallments", False)
    End Function

    Public Function GetPeriodInstallmentDate(ByVal Period As Integer) As Date
        On Error GoTo ERR_GetPeriodInstallmentDate
        Dim oInstallment As New Installment

        ' Returns the default Date value when there are no amortizations, when Period is 0 or when
        ' no amortization falls in that period.
        If mcolAmortizations Is Nothing Or Period = 0 Then Exit Function

        For Each oInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If (oInstallment.Period = Period) Then
                ' The first amortization found for the period gives the date; others in the same
                ' period are assumed to share it.
                GetPeriodInstallmentDate = oInstallment.DueDate
                Exit For
            End If
        Next

        Exit Function
ERR_GetPeriodInstallmentDate:
        SetError(Err, "GetPeriodInstallmentDate", False)
    End Function

    Public Function GetTotalPeriodAmortization(ByVal Period As Integer) As Installment
        On Error GoTo ERR_GetTotalPeriodAmortization
        Dim curTotalAmount As Decimal
        Dim oInstallment As New Installment
        Dim booFound As Boolean
        Dim strName As String = ""

        If mcolAmortizations Is Nothing Or Period = 0 Then Exit Function

        For Each oInstallment In mcolAmortizations
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If oInstallment.Period = Period Then
                curTotalAmount = curTotalAmount + oInstallment.Amount
                ' Names are joined with commas, and the trailing comma is cut after the loop. For
                ' example, items named Fee and Insurance give "Fee,Insurance", and unnamed items
                ' add nothing.
                If oInstallment.Name <> "" Then strName = strName & oInstallment.Name & ","
                booFound = True
            End If
        Next
        If Right(strName, 1) = "," Then strName = Left(strName, Len(strName) - 1)

        ' The result is a new summary installment, not one of the stored items, and it is Nothing
        ' when nothing matched.
        If booFound Then
            oInstallment = New Installment
            With oInstallment
                .Name = strName
                .Amount = curTotalAmount
                .DueDate = GetPeriodInstallmentDate(Period)
                .Period = Period
            End With

            GetTotalPeriodAmortization = oInstallment
        Else
            GetTotalPeriodAmortization = Nothing
        End If

        Exit Function
ERR_GetTotalPeriodAmortization:
        SetError(Err, "GetTotalPeriodAmortization", False)
    End Function

    Public Function GetTotalPeriodInstallment(ByVal Period As Integer) As Installment
        On Error GoTo ERR_GetTotalPeriodInstallment

        Dim curTotalAmount As Decimal
        Dim oInstallment As New Installment
        Dim booFound As Boolean
        Dim strName As String = ""
        Dim dtmDueDate As Date

        If mcolInstallments Is Nothing Or Period = 0 Then Exit Function

        For Each oInstallment In mcolInstallments
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then
                Exit Function
            End If
            If oInstallment.Period = Period Then
                If Not booFound Then dtmDueDate = oInstallment.DueDate
                curTotalAmount = curTotalAmount + oInstallment.Amount
                If oInstallment.Name <> "" Then strName = strName & oInstallment.Name & ","
                booFound = True
            End If
        Next
        If Right(strName, 1) = "," Then strName = Left(strName, Len(strName) - 1)

        If booFound Then
            oInstallment = New Installment
            With oInstallment
                .Name = strName
                .Amount = curTotalAmount
                ' The due date comes from the first installment found for the period.
                .DueDate = dtmDueDate
                .Period = Period
            End With

            GetTotalPeriodInstallment = oInstallment
        Else
            GetTotalPeriodInstallment = Nothing
        End If


        Exit Function
ERR_GetTotalPeriodInstallment:
        SetError(Err, "GetTotalPeriodInstallment", False)
    End Function

    Public Function BuildInterestsUpTo(ByVal Period As Integer) As Interests
        On Error GoTo ERR_Handler
        Dim colInterests As New Interests
        Dim oCurrentInterest As Interest

        ' Includes every interest up to and including Period. There is no cancel check, and each
        ' item is added under an empty key.
        For Each oCurrentInterest In Me.Interests
            System.Windows.Forms.Application.DoEvents()
            If oCurrentInterest.Period <= Period Then
                colInterests.Add(oCurrentInterest, "")
            End If
        Next

        BuildInterestsUpTo = colInterests

        Exit Function
ERR_Handler:
        SetError(Err, "BuildInterestsUpTo", False)
    End Function

    Public Function BuildTransactionsUpTo(ByVal Period As Integer) As Transactions
        On Error GoTo ERR_Handler
        Dim colTransactions As New Transactions
        Dim oCurrentTransaction As Transaction

        ' Cumulative like BuildInterestsUpTo; BuildPeriodTransactions below takes only the exact
        ' period.
        For Each oCurrentTransaction In Me.Transactions
            System.Windows.Forms.Application.DoEvents()
            If oCurrentTransaction.Period <= Period Then
                colTransactions.Add(oCurrentTransaction, "")
            End If
        Next

        BuildTransactionsUpTo = colTransactions

        Exit Function
ERR_Handler:
        SetError(Err, "BuildTransactionsUpTo", False)
    End Function

    Public Function BuildPeriodTransactions(ByVal Period As Integer) As Transactions
        On Error GoTo ERR_Handler
        Dim colTransactions As New Transactions
        Dim oCurrentTransaction As Transaction

        For Each oCurrentTransaction In Me.Transactions
            System.Windows.Forms.Application.DoEvents()
            If oCurrentTransaction.Period = Period Then
                colTransactions.Add(oCurrentTransaction, "")
            End If
        Next

        BuildPeriodTransactions = colTransactions

        Exit Function
ERR_Handler:
        SetError(Err, "BuildPeriodTransactions", False)
    End Function

    Public Function BuildPeriodPayments(ByVal Period As Integer) As Payments
        On Error GoTo ERR_Handler
        Dim colPayments As New Payments
        Dim oCurrentPayment As Payment

        For Each oCurrentPayment In Me.Payments
            System.Windows.Forms.Application.DoEvents()
            ' Payments of exactly this period; an empty collection comes back when none match.
            If oCurrentPayment.Period = Period Then
                colPayments.Add(oCurrentPayment, "")
            End If
        Next

        BuildPeriodPayments = colPayments

        Exit Function
ERR_Handler:
        SetError(Err, "BuildPeriodPayments", False)
    End Function

    ''' <summary>
    ''' Rule-of-78 share for a month: the month's weight divided by the sum of all weights. Example:
    ''' month 1 of 12 gives 12/78, about 0.154. Integer division with / yields a Double here.
    ''' </summary>
    Public Function CalcRuleOf78(ByRef CurrentMonth As Integer, ByRef Periods As Integer) As Double
        Dim utm, pmr As Integer
        ' Calculates Pre-Matured Loan Balance
        pmr = CalcRuleOf78Month(CurrentMonth, Periods)
        utm = CalcTotalRuleOf78Months(Periods)
        CalcRuleOf78 = pmr / utm
    End Function

    Public Function CalcTotalRuleOf78Months(ByRef Periods As Integer) As Integer
        Dim lngCounter As Integer
        Dim lngResult As Integer

        lngResult = 0
        For lngCounter = 1 To Periods
            ' Sums 1 to Periods, which is Periods*(Periods+1)/2, so 12 periods give 78.
            lngResult = lngResult + lngCounter
        Next
        CalcTotalRuleOf78Months = lngResult
    End Function

    Public Function CalcRuleOf78Month(ByRef CurrentMonth As Integer, ByRef Periods As Integer) As Integer
        ' Weights run down from Periods for month 1 to 1 for the last month.
        CalcRuleOf78Month = Periods - CurrentMonth + 1
    End Function

    Public Function CalcRuleOf78InterestRate(ByRef CurrentMonth As Integer, ByRef Periods As Integer) As Double
        ' The share is taken over the loan's own period count.
        CalcRuleOf78InterestRate = CalcRuleOf78(CurrentMonth, mlngPeriods)
    End Function

    Public Function CalcRuleOf78InterestDue(ByRef CurrentMonth As Integer, ByRef Periods As Integer) As Decimal
        ' Calcs the Interest Due on period
        CalcRuleOf78InterestDue = CalcRuleOf78(CurrentMonth, mlngPeriods) * CalcAnnualFlatRateInterest()
    End Function

    Public Function CalcTotalBalloonInterest() As Decimal
        Dim decTotalInterest As Decimal
        Dim intCount As Integer

        ' Each pass recomputes the installments and normal installment from the state the previous
        ' pass left, and the interest up to the period after the balloon is averaged over the
        ' three passes.
        For intCount = 1 To 3
            Call CalculateInstallments()
            Call CalculateNormals()
            decTotalInterest = decTotalInterest + CalcTotalInterestUpTo(mlngBalloonPeriod + 1)
        Next intCount

        CalcTotalBalloonInterest = decTotalInterest / 3
    End Function

    Public Function CalcBalloonAmount(ByRef AfterPeriod As Integer) As Decimal
        ' Besides returning the amount, this stores it in mcurBalloonAmount for CalcPrincipalDue
        ' and GetBalloonInstallment.
        mcurBalloonAmount = 0

        If mblnInterestOnly Then
            ' Remaining balance after AfterPeriod plus one more period of interest: flat-rate
            ' interest for interest-only loans, otherwise the calculated interest for AfterPeriod.
            mcurBalloonAmount = CalcTotalBalanceAgainstAmortization(AfterPeriod) + CalcPeriodFlatRateInterest()
        Else
            mcurBalloonAmount = CalcTotalBalanceAgainstAmortization(AfterPeriod) + CalcInterestDue(AfterPeriod)
        End If


        CalcBalloonAmount = mcurBalloonAmount
    End Function

    Public Function GetBalloonInstallment(ByRef AfterPeriod As Integer) As Installment
        On Error GoTo ERR_GetBalloonInstallment

        Dim curBalloon As Decimal
        Dim oInstallment As New Installment

        ' Uses the stored balloon amount, so CalcBalloonAmount must run first or the amount is 0
        ' or left over from an earlier call.
        curBalloon = mcurBalloonAmount

        With oInstallment
            .Name = mstrName
            .Amount = curBalloon
            .Interest = CalcInterestDue(AfterPeriod + 1)
            .DueDate = CalcDueDate(AfterPeriod + 1)
            .InstallmentType = Installment.InstallmentTypeEnum.Credit
            ' The balloon falls in the period after AfterPeriod, matching the extra period
            ' BuildTotalInstallments adds.
            .Period = AfterPeriod + 1
        End With

        GetBalloonInstallment = oInstallment

        Exit Function

ERR_GetBalloonInstallment:
        SetError(Err, "GetBalloonInstallment", False)
    End Function

    Public Function LoadLoan(Optional ByRef LoanID As Integer = 0) As Boolean
        On Error GoTo ERR_LoadLoan

        ' LoanID is ByRef, so a caller passing 0 in a variable gets the current loan's ID back in
        ' it.
        If LoanID = 0 Then LoanID = mlngLoanID

        ' Returns False without loading related data when the loan record is not loaded. Load must
        ' come first, since LoadInterests uses InterestProfileID.
        If Me.Load(LoanID) Then
            Me.LoadFees(LoanID)
            Me.LoadInsurances(LoanID)
            Me.LoadInstallments(LoanID)
            Me.LoadPayments(LoanID)
            Me.LoadTransactions(LoanID)
            Me.LoadInterests(Me.InterestProfileID)
            ' Installments are rebuilt and rounded after all related data is loaded, and normal
            ' installments are recalculated from them last.
            mcolInstallments = Me.BuildInstallments()
            Me.RoundInstallments(mcolInstallments)
            Me.CalculateNormals()

            LoadLoan = True
        End If

EXIT_LoadLoan:
        Exit Function
ERR_LoadLoan:
        ' Any failure is raised again under one error number, with the original number and
        ' description in the message.
        Err.Raise(-2147221494, "Loan.LoadLoan", "Data Engine Misbehaved on LoadLoan, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
        Resume EXIT_LoadLoan
    End Function
End Class
