Imports VelleDex

''' <summary>
''' Start &gt; Bi-weekly: half the monthly level payment every two weeks, against the monthly loan.
''' </summary>
Public Class FormBiWeekly
    Inherits FormSchedule

    Public tmp_BiWeekly_Amortization As New CBiWeekly_Amortization
    Friend cboDaysperYear As ComboBox

    Public Sub New()
        MyBase.New("Bi-weekly", 7, False, False)
        ' Only years are offered as a duration.
        AddLoanInputs(False, "Duration of loan (years)")
        ' DaysperYear keeps the selected index, not a day count: 0 is the 360-day basis and 1 is
        ' the 365-day basis.
        cboDaysperYear = AddList("Interest based on", "360 days a year", "365 days a year")
        ShowInputs()
    End Sub

    Protected Overrides ReadOnly Property Amortization() As CRegular_Amortization
        Get
            Return tmp_BiWeekly_Amortization
        End Get
    End Property

    Protected Overrides Sub ReadInputs()
        MyBase.ReadInputs()
        tmp_BiWeekly_Amortization.DaysperYear = cboDaysperYear.SelectedIndex
    End Sub

    Protected Overrides Sub ShowInputs()
        MyBase.ShowInputs()
        cboDaysperYear.SelectedIndex = tmp_BiWeekly_Amortization.DaysperYear
    End Sub

    ''' <summary>
    ''' The monthly level payment of the same loan comes first; the bi-weekly payment is half of it.
    ''' </summary>
    Protected Overrides Function CalcSchedule() As CSchedule
        Dim a_Loan As CBiWeekly_Amortization = tmp_BiWeekly_Amortization
        ' A separate monthly loan is built from the same amount, rate and charges, so the
        ' bi-weekly payment can be derived from its monthly payment.
        Dim a_Monthly As New CRegular_Amortization
        a_Monthly.PrincipalAmount = a_Loan.PrincipalAmount
        a_Monthly.AnnualInterestRate = a_Loan.AnnualInterestRate
        a_Monthly.PrepaidInterest = a_Loan.PrepaidInterest
        a_Monthly.AdditionLoanCharges = a_Loan.AdditionLoanCharges
        a_Monthly.NumPaymentperYear = 12
        a_Monthly.NumYearofLoan = a_Loan.NumYearofLoan
        ' If the monthly loan cannot be worked out, no schedule is returned and the bi-weekly loan
        ' is left as it was.
        If a_Monthly.Calc() Is Nothing Then Return Nothing
        a_Loan.NumPaymentperYear = 12
        ' Both amounts are rounded to cents; for example, a monthly payment of 1,234.56 gives a
        ' bi-weekly payment of 617.28.
        a_Loan.MonthlyPay = Math.Round(a_Monthly.Regular_Payment, 2)
        a_Loan.Regular_Payment = Math.Round(a_Loan.MonthlyPay / 2, 2)
        ' The bi-weekly loan's own Calc builds the schedule using the halved payment set just
        ' above.
        Return a_Loan.Calc()
    End Function

    Protected Overrides Function MoreTotals() As String
        ' MonthlyPay is set only by CalcSchedule, so it shows the value from the last calculation.
        Return "Monthly payment: " & Money(tmp_BiWeekly_Amortization.MonthlyPay) & "    Interest saved: " & Money(tmp_BiWeekly_Amortization.InterestSave)
    End Function

    Protected Overrides Sub FillReport(ByVal Report As FormReport)
        ' The report's duration-type field receives the 360/365 index, not a unit of duration.
        Report.m_DurationType = tmp_BiWeekly_Amortization.DaysperYear
        Report.m_Duration = tmp_Schedule.LoanofYear.ToString
    End Sub

End Class
