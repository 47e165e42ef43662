''' <summary>
''' Checks the amortization classes directly, without their dialogs, on one loan of 10,000 at 12% a
''' year for one year, paid monthly. Each test sets fields on the loan, calls Calc, and reads the
''' rows in m_Result and the totals left on the loan object. When Calc refuses input, CloseBoxes
''' dismisses the message window and returns its text.
''' </summary>
Public Class LoanTests

    ''' <summary>
    ''' Builds any CRegular_Amortization subclass with the shared loan. 12% a year over 12 payments
    ''' is 1% a period, so the first period's interest is 100.
    ''' </summary>
    Private Shared Function Loan(Of T As {CRegular_Amortization, New})() As T
        Dim a_Loan As New T
        a_Loan.PrincipalAmount = 10000D
        a_Loan.AnnualInterestRate = 0.12D
        a_Loan.NumPaymentperYear = 12
        a_Loan.NumYearofLoan = 1
        a_Loan.DateFirstPayment = New Date(2027, 1, 15)
        Return a_Loan
    End Function

    <Fact>
    Public Sub InterestOnlyPaysThePeriodsInterestAndTheLastRepaysThePrincipal()
        Dim a_Loan As EA.CInterestOnly_Amortization = Loan(Of EA.CInterestOnly_Amortization)()
        Dim a_Schedule As CSchedule = a_Loan.Calc()

        Assert.Equal(12, a_Schedule.Payments)
        ' For interest only, each of the first eleven payments is the 1% interest of 100. The
        ' twelfth also repays the whole 10,000, and the finance charge is 12 × 100 = 1200.
        Assert.All(a_Schedule.m_Result.Take(11), Sub(r) Assert.Equal(100D, r.Payment))
        Assert.Equal(10100D, a_Schedule.m_Result(11).Payment)
        Assert.Equal(0D, a_Schedule.m_Result(11).RemainPrincipal)
        Assert.Equal(1200D, a_Schedule.FinanceCharge)
        Assert.Equal(100D, a_Loan.Regular_Payment)
        Assert.Equal(New Date(2027, 12, 15), a_Schedule.m_Result(11).Date)
    End Sub

    <Fact>
    Public Sub ATermInMonthsOrInPaymentsGivesItsCountAndDatesStepByTheFrequency()
        Dim a_Loan As EA.CInterestOnly_Amortization = Loan(Of EA.CInterestOnly_Amortization)()
        ' DurationType 1 reads NumYearofLoan as months. Five months at 26 payments a year is 5 ×
        ' 26 / 12 ≈ 10.8, which is expected as 11 payments, with dates fourteen days apart.
        a_Loan.DurationType = 1
        a_Loan.NumYearofLoan = 5
        a_Loan.NumPaymentperYear = 26
        Dim a_Schedule As CSchedule = a_Loan.Calc()
        Assert.Equal(11, a_Schedule.Payments)
        Assert.Equal(New Date(2027, 1, 29), a_Schedule.m_Result(1).Date)

        ' DurationType 2 reads NumYearofLoan as the payment count itself. At four a year, the
        ' seventh date is six quarter steps, eighteen months, after the first.
        a_Loan.DurationType = 2
        a_Loan.NumYearofLoan = 7
        a_Loan.NumPaymentperYear = 4
        a_Schedule = a_Loan.Calc()
        Assert.Equal(7, a_Schedule.Payments)
        Assert.Equal(New Date(2028, 7, 15), a_Schedule.m_Result(6).Date)
    End Sub

    <Fact>
    Public Sub ExtraPrincipalWithEveryPaymentOrOnceShortensTheLoanAndSavesInterest()
        Dim a_Loan As EA.CExtraPrincipal_Amortization = Loan(Of EA.CExtraPrincipal_Amortization)()
        a_Loan.ExtraPay = 300D
        Dim a_Schedule As CSchedule = a_Loan.Calc()

        ' The level payment is 10,000 × 0.01 / (1 − 1.01^−12) ≈ 888.488, rounded to 888.49. Adding
        ' 300 to each payment clears the loan in nine payments.
        Assert.Equal(888.49D, a_Loan.MonthlyPay)
        Assert.Equal(1188.49D, a_Loan.TotalPay)
        Assert.Equal(300D, a_Schedule.m_Result(0).AddPrincipalPortion)
        Assert.Equal(9, a_Schedule.Payments)
        Assert.Equal(9, a_Loan.NumofPayments)
        Assert.Equal(0D, a_Schedule.m_Result(8).RemainPrincipal)
        Assert.InRange(a_Loan.InterestSave, 100D, 200D)
        Assert.Equal(a_Schedule.FinanceCharge + 10000D, a_Schedule.TotalofPayment)

        ' ExtraType True pays a single ExtraPrincipal lump with the first payment only, so
        ' TotalPay drops back to the level payment.
        a_Loan.ExtraType = True
        a_Loan.ExtraPrincipal = 3000D
        a_Schedule = a_Loan.Calc()

        Assert.Equal(3000D, a_Schedule.m_Result(0).AddPrincipalPortion)
        Assert.Equal(0D, a_Schedule.m_Result(1).AddPrincipalPortion)
        Assert.Equal(9, a_Schedule.Payments)
        Assert.Equal(888.49D, a_Loan.TotalPay)
        Assert.True(a_Loan.InterestSave > 0)
    End Sub

    <Fact>
    Public Sub VariablePrincipalPaysTheLevelPaymentOrTheKnownOne()
        Dim a_Loan As EA.CVariablePrincipal_Amortization = Loan(Of EA.CVariablePrincipal_Amortization)()
        Dim a_Schedule As CSchedule = a_Loan.Calc()
        Assert.Equal(888.49D, a_Loan.MonthlyPayment)
        Assert.Equal(12, a_Loan.NumofPayments)
        Assert.Equal(0D, a_Schedule.m_Result(11).RemainPrincipal)

        ' KnowType 1 takes MonthlyPayment as given. At 1000 a period the balance runs out in
        ' eleven payments, and the last one is smaller.
        a_Loan.KnowType = 1
        a_Loan.MonthlyPayment = 1000D
        a_Schedule = a_Loan.Calc()
        Assert.Equal(1000D, a_Schedule.m_Result(0).Payment)
        Assert.Equal(11, a_Loan.NumofPayments)
        Assert.True(a_Schedule.FinalPayment < 1000D)
    End Sub

    <Fact>
    Public Sub NoPaymentsAreRefusedWithTheMessagesOfTheOtherLoans()
        For Each a_Loan As CRegular_Amortization In New CRegular_Amortization() {Loan(Of EA.CInterestOnly_Amortization)(), Loan(Of EA.CExtraPrincipal_Amortization)(), Loan(Of EA.CVariablePrincipal_Amortization)()}
            a_Loan.NumYearofLoan = 0
            Dim a_Schedule As CSchedule = Nothing
            ' Every subclass refuses a zero term with the same message, and Calc then yields
            ' Nothing instead of a schedule.
            Assert.Equal({"Number of Payments must bigger than 0"}, CloseBoxes(Sub() a_Schedule = a_Loan.Calc()))
            Assert.Null(a_Schedule)
        Next
        Dim a_Count As EA.CInterestOnly_Amortization = Loan(Of EA.CInterestOnly_Amortization)()
        a_Count.DurationType = 2
        a_Count.NumPaymentperYear = 0
        Assert.Equal({"Number of Payment/year must bigger than 0"}, CloseBoxes(Sub() a_Count.Calc()))
    End Sub

End Class
