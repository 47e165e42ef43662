Imports VelleDex

''' <summary>
''' Start &gt; Balloon Payment: level payments, worked out or given, until the payment that carries
''' the balloon, the balance then left.
''' </summary>
Public Class FormBalloon
    Inherits FormSchedule

    Public tmp_Balloon_Amortization As New CBalloon_Amortization
    Friend cboKnowType As ComboBox
    Friend txtAmountofPayment As TextBox
    Friend txtBalloonPayments As TextBox

    Public Sub New()
        ' Units are offered as Years, Months and Weeks, and ReadInputs treats duration type 0 as a
        ' term counted in years.
        MyBase.New("Balloon Payment", 3, False, False)
        AddLoanInputs(True, "Duration of loan", "Years", "Months", "Weeks")
        ' Item order matters: ReadInputs stores the selected index as KnowType, so 0 means the
        ' payment is worked out and 1 means it is given.
        cboKnowType = AddList("Payment", "Work it out", "Is known")
        txtAmountofPayment = AddBox("Known payment", MoneyMask)
        txtBalloonPayments = AddBox("Balloon with payment number", CountMask)
        ' ShowInputs writes into the controls assigned above, so it must run only after all of
        ' them exist.
        ShowInputs()
    End Sub

    Protected Overrides ReadOnly Property Amortization() As CRegular_Amortization
        Get
            ' Returns the same object that ReadInputs and ShowInputs fill, so the inputs and the
            ' calculation share one loan.
            Return tmp_Balloon_Amortization
        End Get
    End Property

    ''' <summary>
    ''' MaxPayments is the number of payments in the term; a balloon outside it comes with the last.
    ''' </summary>
    Protected Overrides Sub ReadInputs()
        ' The common loan inputs are read first; the term below is worked out from fields of this
        ' same object.
        MyBase.ReadInputs()
        Dim a_Loan As CBalloon_Amortization = tmp_Balloon_Amortization
        a_Loan.DurationType = cboDurationType.SelectedIndex
        a_Loan.KnowType = cboKnowType.SelectedIndex
        a_Loan.AmountofPayment = BoxValue(txtAmountofPayment)
        ' BoxCount turns a negative entry into 0, which the range check below then replaces.
        a_Loan.BalloonPayments = CInt(BoxCount(txtBalloonPayments))
        If a_Loan.DurationType = 0 Then
            ' For example, 12 payments a year over 5 years gives 60 payments.
            a_Loan.MaxPayments = a_Loan.NumPaymentperYear * a_Loan.NumYearofLoan
        Else
            a_Loan.MaxPayments = a_Loan.GetPayments()
        End If
        ' With 60 payments in the term, a balloon number of 0 or 75 becomes 60, so the balloon
        ' comes with the last payment.
        If a_Loan.BalloonPayments < 1 Or a_Loan.BalloonPayments > a_Loan.MaxPayments Then
            a_Loan.BalloonPayments = CInt(a_Loan.MaxPayments)
        End If
    End Sub

    Protected Overrides Sub ShowInputs()
        MyBase.ShowInputs()
        ' The base inputs are shown first; the duration type and the balloon fields are then set
        ' from the stored loan.
        cboDurationType.SelectedIndex = tmp_Balloon_Amortization.DurationType
        cboKnowType.SelectedIndex = tmp_Balloon_Amortization.KnowType
        SetBox(txtAmountofPayment, tmp_Balloon_Amortization.AmountofPayment)
        SetBox(txtBalloonPayments, tmp_Balloon_Amortization.BalloonPayments)
    End Sub

    Protected Overrides Function MoreTotals() As String
        Return "Balloon payment: " & Money(tmp_Balloon_Amortization.BalloonPayment) & "    Payments in the term: " & tmp_Balloon_Amortization.MaxPayments
    End Function

End Class
