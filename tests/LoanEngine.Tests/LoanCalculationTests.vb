Option Strict Off

''' <summary>
''' The rules the calculation rests on, for a caller of the library: 9000 of credit (10000 less a
''' 1000 deposit) over 24 monthly installments at 9.5, each checked against a hand calculation.
''' </summary>
Public Class LoanCalculationTests
    Private Shared Function NewLoan(Optional ByVal Method As Loan.InterestMethodEnum = Loan.InterestMethodEnum.Yearly_Interest) As Loan
        Dim objLoan As New Loan
        objLoan.DecimalPlaces = 2
        objLoan.InstallmentRounding = Loan.InstallmentRoundingMethodEnum.Round_To_Last
        objLoan.LoanDate = #1/15/2026#
        objLoan.FirstInstallmentDate = #1/15/2026#
        objLoan.Amount = 10000
        objLoan.Deposit = 1000
        objLoan.Periods = 24
        objLoan.InterestRate = 9.5
        objLoan.InterestMethod = Method
        objLoan.Collection = Loan.PeriodEnum.Monthly_Period
        Return objLoan
    End Function

    ''' <summary>Calculates as the calculator does, and gives the schedule as period:amount.</summary>
    Private Shared Function Schedule(ByVal objLoan As Loan) As List(Of String)
        objLoan.InterestCharges = objLoan.CalcTotalInterestCharges
        objLoan.Calculate()
        objLoan.CalculateInstallments()
        Dim lst As New List(Of String)
        For Each objInstallment As Installment In objLoan.BuildTotalInstallments()
            lst.Add(objInstallment.Period & ":" & objInstallment.Amount.ToString("0.00"))
        Next
        Return lst
    End Function

    <Fact>
    Public Sub YearlyRateAmortizesAndGivesItsAPR()
        TestEnvironment.Run(Sub()
                                Dim objLoan As Loan = NewLoan()
                                Dim lst As List(Of String) = Schedule(objLoan)
                                ' 9000 r / (1 - (1 + r)^-24) with r = 9.5% / 12 is 413.23; 24 of them less 9000.
                                Assert.Equal(24, lst.Count)
                                Assert.Equal("1:413.23", lst(0))
                                Assert.Equal("24:413.24", lst(23))
                                Assert.Equal(917.53D, Math.Round(objLoan.InterestCharges, 2))
                                ' (1 + 9.5% / 12)^12 - 1
                                Assert.Equal(9.92, Math.Round(objLoan.CalcAPR(), 2))
                            End Sub)
    End Sub

    ''' <summary>
    ''' Each method's rate is per its own interval: the rate found back from the installment is the
    ''' rate given, and the 24 months hold the right number of its intervals.
    ''' </summary>
    <Fact>
    Public Sub EachInterestMethodGivesBackItsRateAndCountsItsIntervals()
        Dim dicIntervals As New Dictionary(Of Loan.InterestMethodEnum, Integer) From {
            {Loan.InterestMethodEnum.Bi_Weekly_Interest, 52}, {Loan.InterestMethodEnum.Weekly_Interest_4, 26},
            {Loan.InterestMethodEnum.Monthly_Interest, 24}, {Loan.InterestMethodEnum.Monthly_Interest_2, 12},
            {Loan.InterestMethodEnum.Quarterly_Interest, 8}, {Loan.InterestMethodEnum.Monthly_Interest_4, 6},
            {Loan.InterestMethodEnum.Semi_Yearly_Interest, 4}, {Loan.InterestMethodEnum.Yearly_Interest, 2}}
        TestEnvironment.Run(Sub()
                                For Each kv As KeyValuePair(Of Loan.InterestMethodEnum, Integer) In dicIntervals
                                    Dim objLoan As Loan = NewLoan(kv.Key)
                                    Schedule(objLoan)
                                    Assert.True(Math.Abs(objLoan.CalcInterestRate() - 9.5) < 0.000001, kv.Key.ToString() & " " & objLoan.CalcInterestRate())
                                    Assert.Equal(CDbl(kv.Value), objLoan.CalcIntervals())
                                Next
                            End Sub)
    End Sub

    <Fact>
    Public Sub InterestOnlyChargesFlatInterestAndNoPrincipal()
        TestEnvironment.Run(Sub()
                                Dim objLoan As Loan = NewLoan()
                                objLoan.InterestOnly = True
                                Schedule(objLoan)
                                ' 9000 x 9.5% x 2 years, paid as 9000 x 9.5% / 12 a month.
                                Assert.Equal(1710D, objLoan.InterestCharges)
                                Assert.Equal(71.25D, objLoan.NormalInstallment)
                                Assert.Equal(1710D, objLoan.BalancePayable)
                            End Sub)
    End Sub

    <Fact>
    Public Sub EachCollectionPeriodSpacesTheDueDates()
        Dim dicSecond As New Dictionary(Of Loan.PeriodEnum, Date) From {
            {Loan.PeriodEnum.Daily_Period, #1/16/2026#}, {Loan.PeriodEnum.Weekly_Period, #1/22/2026#},
            {Loan.PeriodEnum.Bi_Weekly_Period, #1/29/2026#}, {Loan.PeriodEnum.Weekly_Period_4, #2/12/2026#},
            {Loan.PeriodEnum.Monthly_Period, #2/15/2026#}, {Loan.PeriodEnum.Monthly_Period_2, #3/15/2026#},
            {Loan.PeriodEnum.Quarterly_Period, #4/15/2026#}, {Loan.PeriodEnum.Monthly_Period_4, #5/15/2026#},
            {Loan.PeriodEnum.Semi_Yearly_Period, #7/15/2026#}, {Loan.PeriodEnum.Yearly_Period, #1/15/2027#}}
        TestEnvironment.Run(Sub()
                                For Each kv As KeyValuePair(Of Loan.PeriodEnum, Date) In dicSecond
                                    Dim objLoan As Loan = NewLoan()
                                    objLoan.Collection = kv.Key
                                    Assert.Equal(kv.Value, objLoan.CalcDueDate(2))
                                Next
                            End Sub)
    End Sub

    <Fact>
    Public Sub RoundingPutsTheDifferenceOnTheFirstOrLastInstallment()
        TestEnvironment.Run(Sub()
                                Dim objLoan As Loan = NewLoan()
                                objLoan.InstallmentRounding = Loan.InstallmentRoundingMethodEnum.Round_To_First
                                Dim lst As List(Of String) = Schedule(objLoan)
                                Assert.Equal("1:413.24", lst(0))
                                Assert.Equal("24:413.23", lst(23))
                                ' A credit installment handed to SetCreditInstallment takes the old one's place.
                                Dim objNew As New Installment With {.Period = 1, .Amount = 500, .InstallmentType = Installment.InstallmentTypeEnum.Credit}
                                objLoan.SetCreditInstallment(1, objNew)
                                Assert.Same(objNew, objLoan.GetCreditInstallment(1))
                                objLoan = NewLoan()
                                objLoan.InstallmentRounding = Loan.InstallmentRoundingMethodEnum.No_Rounding
                                Schedule(objLoan)
                                Assert.Equal(413.2304D, Math.Round(objLoan.NormalInstallment, 4))
                            End Sub)
    End Sub

    ''' <summary>
    ''' A fee of 240 and a premium of 120 (period 5, spread over 4) land where PaidWhen puts them, on
    ''' top of the installment of 414.76 that finances them, and nowhere else.
    ''' </summary>
    <Fact>
    Public Sub FeesAndInsurancesFallWherePaidWhenSays()
        Dim dicExtra As New Dictionary(Of Loan.PaidWhenEnum, String) From {
            {Loan.PaidWhenEnum.First_Installment, "1:774.76"}, {Loan.PaidWhenEnum.Spread_In_Installments, "1:429.76"},
            {Loan.PaidWhenEnum.Last_Installment, "24:774.75"}, {Loan.PaidWhenEnum.Period_Installment, "5:774.76"},
            {Loan.PaidWhenEnum.Custom_Installment, "8:504.76"}}
        TestEnvironment.Run(Sub()
                                For Each kv As KeyValuePair(Of Loan.PaidWhenEnum, String) In dicExtra
                                    Dim objLoan As Loan = NewLoan()
                                    objLoan.AddFee(240, kv.Key, 5, 4, "Admin")
                                    objLoan.AddInsurance(120, kv.Key, 5, 4, "Cover")
                                    Dim lst As List(Of String) = Schedule(objLoan)
                                    Assert.Equal(360D, objLoan.TotalFees + objLoan.TotalInsurances)
                                    Assert.Contains(kv.Value, lst)
                                    ' 23 x 414.76 + 414.75, and the 360 once.
                                    Assert.Equal(10314.23D, lst.Sum(Function(x) CDec(Val(x.Split(":"c)(1)))))
                                Next
                            End Sub)
    End Sub

    <Fact>
    Public Sub BalloonEndsTheScheduleOnePeriodAfterIt()
        TestEnvironment.Run(Sub()
                                Dim objLoan As Loan = NewLoan()
                                Schedule(objLoan)
                                Dim curBalloon As Decimal = objLoan.CalcBalloonAmount(12)
                                objLoan.Balloon = True
                                objLoan.BalloonPeriod = 12
                                objLoan.BalloonAmount = curBalloon
                                Dim lst As List(Of String) = Schedule(objLoan)
                                ' What is still owed after 12 installments (4712.75), with the 12th month's interest
                                ' on the balance before it (40.26).
                                Assert.InRange(curBalloon, 4752.9D, 4753.1D)
                                Assert.Equal(13, lst.Count)
                                Assert.Equal("13:" & curBalloon.ToString("0.00"), lst(12))
                            End Sub)
    End Sub

    <Fact>
    Public Sub FinalInstallmentInterestModesGiveTheirRates()
        TestEnvironment.Run(Sub()
                                Dim objLoan As Loan = NewLoan()
                                objLoan.InterestRate = 8
                                objLoan.FinalInstallmentInterestRate = 9.5
                                objLoan.FinalInstallmentInterestMode = Loan.InterestModeEnum.Default_Rate
                                Assert.Equal(8.0, objLoan.CalcFinalInstallmentInterestRate())
                                objLoan.FinalInstallmentInterestMode = Loan.InterestModeEnum.Flat_Rate
                                Assert.Equal(9.5, objLoan.CalcFinalInstallmentInterestRate())
                                objLoan.FinalInstallmentInterestMode = Loan.InterestModeEnum.Nil_Interest
                                Assert.Equal(0.0, objLoan.CalcFinalInstallmentInterestRate())
                                ' 9.5% flat over 24 months pays 1.19 / 24 a month: an annuity at 1.441% a month.
                                objLoan.FinalInstallmentInterestMode = Loan.InterestModeEnum.Actuarial
                                Assert.InRange(objLoan.CalcFinalInstallmentInterestRate(), 17.25, 17.35)
                            End Sub)
    End Sub

    <Fact>
    Public Sub ArrearsAreWhatIsDueLessWhatIsPaid()
        TestEnvironment.Run(Sub()
                                Dim objLoan As Loan = NewLoan()
                                Schedule(objLoan)
                                Assert.Equal(9917.53D, Math.Round(objLoan.CalcTotalArrears(), 2))
                                objLoan.AddFixedPayments(413.23D, 1, 2)
                                Assert.Equal(826.46D, objLoan.CalcTotalPayments())
                                Assert.Equal(0D, objLoan.CalcTotalArrearsUpTo(2))
                                Assert.Equal(413.23D, objLoan.CalcTotalArrearsUpTo(3))
                                Assert.Equal(9091.07D, Math.Round(objLoan.CalcTotalArrears(), 2))
                                Assert.Equal(8173.54D, objLoan.CalcTotalBalance())
                            End Sub)
    End Sub
End Class
