Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

Public Class CalculatorTests

    ''' <summary>
    ''' Grid cells hold formatted text, so the assertions compare display strings such as "$888.49".
    ''' </summary>
    Private Shared Function Cell(ByVal Form As EA.FormSchedule, ByVal Column As String, ByVal Row As Integer) As String
        Return CStr(Form.grdSchedule(Column, Row).Value)
    End Function

    ''' <summary>The text objects of the preview the form shows.</summary>
    Private Shared Function Previewed(ByVal Form As EA.FormSchedule, ByVal ParamArray Names() As String) As String()
        Dim a_Texts() As String = Nothing
        ' The second argument is handed the window PrintPreview opens. Its first control is the
        ' viewer, and each named report object is read as a TextObject.
        CloseBoxes(Sub() Form.PrintPreview(),
                   Sub(f)
                       Dim a_Report As ReportClass = CType(CType(f.Controls(0), CrystalReportViewer).ReportSource, ReportClass)
                       a_Texts = Names.Select(Function(n) CType(a_Report.ReportDefinition.ReportObjects(n), TextObject).Text).ToArray
                   End Sub)
        Return a_Texts
    End Function

    <Fact>
    Public Sub RegularTenThousandAtTwelvePercentForAYearGivesTwelveLevelPayments()
        ' A payment of 888.49 matches 10,000 at 1% a month over 12 payments: 100 / (1 - 1.01^-12)
        ' = 100 / 0.11255 ≈ 888.49.
        Dim a_Form As EA.FormRegular = Calculated(New EA.FormRegular)

        Assert.Equal(12, a_Form.grdSchedule.RowCount)
        Assert.Equal("$888.49", Cell(a_Form, "Payment", 0))
        Assert.Equal("$0.00", Cell(a_Form, "Balance", 11))
        Assert.Contains("Number of payments: 12", a_Form.lblTotals.Text)
        Assert.Equal("$10,000.00", a_Form.txtPrincipal.Text)
        Assert.True(a_Form.Changed And a_Form.m_Modify)
    End Sub

    <Fact>
    Public Sub ARateTypedAsAPlainNumberIsAPercentInABoxAndInARow()
        Dim a_Form As New EA.FormRegular
        EnterLoan(a_Form)
        ' A plain "6.5" is a percent: on leaving the box it shows 6.500%, and the loan gets 0.065.
        Type(a_Form.txtRate, "6.5")
        CallHidden(a_Form.txtRate, "OnLeave", EventArgs.Empty)
        Assert.Equal("6.500%", a_Form.txtRate.Text)

        Type(a_Form.txtRate, "6.5")
        Click(a_Form.btnCalculate)
        Assert.Equal(0.065D, a_Form.tmp_Schedule.InterestRate)
        Assert.Equal("$862.96", Cell(a_Form, "Payment", 0))

        ' Setting a cell raises CellValueChanged, which calls ReCalculateFrom. The new rate is
        ' carried from row 6 to the last row.
        a_Form.grdSchedule("Rate", 6).Value = "9"
        Assert.Equal("9.000%", Cell(a_Form, "Rate", 11))
    End Sub

    <Fact>
    Public Sub ARateChangedOnARegularRowRaisesTheLaterPayments()
        Dim a_Form As EA.FormRegular = Calculated(New EA.FormRegular)
        ' Rows 0 to 5 keep the old payment. From row 6 on a level, higher payment still ends at a
        ' zero balance.
        a_Form.grdSchedule("Rate", 6).Value = "24%"

        Assert.Equal("$888.49", Cell(a_Form, "Payment", 5))
        Assert.Equal("24.000%", Cell(a_Form, "Rate", 11))
        Assert.True(a_Form.tmp_Schedule.m_Result(6).Payment > 900D)
        Assert.Equal(Cell(a_Form, "Payment", 6), Cell(a_Form, "Payment", 10))
        Assert.Equal("$0.00", Cell(a_Form, "Balance", 11))
    End Sub

    <Fact>
    Public Sub BiWeeklyPaysHalfTheMonthlyPaymentAndSavesInterest()
        Dim a_Form As New EA.FormBiWeekly
        EnterLoan(a_Form)
        a_Form.cboDaysperYear.SelectedIndex = 1
        Click(a_Form.btnCalculate)
        Dim a_Loan As CBiWeekly_Amortization = a_Form.tmp_BiWeekly_Amortization

        Assert.Equal(888.49D, a_Loan.MonthlyPay)
        ' 888.49 / 2 = 444.245, which is shown as $444.24.
        Assert.Equal("$444.24", Cell(a_Form, "Payment", 0))
        Assert.InRange(a_Form.grdSchedule.RowCount, 20, 25)
        Assert.True(a_Loan.InterestSave > 0)
        Assert.Contains("Interest saved: " & a_Loan.InterestSave.ToString("$#,##0.00"), a_Form.lblTotals.Text)
        Assert.Equal({"365 Days/Year", "1 Years"}, Previewed(a_Form, "txtBaseOn", "txtDuration"))
    End Sub

    <Fact>
    Public Sub BalloonComesWithPayment12Of60()
        Dim a_Form As New EA.FormBalloon
        EnterLoan(a_Form)
        Type(a_Form.txtTerm, "5", a_Form.txtBalloonPayments, "12")
        Click(a_Form.btnCalculate)

        ' A 5-year term gives 60 payments, and 10,000 at 1% over 60 is 100 / (1 - 1.01^-60) ≈
        ' 222.44. The schedule stops at payment 12, and the whole balloon is due on that row.
        Assert.Equal(60D, a_Form.tmp_Balloon_Amortization.MaxPayments)
        Assert.Equal(12, a_Form.grdSchedule.RowCount)
        Assert.Equal("$222.44", Cell(a_Form, "Payment", 10))
        Assert.Equal(a_Form.tmp_Balloon_Amortization.BalloonPayment.ToString("$#,##0.00"), Cell(a_Form, "Payment", 11))
        Assert.True(a_Form.tmp_Balloon_Amortization.BalloonPayment > 8000D)
        Assert.Equal({"5 Years"}, Previewed(a_Form, "txtDuration"))
    End Sub

    <Fact>
    Public Sub AZeroTermIsRefusedAndLeavesTheScheduleAsItWas()
        For Each a_Form As EA.FormSchedule In New EA.FormSchedule() {New EA.FormRegular, New EA.FormBiWeekly, New EA.FormBalloon, New EA.FormInterestOnly, New EA.FormExtraPrincipalPayment, New EA.FormVariablePrincipalPayment}
            ' Each calculator first has a good schedule. A zero term then brings one message, and
            ' CalcSchedule returns Nothing, so Calculate keeps the old schedule and grid.
            Dim a_Schedule As CSchedule = Calculated(a_Form).tmp_Schedule
            Dim a_Rows As Integer = a_Form.grdSchedule.RowCount
            Type(a_Form.txtTerm, "0")

            Assert.Equal({"Number of Payments must bigger than 0"}, CloseBoxes(Sub() Click(a_Form.btnCalculate)))
            Assert.Same(a_Schedule, a_Form.tmp_Schedule)
            Assert.Equal(a_Rows, a_Form.grdSchedule.RowCount)
        Next
    End Sub

    <Fact>
    Public Sub InterestOnlyRowsPayTheInterestAndARateChangeIsCarriedOn()
        Dim a_Form As EA.FormInterestOnly = Calculated(New EA.FormInterestOnly)
        ' 1% of 10,000 is 100 a row, and the last row adds the principal. At 24% from row 6 on,
        ' each row pays 2%, which is 200.
        Assert.Equal("$100.00", Cell(a_Form, "Payment", 0))
        Assert.Equal("$10,100.00", Cell(a_Form, "Payment", 11))

        a_Form.grdSchedule("Rate", 6).Value = "24%"

        Assert.Equal("$100.00", Cell(a_Form, "Payment", 5))
        Assert.Equal("$200.00", Cell(a_Form, "Payment", 6))
        Assert.Equal("$10,200.00", Cell(a_Form, "Payment", 11))

        ' Duration type 2 counts payments, so a term of "12" is 12 rows.
        Type(a_Form.txtTerm, "12")
        a_Form.cboDurationType.SelectedIndex = 2
        Click(a_Form.btnCalculate)
        Assert.Equal({"12", "Duration of Loan in Payments"}, Previewed(a_Form, "txtDuration", "Text22"))
    End Sub

    <Fact>
    Public Sub ExtraPrincipalWithEveryPaymentOrOnceIsShownAndPreviewed()
        Dim a_Form As New EA.FormExtraPrincipalPayment
        EnterLoan(a_Form)
        Type(a_Form.txtExtraPay, "300")
        Click(a_Form.btnCalculate)

        Assert.True(a_Form.grdSchedule.Columns("Extra").Visible)
        Assert.Equal("$300.00", Cell(a_Form, "Extra", 0))
        ' Each row pays 888.49 + 300 = 1,188.49, and 9 rows leave 12 - 9 = 3 payments saved
        ' (PaymentsSaved).
        Assert.Equal(9, a_Form.grdSchedule.RowCount)
        Assert.Contains("Total periodical payment: $1,188.49", a_Form.lblTotals.Text)
        Assert.Contains("Payments saved: 3", a_Form.lblTotals.Text)
        Assert.Equal({"$300.00", "$1,188.49", "3"}, Previewed(a_Form, "txtAdditional", "txtPeriodical", "txtTimeSave"))

        ' Index 1 takes the extra once: 3,000 on row 0 and nothing after.
        a_Form.cboExtraType.SelectedIndex = 1
        Type(a_Form.txtExtraPrincipal, "3000")
        Click(a_Form.btnCalculate)

        Assert.Equal("$3,000.00", Cell(a_Form, "Extra", 0))
        Assert.Equal("$0.00", Cell(a_Form, "Extra", 1))
        Assert.Equal({"$3,000.00"}, Previewed(a_Form, "txtAdditional"))
    End Sub

    <Fact>
    Public Sub AVariablePaymentRaisedOnARowSavesPaymentsAndInterest()
        Dim a_Form As EA.FormVariablePrincipalPayment = Calculated(New EA.FormVariablePrincipalPayment)
        a_Form.grdSchedule("Payment", 2).Value = "$3,000.00"
        Dim a_Loan As EA.CVariablePrincipal_Amortization = a_Form.tmp_VariablePrincipal_Amortization

        ' Only row 2 takes the new payment. Ten rows remain, one row before the last differs from
        ' the known payment, and 12 - 10 = 2 payments are saved.
        Assert.Equal("$888.49", Cell(a_Form, "Payment", 3))
        Assert.Equal(10, a_Loan.NumofPayments)
        Assert.Equal(1, a_Loan.AddPrincipalPayment)
        Assert.True(a_Loan.InterestSave > 0)
        Assert.Equal({"1", a_Loan.InterestSave.ToString("$#,##0.00"), "2"}, Previewed(a_Form, "txtAddPayments", "txtInterestSave", "txtTimeSave"))
    End Sub

End Class
