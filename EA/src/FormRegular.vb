Imports VelleDex

''' <summary>
''' Start &gt; Regular Amortization: a level-payment loan. A row's rate or payment can be changed
''' and the schedule is worked out again from that row.
''' </summary>
Public Class FormRegular
    Inherits FormSchedule

    Public tmp_Regular_Amortization As New CRegular_Amortization

    Public Sub New()
        MyBase.New("Regular Amortization", 1, False, True)
        AddLoanInputs(True, "Duration of loan (years)")
        ShowInputs()
    End Sub

    Protected Overrides ReadOnly Property Amortization() As CRegular_Amortization
        Get
            Return tmp_Regular_Amortization
        End Get
    End Property

    Protected Overrides Sub ReCalculateFrom(ByVal Row As Integer, ByVal RateChanged As Boolean)
        tmp_Schedule.ReCalculate(Row, RateChanged, Not RateChanged)
    End Sub

End Class
