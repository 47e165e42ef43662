Imports VelleDex

''' <summary>
''' Start &gt; Variable Principal Payment Loan: one payment, worked out or given, for every row;
''' a row's payment or rate can then be changed, and what that saves is shown.
''' </summary>
Public Class FormVariablePrincipalPayment
    Inherits FormSchedule

    Public tmp_VariablePrincipal_Amortization As New CVariablePrincipal_Amortization
    Friend cboKnowType As ComboBox
    Friend txtMonthlyPayment As TextBox

    Public Sub New()
        MyBase.New("Variable Principal Payment Loan", 9, False, True)
        AddLoanInputs(True, "Duration of loan", "Years", "Months", "Payments")
        cboKnowType = AddList("Payment", "Work it out", "Is known")
        txtMonthlyPayment = AddBox("Known payment", MoneyMask)
        ShowInputs()
    End Sub

    Protected Overrides ReadOnly Property Amortization() As CRegular_Amortization
        Get
            Return tmp_VariablePrincipal_Amortization
        End Get
    End Property

    Protected Overrides Sub ReadInputs()
        MyBase.ReadInputs()
        tmp_VariablePrincipal_Amortization.DurationType = cboDurationType.SelectedIndex
        tmp_VariablePrincipal_Amortization.KnowType = cboKnowType.SelectedIndex
        tmp_VariablePrincipal_Amortization.MonthlyPayment = BoxValue(txtMonthlyPayment)
    End Sub

    Protected Overrides Sub ShowInputs()
        MyBase.ShowInputs()
        cboDurationType.SelectedIndex = tmp_VariablePrincipal_Amortization.DurationType
        cboKnowType.SelectedIndex = tmp_VariablePrincipal_Amortization.KnowType
        SetBox(txtMonthlyPayment, tmp_VariablePrincipal_Amortization.MonthlyPayment)
    End Sub

    ''' <summary>
    ''' Only the changed row takes the new payment; the last row, which repays what is left, is no
    ''' additional payment. The interest saved is against the schedule as
    ''' calculated, whose finance charge is today's plus what was saved so far.
    ''' </summary>
    Protected Overrides Sub ReCalculateFrom(ByVal Row As Integer, ByVal RateChanged As Boolean)
        Dim a_Loan As CVariablePrincipal_Amortization = tmp_VariablePrincipal_Amortization
        Dim a_Unchanged As Decimal = tmp_Schedule.FinanceCharge + a_Loan.InterestSave
        tmp_Schedule.ReCalculate1(Row, RateChanged, False)
        a_Loan.NumofPayments = tmp_Schedule.Payments
        a_Loan.AddPrincipalPayment = 0
        For i As Integer = 0 To tmp_Schedule.Payments - 2
            If tmp_Schedule.m_Result(i).Payment <> a_Loan.MonthlyPayment Then a_Loan.AddPrincipalPayment += 1
        Next
        a_Loan.InterestSave = a_Unchanged - tmp_Schedule.FinanceCharge
    End Sub

    Protected Overrides Function MoreTotals() As String
        Return "Additional payments: " & tmp_VariablePrincipal_Amortization.AddPrincipalPayment & "    Interest saved: " &
            Money(tmp_VariablePrincipal_Amortization.InterestSave) & "    Payments saved: " & PaymentsSaved()
    End Function

    Protected Overrides Sub FillReport(ByVal Report As FormReport)
        Report.m_AddPayment = tmp_VariablePrincipal_Amortization.AddPrincipalPayment.ToString
        Report.m_InterestSave = Money(tmp_VariablePrincipal_Amortization.InterestSave)
        Report.m_TimeSave = PaymentsSaved().ToString
    End Sub

End Class
