Imports VelleDex

''' <summary>
''' An interest-only loan: each instalment pays the period's interest, and the last one also
''' repays the principal.
''' </summary>
Public Class CInterestOnly_Amortization
    Inherits CRegular_Amortization

    Private m_DurationType As Integer

    ''' <summary>The term is in years (0), months (1) or payments (2).</summary>
    Public Property DurationType() As Integer
        Get
            Return m_DurationType
        End Get
        Set(ByVal Value As Integer)
            m_DurationType = Value
        End Set
    End Property

    Public Overrides Function Calc() As CSchedule
        Dim a_Payments As Integer = PaymentCount(Me, DurationType)
        Dim a_Result As CSchedule = NewSchedule(Me, a_Payments, DurationType)
        If a_Result Is Nothing Then Return Nothing
        a_Result.ReCalculateInterest(0, True, False, a_Payments)
        Regular_Payment = a_Result.m_Result(0).Payment
        a_Result.RegularPayment = Regular_Payment
        Return a_Result
    End Function

End Class
