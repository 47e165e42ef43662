Imports VelleDex

''' <summary>
''' What the interest-only, extra principal and variable principal loans share: the number of
''' payments in a term, the payment dates and the schedule's header.
''' </summary>
Friend Module LoanTerms

    ''' <summary>
    ''' Payments in the term, as CQuick_Amortization counts them: DurationType 0 is years times
    ''' payments per year, 1 is months (a part payment counting as one), 2 is a count of payments.
    ''' </summary>
    Friend Function PaymentCount(ByVal Loan As CRegular_Amortization, ByVal DurationType As Integer) As Integer
        Select Case DurationType
            Case 0
                Return CInt(Loan.NumPaymentperYear * Loan.NumYearofLoan)
            Case 1
                Return CInt((Loan.NumPaymentperYear * Loan.NumYearofLoan + 11UI) \ 12UI)
            Case 2
                Return CInt(Loan.NumYearofLoan)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' The date of payment i, stepped from the first payment by the payment frequency as
    ''' CBalloon_Amortization.Calc steps it; other frequencies add 365 / n days to the previous date.
    ''' </summary>
    Friend Function PaymentDate(ByVal Schedule As CSchedule, ByVal i As Integer, ByVal PerYear As UInteger) As Date
        Dim a_First As Date = Schedule.m_Result(0).Date
        If i = 0 Then Return a_First
        Select Case PerYear
            Case 1UI
                Return a_First.AddYears(i)
            Case 2UI, 3UI, 4UI, 6UI, 12UI
                Return a_First.AddMonths(CInt(12UI \ PerYear) * i)
            Case 52UI
                Return a_First.AddDays(7 * i)
        End Select
        Return Schedule.m_Result(i - 1).Date.AddDays(CInt(365UI \ PerYear))
    End Function

    ''' <summary>
    ''' A schedule of Payments rows with its header, dates and rates filled as the other loans fill
    ''' them, row 0 holding the amount financed. With no payments, or none a year, the message the
    ''' other loans show is shown and Nothing returned.
    ''' </summary>
    Friend Function NewSchedule(ByVal Loan As CRegular_Amortization, ByVal Payments As Integer, ByVal DurationType As Integer) As CSchedule
        If Payments <= 0 Then
            MessageBox.Show("Number of Payments must bigger than 0", "Error")
            Return Nothing
        End If
        If Loan.NumPaymentperYear = 0 Then
            MessageBox.Show("Number of Payment/year must bigger than 0", "Error")
            Return Nothing
        End If
        Dim a_Result As New CSchedule(CUInt(Payments))
        a_Result.Duration = Loan.NumYearofLoan
        a_Result.DurationType = DurationType
        a_Result.FinalPayment = -1
        a_Result.FinanceCharge = -1
        a_Result.InterestRate = Loan.AnnualInterestRate
        a_Result.NumPaymentPerYear = Loan.NumPaymentperYear
        a_Result.PrincipalAmount = Loan.PrincipalAmount
        a_Result.Payments = Payments
        a_Result.PrepaidInterest = Loan.PrepaidInterest
        a_Result.AdditionLoanCharges = Loan.AdditionLoanCharges
        a_Result.LoanofYear = CInt(Loan.NumYearofLoan)
        a_Result.m_Result(0).Date = Loan.DateFirstPayment
        a_Result.m_Result(0).Principal = Loan.PrincipalAmount - Loan.AdditionLoanCharges - Loan.PrepaidInterest
        For i As Integer = 0 To Payments - 1
            a_Result.m_Result(i).Date = PaymentDate(a_Result, i, Loan.NumPaymentperYear)
            a_Result.m_Result(i).InterestRate = Loan.AnnualInterestRate
        Next
        Return a_Result
    End Function

End Module
