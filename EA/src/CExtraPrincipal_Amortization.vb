Imports VelleDex

''' <summary>
''' A level-payment loan with extra principal: ExtraPay with every instalment (ExtraType False) or
''' ExtraPrincipal once, with the first (ExtraType True). The rows stop when the balance is paid.
''' </summary>
Public Class CExtraPrincipal_Amortization
    Inherits CRegular_Amortization

    Private m_DurationType As Integer
    Private m_ExtraPay As Decimal
    Private m_ExtraPrincipal As Decimal
    Private m_ExtraType As Boolean
    Private m_InterestSave As Decimal
    Private m_MonthlyPay As Decimal
    Private m_NumofPayments As Integer
    Private m_TotalPay As Decimal

    ''' <summary>The term is in years (0), months (1) or payments (2).</summary>
    Public Property DurationType() As Integer
        Get
            Return m_DurationType
        End Get
        Set(ByVal Value As Integer)
            m_DurationType = Value
        End Set
    End Property

    Public Property ExtraPay() As Decimal
        Get
            Return m_ExtraPay
        End Get
        Set(ByVal Value As Decimal)
            m_ExtraPay = Value
        End Set
    End Property

    Public Property ExtraPrincipal() As Decimal
        Get
            Return m_ExtraPrincipal
        End Get
        Set(ByVal Value As Decimal)
            m_ExtraPrincipal = Value
        End Set
    End Property

    Public Property ExtraType() As Boolean
        Get
            Return m_ExtraType
        End Get
        Set(ByVal Value As Boolean)
            m_ExtraType = Value
        End Set
    End Property

    ''' <summary>Finance charge of the same loan without the extra, less this one's.</summary>
    Public Property InterestSave() As Decimal
        Get
            Return m_InterestSave
        End Get
        Set(ByVal Value As Decimal)
            m_InterestSave = Value
        End Set
    End Property

    ''' <summary>The level payment over the whole term.</summary>
    Public Property MonthlyPay() As Decimal
        Get
            Return m_MonthlyPay
        End Get
        Set(ByVal Value As Decimal)
            m_MonthlyPay = Value
        End Set
    End Property

    ''' <summary>
    ''' Calc sets this to the number of rows actually filled, which an extra can make fewer than the
    ''' term's payment count.
    ''' </summary>
    Public Property NumofPayments() As Integer
        Get
            Return m_NumofPayments
        End Get
        Set(ByVal Value As Integer)
            m_NumofPayments = Value
        End Set
    End Property

    ''' <summary>The level payment with the extra paid each period.</summary>
    Public Property TotalPay() As Decimal
        Get
            Return m_TotalPay
        End Get
        Set(ByVal Value As Decimal)
            m_TotalPay = Value
        End Set
    End Property

    Public Overrides Function Calc() As CSchedule
        Dim a_Payments As Integer = PaymentCount(Me, DurationType)
        Dim a_Result As CSchedule = NewSchedule(Me, a_Payments, DurationType)
        ' When no schedule comes back, Calc returns Nothing before any property of this object is
        ' changed.
        If a_Result Is Nothing Then Return Nothing
        ' Periodic rate: for example 0.06 with 12 payments a year gives 0.005.
        Dim a_Rate As Double = CDbl(AnnualInterestRate) / NumPaymentperYear
        ' Rounded to cents before either fill, since FillRows reads MonthlyPay and both schedules
        ' must pay the same level amount.
        MonthlyPay = Math.Round(CalcP(a_Payments, a_Rate, a_Result.m_Result(0).Principal), 2)
        ' A second schedule filled without the extra is the baseline whose finance charge gives
        ' InterestSave.
        Dim a_Plain As CSchedule = NewSchedule(Me, a_Payments, DurationType)
        FillRows(a_Plain, a_Rate, False)
        FillRows(a_Result, a_Rate, True)
        NumofPayments = a_Result.Payments
        InterestSave = a_Plain.FinanceCharge - a_Result.FinanceCharge
        ' With the one-time extra TotalPay equals MonthlyPay; otherwise, say, 599.55 plus an
        ' ExtraPay of 100 gives 699.55.
        TotalPay = MonthlyPay + If(ExtraType, 0D, ExtraPay)
        a_Result.ExtraPay = ExtraPay
        a_Result.TotalPay = TotalPay
        Regular_Payment = MonthlyPay
        a_Result.RegularPayment = MonthlyPay
        Return a_Result
    End Function

    ''' <summary>
    ''' Each row pays MonthlyPay and, WithExtra, the extra into AddPrincipalPortion, both off the
    ''' balance, until it is paid; the last row repays what is left.
    ''' </summary>
    Private Sub FillRows(ByVal Schedule As CSchedule, ByVal Rate As Double, ByVal WithExtra As Boolean)
        Dim a_Balance As Decimal = Schedule.m_Result(0).Principal
        Dim a_Rows As Integer = 0
        ' Totals start at zero because the loop only adds to them.
        Schedule.FinanceCharge = 0
        Schedule.TotalofPayment = 0
        ' Ends once the balance is paid or every row of the array is used.
        Do While a_Balance > 0 And a_Rows < Schedule.m_Result.Length
            Dim a_Row As CScheduleItem = Schedule.m_Result(a_Rows)
            a_Rows += 1
            a_Row.Principal = a_Balance
            ' Interest is on the opening balance, computed in Double and rounded to cents: 100000
            ' at 0.005 gives 500.00.
            a_Row.Interest = Math.Round(CDec(CDbl(a_Balance) * Rate), 2)
            a_Row.InterestPortion = a_Row.Interest
            a_Row.Payment = MonthlyPay
            a_Row.PrincipalPortion = MonthlyPay - a_Row.Interest
            a_Row.AddPrincipalPortion = 0
            ' a_Rows was already incremented, so a value of 1 marks the first row.
            If WithExtra Then a_Row.AddPrincipalPortion = If(ExtraType, If(a_Rows = 1, ExtraPrincipal, 0D), ExtraPay)
            ' When the regular principal clears the balance, or this is the array's last row, the
            ' row repays everything left with no extra, so the last slot may pay more than
            ' MonthlyPay.
            If a_Row.PrincipalPortion >= a_Balance Or a_Rows = Schedule.m_Result.Length Then
                a_Row.PrincipalPortion = a_Balance
                a_Row.AddPrincipalPortion = 0
                a_Row.Payment = a_Balance + a_Row.Interest
            ElseIf a_Row.PrincipalPortion + a_Row.AddPrincipalPortion >= a_Balance Then
                a_Row.AddPrincipalPortion = a_Balance - a_Row.PrincipalPortion
            End If
            ' After either branch above this reaches exactly zero, which ends the loop.
            a_Balance -= a_Row.PrincipalPortion + a_Row.AddPrincipalPortion
            a_Row.RemainPrincipal = a_Balance
            a_Row.RemainInterest = 0
            Schedule.FinanceCharge += a_Row.Interest
            ' Payment does not include the extra, so both are added.
            Schedule.TotalofPayment += a_Row.Payment + a_Row.AddPrincipalPortion
            ' Overwritten on every row, so the last row's total remains.
            Schedule.FinalPayment = a_Row.Payment + a_Row.AddPrincipalPortion
        Loop
        Schedule.Payments = a_Rows
    End Sub

End Class
