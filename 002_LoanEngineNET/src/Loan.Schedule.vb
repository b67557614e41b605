Option Strict Off
Option Explicit On

Partial Public Class Loan
    Inherits EngineDataClassBase

#Region "Calculate Methods"
    ''' <summary>
    ''' Rebuilds the whole schedule. Both collections are replaced and each period is processed in
    ''' order. Then BuildInstallments, RoundInstallments and CalculateFinals run in that order,
    ''' because rounding works on the built table and the final figures are taken after it. A
    ''' runtime error jumps to the handler, which hands it to SetError, and the remaining steps are
    ''' skipped.
    ''' </summary>
    Public Sub CalculateInstallments()
        On Error GoTo ErrorHandler

        Dim objInstallment As New Installment
        Dim objFee As Fee
        Dim objInsurance As Insurance
        Dim lngCnt As Integer
        Dim curAmount As Decimal
        Dim lngPeriod As Integer
        Dim lngSpreadPeriods As Integer

        ' Cleared before the loop so a cancel request left over from an earlier run does not stop
        ' this one.
        mblnCancel = False

        ' Both collections are created fresh, discarding rows from any previous run, including
        ' ones added by AddFixedInstallments or AddVariableInstallments.
        mcolAmortizations = New Installments
        mcolInstallments = New Installments

        'Loop around the number of periods building the amortization table

        For lngCnt = 1 To mlngPeriods
            ' Lets the form process pending messages each period, which is where a cancel request
            ' can be set. If it is, the sub returns with mcolAmortizations holding only the
            ' periods done so far and mcolInstallments empty, and the final figures are not
            ' recalculated.
            System.Windows.Forms.Application.DoEvents()
            If mblnCancel Then Exit Sub
            mlngProgress = lngCnt
            RaiseEvent ProgressUpdated(mlngProgress)
            objInstallment = New Installment

            objInstallment.Name = mstrName

            objInstallment.Period = lngCnt

            objInstallment.Interest = CalcInterestDue(lngCnt)

            objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Credit

            objInstallment.DueDate = CalcDueDate(lngCnt)


            ' Calculate Final Installment/Normal
            If CBool(IIf(mblnBalloon, lngCnt = mlngBalloonPeriod, lngCnt = mlngPeriods)) Then
                objInstallment.Amount = CalcFinalInstallmentDue
            Else
                Select Case menuInstallmentRounding
                    Case InstallmentRoundingMethodEnum.No_Rounding 'None
                        objInstallment.Amount = CalcNormalInstallmentDue
                    Case Else
                        ' Every rounding method except No_Rounding rounds the normal amount here;
                        ' the gap this leaves against the balance payable is what
                        ' RoundInstallments later measures.
                        objInstallment.Amount = (Math.Round(CalcNormalInstallmentDue, mintDecimalPlaces))
                End Select
            End If

            ' Added with an empty key; BuildInstallments assigns GUID keys only on the balloon
            ' path.
            mcolAmortizations.Add(objInstallment, "")

            'Fees/Insurances
            For Each objFee In Fees ' Each Fee/Insurance
                ' Calculate the first installment
                If objFee.PaidWhen = PaidWhenEnum.First_Installment And lngCnt = 1 Then
                    ' First_Installment charges the full amount once, in period 1, dated with
                    ' mdteFirstInstallmentDate rather than by CalcDueDate.
                    objInstallment = New Installment
                    objInstallment.Name = objFee.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee
                    objInstallment.Period = lngCnt
                    objInstallment.Amount = objFee.Charge
                    objInstallment.DueDate = mdteFirstInstallmentDate
                    mcolAmortizations.Add(objInstallment, "")
                    ' Calculate the final installment
                ElseIf CBool(objFee.PaidWhen = PaidWhenEnum.Last_Installment And IIf(mblnBalloon, lngCnt = mlngBalloonPeriod, lngCnt = mlngPeriods)) Then
                    ' Last_Installment uses the same balloon-or-last-period test as the credit row
                    ' and dates the fee with mdteFinalInstallmentDate.
                    objInstallment = New Installment
                    objInstallment.Name = objFee.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee
                    objInstallment.Period = lngCnt
                    objInstallment.Amount = objFee.Charge
                    objInstallment.DueDate = mdteFinalInstallmentDate
                    mcolAmortizations.Add(objInstallment, "")
                    ' Calculate an installment within the pay period
                ElseIf objFee.PaidWhen = PaidWhenEnum.Period_Installment And lngCnt = objFee.Period Then
                    ' Period_Installment charges the full amount once, in the period equal to
                    ' objFee.Period; a Period of 0, or one past the loop's end, never matches.
                    objInstallment = New Installment
                    objInstallment.Name = objFee.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee
                    objInstallment.Period = lngCnt
                    objInstallment.Amount = objFee.Charge
                    mcolAmortizations.Add(objInstallment, "")
                    'Calculate a custom installment
                ElseIf objFee.PaidWhen = PaidWhenEnum.Custom_Installment Then
                    ' SetSpreadBoundaries returns how many periods share the charge and sets
                    ' lngPeriod to the exclusive end period. It runs on every period because
                    ' lngPeriod is shared with the insurance loop. Example, balloon at 5, Period
                    ' 3, Spread 4: end 6, count 3, so periods 3, 4 and 5 each get Charge / 3.
                    lngSpreadPeriods = SetSpreadBoundaries(objFee.Period, objFee.Spread, lngPeriod)
                    If lngCnt >= objFee.Period And lngCnt < lngPeriod Then
                        objInstallment = New Installment
                        objInstallment.Name = objFee.Name
                        objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee
                        objInstallment.Period = lngCnt
                        Select Case menuInstallmentRounding
                            Case InstallmentRoundingMethodEnum.No_Rounding 'None
                                objInstallment.Amount = objFee.Charge / lngSpreadPeriods
                            Case Else
                                ' Each share is rounded separately: a charge of 100 over 3 periods
                                ' at 2 places gives 33.33 per row, and the rows total 99.99 with
                                ' no adjustment made here.
                                objInstallment.Amount = Math.Round((objFee.Charge / lngSpreadPeriods), mintDecimalPlaces)
                        End Select
                        objInstallment.DueDate = CalcDueDate(lngCnt)
                        mcolAmortizations.Add(objInstallment, "")
                    End If
                ElseIf objFee.PaidWhen = PaidWhenEnum.Spread_In_Installments Then
                    ' Spread_In_Installments divides the charge by the balloon period or by
                    ' mlngPeriods and adds one share every period up to that limit; with 12
                    ' periods, a 120 fee gives 10 per period.
                    objInstallment = New Installment
                    objInstallment.Name = objFee.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Fee
                    objInstallment.Period = lngCnt
                    'spread the charge over the entire life of the loan
                    If mblnBalloon Then
                        lngSpreadPeriods = mlngBalloonPeriod
                    Else
                        lngSpreadPeriods = mlngPeriods
                    End If
                    Select Case menuInstallmentRounding
                        Case InstallmentRoundingMethodEnum.No_Rounding 'None
                            objInstallment.Amount = objFee.Charge / lngSpreadPeriods
                        Case Else
                            objInstallment.Amount = Math.Round(objFee.Charge / lngSpreadPeriods, mintDecimalPlaces)
                    End Select
                    objInstallment.DueDate = CalcDueDate(lngCnt)
                    ' With a balloon, periods past the balloon period build the row but never add
                    ' it.
                    If mblnBalloon Then
                        If lngCnt <= mlngBalloonPeriod Then
                            mcolAmortizations.Add(objInstallment, "")
                        End If
                    Else
                        mcolAmortizations.Add(objInstallment, "")
                    End If
                Else
                    'Cannot determine when to pay this charge
                End If
            Next
            ' Insurances follow the same PaidWhen rules as fees, using Premium in place of Charge
            ' and the Insurance row type.
            For Each objInsurance In Insurances
                ' Calculate the first insurance installment
                If objInsurance.PaidWhen = PaidWhenEnum.First_Installment And lngCnt = 1 Then
                    objInstallment = New Installment
                    objInstallment.Name = objInsurance.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance
                    objInstallment.Period = lngCnt
                    objInstallment.Amount = objInsurance.Premium
                    objInstallment.DueDate = mdteFirstInstallmentDate
                    mcolAmortizations.Add(objInstallment, "")
                    ' Calculate the final insurance installment
                ElseIf CBool(objInsurance.PaidWhen = PaidWhenEnum.Last_Installment And IIf(mblnBalloon, lngCnt = mlngBalloonPeriod, lngCnt = mlngPeriods)) Then
                    objInstallment = New Installment
                    objInstallment.Name = objInsurance.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance
                    objInstallment.Period = lngCnt
                    objInstallment.Amount = objInsurance.Premium
                    objInstallment.DueDate = mdteFinalInstallmentDate
                    mcolAmortizations.Add(objInstallment, "")
                ElseIf objInsurance.PaidWhen = PaidWhenEnum.Period_Installment And lngCnt = objInsurance.Period Then
                    objInstallment = New Installment
                    objInstallment.Name = objInsurance.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance
                    objInstallment.Period = lngCnt
                    objInstallment.Amount = objInsurance.Premium
                    mcolAmortizations.Add(objInstallment, "")
                ElseIf objInsurance.PaidWhen = PaidWhenEnum.Custom_Installment Then
                    ' lngPeriod and lngSpreadPeriods are shared with the fee loop, so both are
                    ' recomputed here before use.
                    lngSpreadPeriods = SetSpreadBoundaries(objInsurance.Period, objInsurance.Spread, lngPeriod)
                    If lngCnt >= objInsurance.Period And lngCnt < lngPeriod Then
                        objInstallment = New Installment
                        objInstallment.Name = objInsurance.Name
                        objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance
                        objInstallment.Period = lngCnt
                        Select Case menuInstallmentRounding
                            Case InstallmentRoundingMethodEnum.No_Rounding 'None
                                objInstallment.Amount = objInsurance.Premium / lngSpreadPeriods
                            Case Else
                                objInstallment.Amount = Math.Round(objInsurance.Premium / lngSpreadPeriods, mintDecimalPlaces)
                        End Select
                        objInstallment.DueDate = CalcDueDate(lngCnt)
                        mcolAmortizations.Add(objInstallment, "")
                    End If
                ElseIf objInsurance.PaidWhen = PaidWhenEnum.Spread_In_Installments Then
                    objInstallment = New Installment
                    objInstallment.Name = objInsurance.Name
                    objInstallment.InstallmentType = Installment.InstallmentTypeEnum.Insurance
                    objInstallment.Period = lngCnt
                    'spread the charge over the entire life of the loan
                    If mblnBalloon Then
                        lngSpreadPeriods = mlngBalloonPeriod
                    Else
                        lngSpreadPeriods = mlngPeriods
                    End If
                    Select Case menuInstallmentRounding
                        Case InstallmentRoundingMethodEnum.No_Rounding 'None
                            objInstallment.Amount = objInsurance.Premium / lngSpreadPeriods
                        Case Else
                            objInstallment.Amount = Math.Round(objInsurance.Premium / lngSpreadPeriods, mintDecimalPlaces)
                    End Select
                    objInstallment.DueDate = CalcDueDate(lngCnt)
                    If mblnBalloon Then
                        If lngCnt <= mlngBalloonPeriod Then
                            mcolAmortizations.Add(objInstallment, "")
                        End If
                    Else
                        mcolAmortizations.Add(objInstallment, "")
                    End If

                Else
                    'Cannot determine when to pay this charge
                End If
            Next
        Next

        ' Until this line mcolInstallments is the empty collection created at the start;
        ' BuildInstallments returns the table to use.
        mcolInstallments = BuildInstallments()

        ' Runs after the table is built because the difference is applied to a credit row looked
        ' up by period.
        RoundInstallments(mcolInstallments)

        CalculateFinals()

        Exit Sub

ErrorHandler:
        SetError(Err, "CalculateInstallments", False)
    End Sub
    ''' <summary>
    ''' Works out the window for a Custom_Installment item. The ByRef lngPeriods receives the
    ''' exclusive end period, and the return value is the number of periods sharing the charge,
    ''' capped at the periods left through the balloon period or mlngPeriods. lngPeriod and
    ''' lngSpread are ByRef but never changed.
    ''' </summary>
    Private Function SetSpreadBoundaries(ByRef lngPeriod As Integer, ByRef lngSpread As Integer, ByRef lngPeriods As Integer) As Integer
        If mblnBalloon Then
            ' With a balloon the end is capped at one past the balloon period, so the caller's
            ' test lngCnt < end stops at the balloon period.
            If lngPeriod + lngSpread > mlngBalloonPeriod Then
                lngPeriods = mlngBalloonPeriod + 1
            Else
                lngPeriods = lngPeriod + lngSpread
            End If
            If lngSpread > mlngBalloonPeriod - lngPeriod + 1 Then
                SetSpreadBoundaries = mlngBalloonPeriod - lngPeriod + 1
            Else
                SetSpreadBoundaries = lngSpread
            End If
        Else
            If lngPeriod + lngSpread > mlngPeriods Then
                lngPeriods = mlngPeriods + 1
            Else
                lngPeriods = lngPeriod + lngSpread
            End If
            ' In this branch the end is always Period plus Spread, and the For loop's own limit of
            ' mlngPeriods stops matching after the last period. Example, 10 periods, Period 9,
            ' Spread 4: end 13, count capped at 10 - 9 + 1 = 2, so periods 9 and 10 each get half.
            lngPeriods = lngPeriod + lngSpread
            If lngSpread > mlngPeriods - lngPeriod + 1 Then
                SetSpreadBoundaries = mlngPeriods - lngPeriod + 1
            Else
                SetSpreadBoundaries = lngSpread
            End If
        End If
    End Function
''' <summary>
''' Gets the gap from CalcInstallmentRounding, adds it to one credit row and returns it. The row is
''' read and written through GetCreditInstallment and SetCreditInstallment; the Installments
''' argument is only checked for Nothing. The branches differ only in the period Round_To_Last
''' targets: the balloon period when set, otherwise mlngPeriods. Example: a rounded balance of
''' 1000.00 against installments totalling 999.97 gives 0.03, added to period 1 under
''' Round_To_First.
''' </summary>
Function RoundInstallments(ByRef Installments As Installments) As Decimal
    On Error GoTo ErrorHandler
    Dim curDifference As Decimal
    Dim objInstallment As New Installment
    Dim lngPeriod As Integer

    If Installments Is Nothing Then Exit Function

    If mblnInterestOnly Then
        If mblnBalloon Then
            curDifference = CalcInstallmentRounding()
            ' A zero gap, or a rounding method other than Round_To_First or Round_To_Last, leaves
            ' every row unchanged, but the gap is still returned.
            If curDifference <> 0 Then
                Select Case menuInstallmentRounding
                    Case InstallmentRoundingMethodEnum.Round_To_First 'Round To First
                        objInstallment = GetCreditInstallment(1)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(1, objInstallment)
                    Case InstallmentRoundingMethodEnum.Round_To_Last 'Round To Last
                        objInstallment = GetCreditInstallment(mlngBalloonPeriod)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(mlngBalloonPeriod, objInstallment)
                End Select
            End If
        Else
            curDifference = CalcInstallmentRounding()
            If curDifference <> 0 Then
                Select Case menuInstallmentRounding
                    Case InstallmentRoundingMethodEnum.Round_To_First 'Round To First
                        objInstallment = GetCreditInstallment(1)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(1, objInstallment)
                    Case InstallmentRoundingMethodEnum.Round_To_Last 'Round To Last
                        objInstallment = GetCreditInstallment(mlngPeriods)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(mlngPeriods, objInstallment)
                End Select
            End If
        End If
    Else
        If mblnBalloon Then
            curDifference = CalcInstallmentRounding()
            If curDifference <> 0 Then 'If TotalInstallments<>TotalFinals then round
                Select Case menuInstallmentRounding
                    Case InstallmentRoundingMethodEnum.Round_To_First 'Round To First
                        objInstallment = GetCreditInstallment(1)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(1, objInstallment)
                    Case InstallmentRoundingMethodEnum.Round_To_Last 'Round To Last
                        objInstallment = GetCreditInstallment(mlngBalloonPeriod)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(mlngBalloonPeriod, objInstallment)
                End Select
            End If
        Else
            curDifference = CalcInstallmentRounding()
            If curDifference <> 0 Then
                Select Case menuInstallmentRounding
                    Case InstallmentRoundingMethodEnum.Round_To_First 'Round To First
                        objInstallment = GetCreditInstallment(1)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(1, objInstallment)
                    Case InstallmentRoundingMethodEnum.Round_To_Last 'Round To Last
                        objInstallment = GetCreditInstallment(mlngPeriods)
                        objInstallment.Amount = objInstallment.Amount + curDifference
                        SetCreditInstallment(mlngPeriods, objInstallment)
                End Select
            End If
        End If
    End If
    RoundInstallments = curDifference
    Exit Function
ErrorHandler:
    SetError(Err, "RoundInstallments", False)
End Function
''' <summary>
''' Rounds both sides to mintDecimalPlaces before subtracting, so the result is the gap at that
''' precision; a positive value means the installments total less than the balance payable.
''' </summary>
Public Function CalcInstallmentRounding() As Decimal
    If mblnInterestOnly Then
        If mblnBalloon Then
            ' For interest-only balloon loans, the balloon amount is added to the plain difference
            ' and the interest due for the period after the balloon period is subtracted.
            CalcInstallmentRounding = _
                System.Math.Round(CalcBalancePayable, mintDecimalPlaces) - _
                System.Math.Round(CalcTotalInstallments(Nothing), mintDecimalPlaces) + mcurBalloonAmount - _
                CalcInterestDue(mlngBalloonPeriod + 1)
        Else
            CalcInstallmentRounding = _
                    System.Math.Round(CalcBalancePayable, mintDecimalPlaces) - _
                    System.Math.Round(CalcTotalInstallments(Nothing), mintDecimalPlaces)
        End If
    Else
        CalcInstallmentRounding = _
        Math.Round(CalcBalancePayable, mintDecimalPlaces) - _
        Math.Round(CalcTotalInstallments(Nothing), mintDecimalPlaces)
    End If
End Function
''' <summary>
''' For a balloon loan, copies rows through the balloon period into a new collection under fresh
''' GUID keys and drops rows after the period just past it. Otherwise it returns mcolAmortizations
''' itself, not a copy.
''' </summary>
Public Function BuildInstallments() As Installments
    On Error GoTo ErrorHandler
    Dim objInstallment As Installment
    Dim objInstallments As New Installments
    Dim strKey As String
    If mblnBalloon Then
        For Each objInstallment In mcolAmortizations
            strKey = GetGUID()
            ' Every row in the period just after the balloon period is replaced by a new balloon
            ' installment, keyed with this row's GUID.
            If objInstallment.Period = mlngBalloonPeriod + 1 Then
                objInstallment = GetBalloonInstallment(mlngBalloonPeriod)
                objInstallment.ItemKey = strKey
                objInstallments.Add(objInstallment, strKey)
            ElseIf objInstallment.Period <= mlngBalloonPeriod Then
                objInstallment.ItemKey = strKey
                objInstallments.Add(objInstallment, strKey)
            End If
        Next
        BuildInstallments = objInstallments
    Else
        BuildInstallments = mcolAmortizations
    End If
    Exit Function
