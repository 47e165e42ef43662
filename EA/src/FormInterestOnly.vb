Imports VelleDex

''' <summary>
''' Start &gt; Interest Only Loan: each payment is the period's interest; the last repays the
''' principal. A row's rate or payment can be changed and the schedule is worked out again.
''' </summary>
Public Class FormInterestOnly
    Inherits FormSchedule

    Public tmp_InterestOnly_Amortization As New CInterestOnly_Amortization

    Public Sub New()
        MyBase.New("Interest Only Loan", 5, False, True)
        AddLoanInputs(True, "Duration of loan", "Years", "Months", "Payments")
        ShowInputs()
    End Sub

    Protected Overrides ReadOnly Property Amortization() As CRegular_Amortization
        Get
            Return tmp_InterestOnly_Amortization
        End Get
    End Property

    Protected Overrides Sub ReadInputs()
        MyBase.ReadInputs()
        tmp_InterestOnly_Amortization.DurationType = cboDurationType.SelectedIndex
    End Sub

    Protected Overrides Sub ShowInputs()
        MyBase.ShowInputs()
        cboDurationType.SelectedIndex = tmp_InterestOnly_Amortization.DurationType
    End Sub

    Protected Overrides Sub ReCalculateFrom(ByVal Row As Integer, ByVal RateChanged As Boolean)
        tmp_Schedule.ReCalculateInterest(Row, RateChanged, Not RateChanged, tmp_Schedule.m_Result.Length)
    End Sub

End Class
