Imports VelleDex

''' <summary>
''' A loan whose payments may differ from row to row. It starts with one payment for every row:
''' the level payment (KnowType 0) or the given MonthlyPayment (KnowType 1).
''' </summary>
Public Class CVariablePrincipal_Amortization
    Inherits CRegular_Amortization

    Private m_AddPrincipalPayment As Integer
    Private m_DurationType As Integer
    Private m_InterestSave As Decimal
    Private m_KnowType As Integer
    Private m_MonthlyPayment As Decimal
    Private m_NumofPayments As Integer

    ''' <summary>How many rows pay other than MonthlyPayment.</summary>
    Public Property AddPrincipalPayment() As Integer
        Get
            Return m_AddPrincipalPayment
        End Get
        Set(ByVal Value As Integer)
            m_AddPrincipalPayment = Value
        End Set
    End Property

    ''' <summary>The term is in years (0), months (1) or payments (2).</summary>
    Public Property DurationType() As Integer
        Get
            Return m_DurationType
        End Get
        Set(ByVal Value As Integer)
            m_DurationType = Value
        End Set
    End Property

    ''' <summary>Finance charge of the schedule as calculated, less that of the changed one.</summary>
    Public Property InterestSave() As Decimal
        Get
            Return m_InterestSave
        End Get
        Set(ByVal Value As Decimal)
            m_InterestSave = Value
        End Set
    End Property

    Public Property KnowType() As Integer
        Get
            Return m_KnowType
        End Get
        Set(ByVal Value As Integer)
            m_KnowType = Value
        End Set
    End Property

    Public Property MonthlyPayment() As Decimal
        Get
            Return m_MonthlyPayment
        End Get
        Set(ByVal Value As Decimal)
            m_MonthlyPayment = Value
        End Set
    End Property

    Public Property NumofPayments() As Integer
        Get
            Return m_NumofPayments
        End Get
        Set(ByVal Value As Integer)
            m_NumofPayments = Value
        End Set
    End Property

    Public Overrides Function Calc() As CSchedule
        Dim a_Payments As Integer = PaymentCount(Me, DurationType)
        Dim a_Result As CSchedule = NewSchedule(Me, a_Payments, DurationType)
        If a_Result Is Nothing Then Return Nothing
        If KnowType = 0 Then
            MonthlyPayment = Math.Round(CalcP(a_Payments, CDbl(AnnualInterestRate) / NumPaymentperYear, a_Result.m_Result(0).Principal), 2)
        End If
        For i As Integer = 0 To a_Payments - 1
            a_Result.m_Result(i).Payment = MonthlyPayment
        Next
        a_Result.ReCalculate1(0, False, False)
        NumofPayments = a_Result.Payments
        AddPrincipalPayment = 0
        InterestSave = 0
        Regular_Payment = MonthlyPayment
        a_Result.RegularPayment = MonthlyPayment
        Return a_Result
    End Function

End Class