ErrorHandler:
    SetError(Err, "BuildInstallments", False)
End Function
''' <summary>
''' Recomputes the summary figures in a fixed order: total installments, first installment, normal
''' installment, then APR.
''' </summary>
Public Sub CalculateNormals()
    mcurTotalInstallments = Me.CalcTotalInstallments(Nothing)
    mcurFirstInstallment = CalcFirstInstallment()

    mcurNormalInstallment = CalcNormalInstallment()

    mdblAPR = CalcAPR()
End Sub
Public Sub CalculateFinals()
    ' Normals are refreshed first so the summary matches the table; for a balloon loan the final
    ' installment is the balloon amount rather than a computed total.
    CalculateNormals()
    If mblnBalloon Then
        mcurFinalInstallment = mcurBalloonAmount
    Else
        mcurFinalInstallment = CalcTotalFinalInstallment
    End If
End Sub
#End Region
    ''' <summary>
    ''' Appends a row of FixedAmount for each period from StartPeriod through StartPeriod + Spread -
    ''' 1, dated by CalcDueDate, stopping at the first period past mlngPeriods. Example: 12 periods,
    ''' StartPeriod 11, Spread 3 gives rows for 11 and 12; a Spread of 0 adds nothing. Rows go only
    ''' into mcolAmortizations, which is the same object as mcolInstallments only for a non-balloon
    ''' loan.
    ''' </summary>
    Public Sub AddFixedInstallments(ByRef FixedAmount As Decimal, ByRef StartPeriod As Integer, ByRef Spread As Integer, _
    Optional ByRef InstallmentType As Installment.InstallmentTypeEnum = Installment.InstallmentTypeEnum.Credit, _
    Optional ByRef InstallmentName As String = "")

        On Error GoTo ErrorHandler

        Dim lngCnt As Integer
        Dim lngSpread As Integer
        Dim objInstallment As Installment

        ' There is nothing to add to until CalculateInstallments has created the collection.
        If mcolAmortizations Is Nothing Then Exit Sub

        For lngCnt = StartPeriod To (StartPeriod + Spread - 1)
            If lngCnt > mlngPeriods Then Exit Sub
            objInstallment = New Installment
            ' An empty name falls back to the loan's own name.
            If InstallmentName = "" Then
                objInstallment.Name = mstrName
            Else
                objInstallment.Name = InstallmentName
            End If
            objInstallment.Amount = FixedAmount
            objInstallment.Period = lngCnt
            objInstallment.DueDate = CalcDueDate(lngCnt)
            objInstallment.InstallmentType = InstallmentType
            mcolAmortizations.Add(objInstallment, "")
        Next

        Exit Sub

ErrorHandler:
        SetError(Err, "AddFixedInstallments", False)
    End Sub
    ''' <summary>
    ''' Records one fee for the next calculation. Period and Spread default to Nothing, which is 0
    ''' for Integer, so a Period_Installment fee added without a Period matches no period.
    ''' </summary>
    Public Sub AddFee(ByRef Charge As Decimal, Optional ByRef PaidWhen As PaidWhenEnum = PaidWhenEnum.Period_Installment, Optional ByRef Period As Integer = Nothing, Optional ByRef Spread As Integer = Nothing, Optional ByRef FeeName As String = "")

        On Error GoTo ErrorHandler

        Dim objFee As Fee

        If Fees Is Nothing Then Exit Sub

        objFee = New Fee

        If FeeName = "" Then
            objFee.Name = mstrName
        Else
            objFee.Name = FeeName
        End If
        objFee.Charge = Charge
        objFee.PaidWhen = PaidWhen
        objFee.Period = Period
        objFee.Spread = Spread
        Fees.Add(objFee, "")

        Exit Sub

ErrorHandler:
        SetError(Err, "AddFee", False)
    End Sub
    ''' <summary>
    ''' Adds one fee per element of Charge and reads the other arrays at the same index; shorter or
    ''' empty Period, Spread and Name arrays leave those fields at the Fee defaults. Example:
    ''' Charge(0 To 2) with Period(0 To 0) sets a period only on the first fee. Unlike AddFee, a
    ''' missing name is not replaced by the loan name.
    ''' </summary>
    Public Sub AddFees(ByRef Charge() As Decimal, ByRef PaidWhen() As PaidWhenEnum, ByRef Period() As Integer, ByRef Spread() As Integer, ByRef Name() As String)

        On Error GoTo ErrorHandler

        Dim lngCnt As Integer
        Dim objFee As Fee

        If Fees Is Nothing Then Exit Sub

        For lngCnt = LBound(Charge) To UBound(Charge)
            objFee = New Fee
            objFee.Charge = Charge(lngCnt)
            ' PaidWhen is indexed directly; fees past its upper bound keep the Fee default.
            If lngCnt <= UBound(PaidWhen) Then
                objFee.PaidWhen = PaidWhen(lngCnt)
            End If
            If Not IsArrayEmpty(Period) Then
                If lngCnt <= UBound(Period) Then
                    objFee.Period = Period(lngCnt)
                End If
            End If
            If Not IsArrayEmpty(Spread) Then
                If lngCnt <= UBound(Spread) Then
                    objFee.Spread = Spread(lngCnt)
                End If
            End If
            If Not IsArrayEmpty(Name) Then
                If lngCnt <= UBound(Name) Then
                    objFee.Name = Name(lngCnt)
                End If
            End If
            Fees.Add(objFee, "")
        Next

        Exit Sub

ErrorHandler:
        SetError(Err, "AddFees", False)
    End Sub
    ''' <summary>
    ''' Same as AddFee for an insurance premium, with the same defaults: Period and Spread of 0 and
    ''' the loan's name.
    ''' </summary>
    Public Sub AddInsurance(ByRef Premium As Decimal, Optional ByRef PaidWhen As PaidWhenEnum = PaidWhenEnum.Period_Installment, Optional ByRef Period As Integer = Nothing, Optional ByRef Spread As Integer = Nothing, Optional ByRef InsuranceName As String = "")

        On Error GoTo ErrorHandler

        Dim objInsurance As Insurance

        If Insurances Is Nothing Then Exit Sub

        objInsurance = New Insurance

        If InsuranceName = "" Then
            objInsurance.Name = mstrName
        Else
            objInsurance.Name = InsuranceName
        End If
        objInsurance.Premium = Premium
        objInsurance.PaidWhen = PaidWhen
        objInsurance.Period = Period
        objInsurance.Spread = Spread
        Insurances.Add(objInsurance, "")

        Exit Sub

ErrorHandler:
        SetError(Err, "AddInsurance", False)
    End Sub
    ''' <summary>
    ''' Mirrors AddFees for premiums: Premium sets the count, and the other arrays are matched by
    ''' index.
    ''' </summary>
    Public Sub AddInsurances(ByRef Premium() As Decimal, ByRef PaidWhen() As PaidWhenEnum, ByRef Period() As Integer, ByRef Spread() As Integer, ByRef Name() As String)

        On Error GoTo ErrorHandler

        Dim lngCnt As Integer
        Dim objInsurance As Insurance

        If Insurances Is Nothing Then Exit Sub

        For lngCnt = LBound(Premium) To UBound(Premium)
            objInsurance = New Insurance
            objInsurance.Premium = Premium(lngCnt)
            If lngCnt <= UBound(PaidWhen) Then
                objInsurance.PaidWhen = PaidWhen(lngCnt)
            End If
            If Not IsArrayEmpty(Period) Then
                If lngCnt <= UBound(Period) Then
                    objInsurance.Period = Period(lngCnt)
                End If
            End If
            If Not IsArrayEmpty(Spread) Then
                If lngCnt <= UBound(Spread) Then
                    objInsurance.Spread = Spread(lngCnt)
                End If
            End If
            If Not IsArrayEmpty(Name) Then
                If lngCnt <= UBound(Name) Then
                    objInsurance.Name = Name(lngCnt)
                End If
            End If
            Insurances.Add(objInsurance, "")
        Next

        Exit Sub

ErrorHandler:
        SetError(Err, "AddInsurances", False)
    End Sub
    ''' <summary>
    ''' Records one Payment of FixedAmount per period over the same window rules as
    ''' AddFixedInstallments, stamped with CalcDueDate. Payments go into Payments, not the schedule,
    ''' and CalculateInstallments never clears them.
    ''' </summary>
    Public Sub AddFixedPayments(ByRef FixedAmount As Decimal, ByRef StartPeriod As Integer, ByRef Spread As Integer,
    Optional ByRef PaymentType As Payment.PaymentTypeEnum = Payment.PaymentTypeEnum.Credit_Payment,
    Optional ByRef PaymentName As String = "")

        On Error GoTo ErrorHandler

        Dim lngCnt As Integer
        Dim lngSpread As Integer
        Dim objPayment As Payment

        If Payments Is Nothing Then Exit Sub

        For lngCnt = StartPeriod To (StartPeriod + Spread - 1)
            If lngCnt > mlngPeriods Then Exit Sub
            objPayment = New Payment
            If PaymentName = "" Then
                objPayment.Name = mstrName
            Else
                objPayment.Name = PaymentName
            End If
            objPayment.Amount = FixedAmount
            objPayment.Period = lngCnt
            objPayment.DateStamp = CalcDueDate(lngCnt)
            objPayment.PaymentType = PaymentType
            Payments.Add(objPayment, "")
        Next

        Exit Sub

