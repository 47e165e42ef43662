Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

Public Class QuickTests

    ''' <summary>
    ''' Selects which of principal, rate, term or payment (index 0 to 3) to solve for, then
    ''' calculates it from the other three boxes.
    ''' </summary>
    Private Shared Function Solve(ByVal Form As EA.FormQuick, ByVal Unknown As Integer) As EA.FormQuick
        Form.cboUnknown.SelectedIndex = Unknown
        Click(Form.btnCalculate)
        Return Form
    End Function

    Private Shared Function Quick() As EA.FormQuick
        Dim a_Form As New EA.FormQuick
        ' The typed payment is the level payment for this loan, so each solved value should come
        ' back near its typed one.
        Type(a_Form.txtPrincipal, "10000", a_Form.txtRate, "12", a_Form.txtTerm, "1", a_Form.txtPayment, "888.49")
        Return a_Form
    End Function

    <Fact>
    Public Sub SolvesEachUnknownFromTheOtherThree()
        Dim a_Form As EA.FormQuick = Solve(Quick(), 3)
        Assert.Equal("$888.49", a_Form.txtPayment.Text)
        Assert.Equal(888.49D, a_Form.m_Payment)
        Assert.True(a_Form.txtPayment.ReadOnly)

        ' Solving for the principal gives 10,000.02 rather than 10,000 because 888.49 is already
        ' rounded.
        Assert.Equal("$10,000.02", Solve(Quick(), 0).txtPrincipal.Text)
        Assert.Equal("12.000%", Solve(Quick(), 1).txtRate.Text)

        ' Solving for the term gives a count of payments, so the duration type switches to
        ' Payments (2) and the form is marked as changed.
        a_Form = Solve(Quick(), 2)
        Assert.Equal("12", a_Form.txtTerm.Text)
        Assert.Equal("Payments", a_Form.cboDurationType.Text)
        Assert.Equal(2, a_Form.m_DurationType)
        Assert.True(a_Form.Changed And a_Form.m_Modify)
    End Sub

    <Fact>
    Public Sub ATermInMonthsIsPaidMonthByMonth()
        Dim a_Form As EA.FormQuick = Quick()
        Type(a_Form.txtTerm, "36")
        a_Form.cboDurationType.SelectedIndex = 1
        ' 36 months at 1% a month gives 10,000 × 0.01 / (1 − 1.01^−36) ≈ 332.14.
        Assert.Equal("$332.14", Solve(a_Form, 3).txtPayment.Text)
    End Sub

    <Fact>
    Public Sub AnUnsolvableCaseSaysWhy()
        Dim a_Form As EA.FormQuick = Quick()
        Type(a_Form.txtPayment, "50")
        ' A payment of 50 never covers the first period's interest of 100, so the term cannot be
        ' solved. The message quotes that interest in currency format.
        Assert.Equal({"Amount of payment per period must be >" & 100D.ToString("c")}, CloseBoxes(Sub() Solve(a_Form, 2)))

        Type(a_Form.txtPaymentsPerYear, "0")
        Assert.Equal({"Number of Payment/year must bigger than 0"}, CloseBoxes(Sub() Solve(a_Form, 3)))
        ' The refused calculation leaves the stored payment at the typed 50.
        Assert.Equal(50D, a_Form.m_Payment)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheQuickFigures()
        Dim a_Form As EA.FormQuick = Solve(Quick(), 3)
        Dim a_Texts() As String = Nothing
        CloseBoxes(Sub() Click(a_Form.btnPreview),
                   Sub(f)
                       Dim a_Report As ReportClass = CType(CType(f.Controls(0), CrystalReportViewer).ReportSource, ReportClass)
                       a_Texts = {"txtPrincipal", "txtRegular", "txtDuration"}.Select(Function(n) CType(a_Report.ReportDefinition.ReportObjects(n), TextObject).Text).ToArray
                   End Sub)
        Assert.Equal({"$10,000.00", "$888.49", "1 Years"}, a_Texts)
    End Sub

End Class
