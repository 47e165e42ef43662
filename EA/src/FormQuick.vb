Imports VelleDex

''' <summary>
''' Start &gt; Quick Calculation: solves the principal, rate, term or payment of a loan from the
''' other three, with no schedule. Its m_ fields always hold what its boxes show: Form1 saves and
''' loads them, and the boxes show them whenever the dialog opens.
''' </summary>
Public Class FormQuick
    Inherits FormInputs

    Public tmp_Quick_Amortization As New CQuick_Amortization
    Public m_NumberPaymentperYear As Integer = 12
    Public m_Unknow As Integer = 3
    Public m_DurationType As Integer
    Public m_Duration As Integer
    Public m_Principal As Decimal
    Public m_PrePaidInterest As Decimal
    Public m_AdditionalCharge As Decimal
    Public m_Rate As Decimal
    Public m_Payment As Decimal

    ''' <summary>
    ''' Field initialisers like these run after MyBase.New returns, so each AddBox and AddList call
    ''' places its control after the base form is built and in this order.
    ''' </summary>
    Friend cboUnknown As ComboBox = AddList("Solve for", "Principal amount", "Annual interest rate", "Duration of loan", "Payment")
    Friend txtPaymentsPerYear As TextBox = AddBox("Payments per year", CountMask)
    Friend txtPrincipal As TextBox = AddBox("Principal amount", MoneyMask)
    Friend txtPrepaid As TextBox = AddBox("Prepaid interest", MoneyMask)
    Friend txtCharges As TextBox = AddBox("Additional loan charges", MoneyMask)
    Friend txtRate As TextBox = AddBox("Annual interest rate", RateMask)
    Friend txtTerm As TextBox = AddBox("Duration of loan", CountMask)
    Friend cboDurationType As ComboBox = AddList("Duration in", "Years", "Months", "Payments")
    Friend txtPayment As TextBox = AddBox("Payment", MoneyMask)
    Friend WithEvents btnPreview As New Button
    Private m_Showing As Boolean = False

    Public Sub New()
        MyBase.New("Quick Calculation", 345, 300)
        btnPreview.SetBounds(255, 265, 75, 23)
        btnPreview.Text = "Pre&view"
        btnPreview.TabIndex = 103
        Controls.Add(btnPreview)
        ' Every box and both lists feed Input_Changed, so any edit copies all the boxes back into
        ' the m_ fields, not just the one that changed.
        For Each a_Box As TextBox In New TextBox() {txtPaymentsPerYear, txtPrincipal, txtPrepaid, txtCharges, txtRate, txtTerm, txtPayment}
            AddHandler a_Box.TextChanged, AddressOf Input_Changed
        Next
        AddHandler cboUnknown.SelectedIndexChanged, AddressOf Input_Changed
        AddHandler cboDurationType.SelectedIndexChanged, AddressOf Input_Changed
        ShowFields()
    End Sub

    ''' <summary>The boxes show the m_ fields each time the dialog opens.</summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        ' Showing on each open lets values put into the m_ fields while the dialog was hidden,
        ' such as by Form1 loading a file, appear in the boxes.
        If Visible Then ShowFields()
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub ShowFields()
        ' SetBox and SelectedIndex raise Input_Changed; without this flag, setting
        ' txtPaymentsPerYear would read the still-old principal box back over m_Principal before
        ' its own turn.
        m_Showing = True
        cboUnknown.SelectedIndex = m_Unknow
        SetBox(txtPaymentsPerYear, m_NumberPaymentperYear)
        SetBox(txtPrincipal, m_Principal)
        SetBox(txtPrepaid, m_PrePaidInterest)
        SetBox(txtCharges, m_AdditionalCharge)
        SetBox(txtRate, m_Rate)
        SetBox(txtTerm, m_Duration)
        cboDurationType.SelectedIndex = m_DurationType
        SetBox(txtPayment, m_Payment)
        m_Showing = False
        ' This runs after m_Showing is cleared, so the read-only boxes always follow the m_Unknow
        ' just shown.
        ShowUnknown()
    End Sub

    Private Sub Input_Changed(ByVal sender As Object, ByVal e As EventArgs)
        If m_Showing Then Exit Sub
        ' m_Unknow is the cboUnknown index: 0 principal, 1 rate, 2 duration, 3 payment. The same
        ' order is used by ShowUnknown's box array and by Calculate's Select Case.
        m_Unknow = cboUnknown.SelectedIndex
        m_NumberPaymentperYear = CInt(BoxCount(txtPaymentsPerYear))
        m_Principal = BoxValue(txtPrincipal)
        m_PrePaidInterest = BoxValue(txtPrepaid)
        m_AdditionalCharge = BoxValue(txtCharges)
        m_Rate = BoxValue(txtRate)
        m_Duration = CInt(BoxCount(txtTerm))
        m_DurationType = cboDurationType.SelectedIndex
        m_Payment = BoxValue(txtPayment)
        ShowUnknown()
    End Sub

    ''' <summary>The unknown's box takes no input: it shows the answer.</summary>
    Private Sub ShowUnknown()
        Dim a_Boxes() As TextBox = {txtPrincipal, txtRate, txtTerm, txtPayment}
        For i As Integer = 0 To a_Boxes.Length - 1
            ' For example, m_Unknow 2 makes only txtTerm read-only. Solving for duration also
            ' disables the unit list, because Calculate takes DurationType back from the loan.
            a_Boxes(i).ReadOnly = i = m_Unknow
        Next
        cboDurationType.Enabled = m_Unknow <> 2
    End Sub

    Protected Overrides Sub Calculate()
        ' This guard runs before anything is put into the loan, so a zero leaves the loan and the
        ' fields as they were.
        If m_NumberPaymentperYear = 0 Then
            MessageBox.Show("Number of Payment/year must bigger than 0", "Error")
            Exit Sub
        End If
        Dim a_Loan As CQuick_Amortization = tmp_Quick_Amortization
        a_Loan.NumPaymentperYear = CUInt(m_NumberPaymentperYear)
        a_Loan.PrincipalAmount = m_Principal
        a_Loan.PrepaidInterest = m_PrePaidInterest
        a_Loan.AdditionLoanCharges = m_AdditionalCharge
        a_Loan.AnnualInterestRate = m_Rate
        a_Loan.DurationType = m_DurationType
        a_Loan.NumYearofLoan = CUInt(m_Duration)
        a_Loan.Regular_Payment = m_Payment
        a_Loan.Unknown = m_Unknow
        PutCompany(a_Loan)
        ' Only the solved field is copied back below. The other three keep what the user typed,
        ' even if CalcQ changed them in the loan.
        a_Loan.CalcQ(m_Unknow)
        Select Case m_Unknow
            Case 0
                m_Principal = a_Loan.PrincipalAmount
            Case 1
                m_Rate = a_Loan.AnnualInterestRate
            Case 2
                m_DurationType = a_Loan.DurationType
                m_Duration = CInt(a_Loan.NumYearofLoan)
            Case 3
                m_Payment = a_Loan.Regular_Payment
        End Select
        ' ShowFields puts the answer in its box under m_Showing, so the answer is not read back
        ' through Input_Changed.
        ShowFields()
        Changed = True
        m_Modify = True
    End Sub

    Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPreview.Click
        ' Layout 15 takes its figures from the m_ fields, so it shows the boxes even before any
        ' Calculate. The company fields come from the loan, which is filled by PutCompany in
        ' Calculate.
        Using a_Report As New FormReport
            a_Report.m_ReportN = 15
            a_Report.m_Company = tmp_Quick_Amortization.Company
            a_Report.m_PrepareBy = tmp_Quick_Amortization.PrepareBy
            a_Report.m_Borrower = tmp_Quick_Amortization.Borrower
            a_Report.m_Comment = tmp_Quick_Amortization.Comment
            a_Report.m_Principal = m_Principal.ToString(MoneyMask)
            a_Report.m_Interest = m_Rate.ToString(RateMask)
            a_Report.m_PaymentsperYear = m_NumberPaymentperYear.ToString
            a_Report.m_Regular = m_Payment.ToString(MoneyMask)
            a_Report.m_Duration = m_Duration.ToString
            a_Report.m_DurationType = m_DurationType
            a_Report.ShowDialog()
        End Using
    End Sub

End Class