ErrorHandler:
        SetError(Err, "AddFixedPayments", False)
    End Sub

    ''' <summary>
    ''' Like AddFixedInstallments, but amounts come from VariableAmount in order, starting at its
    ''' lower bound. The loop stops at whichever comes first: the window's end, mlngPeriods or the
    ''' array's end. Example: amounts (50, 60), StartPeriod 4, Spread 5 add 50 in period 4 and 60 in
    ''' period 5.
    ''' </summary>
    Public Sub AddVariableInstallments(ByRef VariableAmount() As Decimal, ByRef StartPeriod As Integer, ByRef Spread As Integer, _
    Optional ByRef InstallmentType As Installment.InstallmentTypeEnum = Installment.InstallmentTypeEnum.Credit, _
    Optional ByRef InstallmentName As String = "")

        On Error GoTo ErrorHandler

        Dim lngCnt As Integer
        Dim lngIdx As Integer
        Dim objInstallment As Installment

        If mcolAmortizations Is Nothing Then Exit Sub

        lngIdx = LBound(VariableAmount)

        For lngCnt = StartPeriod To (StartPeriod + Spread - 1)
            If lngCnt > mlngPeriods Or lngIdx > UBound(VariableAmount) Then Exit Sub
            objInstallment = New Installment
            If InstallmentName = "" Then
                objInstallment.Name = mstrName
            Else
                objInstallment.Name = InstallmentName
            End If
            objInstallment.Amount = VariableAmount(lngIdx)
            objInstallment.Period = lngCnt
            objInstallment.DueDate = CalcDueDate(lngCnt)
            objInstallment.InstallmentType = InstallmentType
            mcolAmortizations.Add(objInstallment, "")
            ' The array index moves with the period, so element k past the lower bound lands in
            ' period StartPeriod + k.
            lngIdx = lngIdx + 1
        Next

        Exit Sub

