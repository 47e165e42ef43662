Imports VelleDex

''' <summary>
''' Start &gt; Extra Principal Payment Loan: a level-payment loan with extra principal paid with
''' every payment or once, with the first.
''' </summary>
Public Class FormExtraPrincipalPayment
    Inherits FormSchedule

    Public tmp_ExtraPrincipal_Amortization As New CExtraPrincipal_Amortization
    Friend cboExtraType As ComboBox
    Friend txtExtraPay As TextBox
    Friend txtExtraPrincipal As TextBox

    Public Sub New()
        MyBase.New("Extra Principal Payment Loan", 11, True, False)
        ' The third unit here is Payments, where the balloon form offers Weeks.
        AddLoanInputs(True, "Duration of loan", "Years", "Months", "Payments")
        ' Item order matters: index 1 maps to ExtraType True (once, with the first payment) and
        ' index 0 maps to False.
        cboExtraType = AddList("Extra principal paid", "With every payment", "Once, with the first")
        txtExtraPay = AddBox("Extra with every payment", MoneyMask)
        txtExtraPrincipal = AddBox("Extra once", MoneyMask)
        ShowInputs()
    End Sub

    Protected Overrides ReadOnly Property Amortization() As CRegular_Amortization
        Get
            Return tmp_ExtraPrincipal_Amortization
        End Get
    End Property

    Protected Overrides Sub ReadInputs()
        MyBase.ReadInputs()
        tmp_ExtraPrincipal_Amortization.DurationType = cboDurationType.SelectedIndex
        ' The comparison gives the Boolean stored in ExtraType: True only when the second item is
        ' selected.
        tmp_ExtraPrincipal_Amortization.ExtraType = cboExtraType.SelectedIndex = 1
        ' Both amounts are read whichever kind is selected; ExtraType decides which one counts.
        tmp_ExtraPrincipal_Amortization.ExtraPay = BoxValue(txtExtraPay)
        tmp_ExtraPrincipal_Amortization.ExtraPrincipal = BoxValue(txtExtraPrincipal)
    End Sub

    Protected Overrides Sub ShowInputs()
        MyBase.ShowInputs()
        cboDurationType.SelectedIndex = tmp_ExtraPrincipal_Amortization.DurationType
        ' This is the reverse of the mapping in ReadInputs: True selects item 1 and False selects
        ' item 0.
        cboExtraType.SelectedIndex = If(tmp_ExtraPrincipal_Amortization.ExtraType, 1, 0)
        SetBox(txtExtraPay, tmp_ExtraPrincipal_Amortization.ExtraPay)
        SetBox(txtExtraPrincipal, tmp_ExtraPrincipal_Amortization.ExtraPrincipal)
    End Sub

    Protected Overrides Function MoreTotals() As String
        Return "Total periodical payment: " & Money(tmp_ExtraPrincipal_Amortization.TotalPay) & "    Interest saved: " &
            Money(tmp_ExtraPrincipal_Amortization.InterestSave) & "    Payments saved: " & PaymentsSaved()
    End Function

    Protected Overrides Sub FillReport(ByVal Report As FormReport)
        ' The report shows only the amount that applies; for example, with ExtraType True, an
        ' ExtraPrincipal of 5,000 and an ExtraPay of 100, it shows 5,000.
        Report.m_Extrapay = Money(If(tmp_ExtraPrincipal_Amortization.ExtraType, tmp_ExtraPrincipal_Amortization.ExtraPrincipal, tmp_ExtraPrincipal_Amortization.ExtraPay))
        Report.m_totalpay = Money(tmp_ExtraPrincipal_Amortization.TotalPay)
        Report.m_InterestSave = Money(tmp_ExtraPrincipal_Amortization.InterestSave)
        Report.m_TimeSave = PaymentsSaved().ToString
    End Sub

End Class