ErrorHandler:
        SetError(Err, "AddVariableInstallments", False)
    End Sub
    ''' <summary>
    ''' Payment counterpart of AddVariableInstallments, with the same stopping rules, writing into
    ''' Payments.
    ''' </summary>
    Public Sub AddVariablePayments(ByRef VariableAmount() As Decimal, ByRef StartPeriod As Integer, ByRef Spread As Integer,
    Optional ByRef PaymentType As Payment.PaymentTypeEnum = Payment.PaymentTypeEnum.Credit_Payment,
    Optional ByRef PaymentName As String = "")

        On Error GoTo ErrorHandler

        Dim lngCnt As Integer
        Dim lngIdx As Integer
        Dim objPayment As Payment

        If Payments Is Nothing Then Exit Sub

        lngIdx = LBound(VariableAmount)

        For lngCnt = StartPeriod To (StartPeriod + Spread - 1)
            If lngCnt > mlngPeriods Or lngIdx > UBound(VariableAmount) Then Exit Sub
            objPayment = New Payment
            If PaymentName = "" Then
                objPayment.Name = mstrName
            Else
                objPayment.Name = PaymentName
            End If
            objPayment.Amount = VariableAmount(lngIdx)
            objPayment.Period = lngCnt
            objPayment.DateStamp = CalcDueDate(lngCnt)
            objPayment.PaymentType = PaymentType
            Payments.Add(objPayment, "")
            lngIdx = lngIdx + 1
        Next

        Exit Sub

ErrorHandler:
        SetError(Err, "AddVariablePayments", False)
    End Sub
End Class
