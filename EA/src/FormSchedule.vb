Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms
Imports VelleDex

''' <summary>
''' What the six schedule calculators share: the loan inputs, the grid of schedule rows and the
''' totals, and the preview, print and export of the schedule. Each calculator names its loan
''' object and report layout, adds its own inputs, and reads and shows them.
''' </summary>
Public MustInherit Class FormSchedule
    Inherits FormInputs

    ''' <summary>The schedule shown; Nothing until calculated.</summary>
    Public tmp_Schedule As CSchedule = Nothing

    Friend txtPrincipal As TextBox
    Friend txtRate As TextBox
    Friend txtPaymentsPerYear As TextBox
    Friend txtTerm As TextBox
    Friend cboDurationType As ComboBox
    Friend txtPrepaid As TextBox
    Friend txtCharges As TextBox
    Friend dtpFirstPayment As DateTimePicker
    Friend WithEvents grdSchedule As New DataGridView
    Friend lblTotals As New Label

    Private m_ReportN As Integer
    Private m_Showing As Boolean = False

    ''' <summary>
    ''' ReportN is the FormReport layout; HasExtra shows the extra principal column; RowEdits lets a
    ''' row's rate and payment be changed.
    ''' </summary>
    Protected Sub New(ByVal Title As String, ByVal ReportN As Integer, ByVal HasExtra As Boolean, ByVal RowEdits As Boolean)
        MyBase.New(Title, 960, 470)
        m_ReportN = ReportN
        grdSchedule.SetBounds(345, 12, 603, 370)
        grdSchedule.AllowUserToAddRows = False
        grdSchedule.AllowUserToDeleteRows = False
        grdSchedule.RowHeadersVisible = False
        grdSchedule.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        For Each a_Name As String In New String() {"No.", "Date", "Payment", "Interest", "Principal", "Extra", "Rate", "Balance"}
            grdSchedule.Columns.Add(a_Name, a_Name)
            grdSchedule.Columns(a_Name).ReadOnly = Not (RowEdits And (a_Name = "Payment" Or a_Name = "Rate"))
        Next
        grdSchedule.Columns("Extra").Visible = HasExtra
        lblTotals.SetBounds(345, 388, 603, 70)
        Controls.AddRange(New Control() {grdSchedule, lblTotals})
    End Sub

    ''' <summary>The loan this calculator works out.</summary>
    Protected MustOverride ReadOnly Property Amortization() As CRegular_Amortization

    ''' <summary>
    ''' Adds the inputs every loan has. A term whose unit the user picks has DurationTypes, the
    ''' units' names.
    ''' </summary>
    Protected Sub AddLoanInputs(ByVal PaymentsPerYear As Boolean, ByVal TermCaption As String, ByVal ParamArray DurationTypes() As String)
        txtPrincipal = AddBox("Principal amount", MoneyMask)
        txtRate = AddBox("Annual interest rate", RateMask)
        If PaymentsPerYear Then txtPaymentsPerYear = AddBox("Payments per year", CountMask)
        txtTerm = AddBox(TermCaption, CountMask)
        If DurationTypes.Length > 0 Then cboDurationType = AddList("Duration in", DurationTypes)
        txtPrepaid = AddBox("Prepaid interest", MoneyMask)
        txtCharges = AddBox("Additional loan charges", MoneyMask)
        dtpFirstPayment = AddDate("First payment date")
    End Sub

    ''' <summary>Puts the inputs into the loan.</summary>
    Protected Overridable Sub ReadInputs()
        Dim a_Loan As CRegular_Amortization = Amortization
        a_Loan.PrincipalAmount = BoxValue(txtPrincipal)
        a_Loan.AnnualInterestRate = BoxValue(txtRate)
        If Not txtPaymentsPerYear Is Nothing Then a_Loan.NumPaymentperYear = BoxCount(txtPaymentsPerYear)
        a_Loan.NumYearofLoan = BoxCount(txtTerm)
        a_Loan.PrepaidInterest = BoxValue(txtPrepaid)
        a_Loan.AdditionLoanCharges = BoxValue(txtCharges)
        a_Loan.DateFirstPayment = dtpFirstPayment.Value.Date
    End Sub

    ''' <summary>Shows the loan in the inputs.</summary>
    Protected Overridable Sub ShowInputs()
        Dim a_Loan As CRegular_Amortization = Amortization
        SetBox(txtPrincipal, a_Loan.PrincipalAmount)
        SetBox(txtRate, a_Loan.AnnualInterestRate)
        If Not txtPaymentsPerYear Is Nothing Then SetBox(txtPaymentsPerYear, a_Loan.NumPaymentperYear)
        SetBox(txtTerm, a_Loan.NumYearofLoan)
        SetBox(txtPrepaid, a_Loan.PrepaidInterest)
        SetBox(txtCharges, a_Loan.AdditionLoanCharges)
        If a_Loan.DateFirstPayment < dtpFirstPayment.MinDate Then
            dtpFirstPayment.Value = Date.Today
        Else
            dtpFirstPayment.Value = a_Loan.DateFirstPayment
        End If
    End Sub

    ''' <summary>The loan's schedule; Nothing when the loan refuses its inputs.</summary>
    Protected Overridable Function CalcSchedule() As CSchedule
        Return Amortization.Calc()
    End Function

    ''' <summary>Works the schedule out again from a row whose rate or payment was changed.</summary>
    Protected Overridable Sub ReCalculateFrom(ByVal Row As Integer, ByVal RateChanged As Boolean)
    End Sub

    ''' <summary>Totals the calculator shows besides those of every schedule.</summary>
    Protected Overridable Function MoreTotals() As String
        Return ""
    End Function

    ''' <summary>Sets the report fields only this calculator's layout has.</summary>
    Protected Overridable Sub FillReport(ByVal Report As FormReport)
    End Sub

    Protected Overrides Sub Calculate()
        ReadInputs()
        PutCompany(Amortization)
        Dim a_Schedule As CSchedule = CalcSchedule()
        If a_Schedule Is Nothing Then Exit Sub
        tmp_Schedule = a_Schedule
        Changed = True
        m_Modify = True
        ReUpdate()
    End Sub

    ''' <summary>Shows the loan and the schedule, as after File &gt; Open.</summary>
    Public Sub ReUpdate()
        ShowInputs()
        ShowSchedule()
    End Sub

    ''' <summary>Payments the schedule no longer needs of the whole term it was worked out for.</summary>
    Protected Function PaymentsSaved() As Integer
        Return tmp_Schedule.m_Result.Length - tmp_Schedule.Payments
    End Function

    Protected Function Money(ByVal Value As Decimal) As String
        Return Value.ToString(MoneyMask)
    End Function

    Private Sub ShowSchedule()
        Dim a_Rows As Integer = 0
        m_Showing = True
        If Not tmp_Schedule Is Nothing AndAlso Not tmp_Schedule.m_Result Is Nothing Then
            a_Rows = Math.Min(tmp_Schedule.Payments, tmp_Schedule.m_Result.Length)
        End If
        grdSchedule.RowCount = a_Rows
        For i As Integer = 0 To a_Rows - 1
            Dim a_Item As CScheduleItem = tmp_Schedule.m_Result(i)
            grdSchedule.Rows(i).SetValues(i + 1, a_Item.Date.ToShortDateString, Money(a_Item.Payment), Money(a_Item.InterestPortion),
                Money(a_Item.PrincipalPortion), Money(a_Item.AddPrincipalPortion), a_Item.InterestRate.ToString(RateMask), Money(a_Item.RemainPrincipal))
        Next
        m_Showing = False
        lblTotals.Text = ""
        If tmp_Schedule Is Nothing Then Exit Sub
        lblTotals.Text = "Regular payment: " & Money(tmp_Schedule.RegularPayment) & "    Final payment: " & Money(tmp_Schedule.FinalPayment) & vbNewLine &
            "Finance charge: " & Money(tmp_Schedule.FinanceCharge) & "    Total of payments: " & Money(tmp_Schedule.TotalofPayment) &
            "    Number of payments: " & tmp_Schedule.Payments & vbNewLine & MoreTotals()
    End Sub

    Private Sub grdSchedule_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grdSchedule.CellValueChanged
        If m_Showing Or e.RowIndex < 0 Then Exit Sub
        Dim a_RateChanged As Boolean = grdSchedule.Columns(e.ColumnIndex).Name = "Rate"
        Dim a_Cell As New TextBox
        a_Cell.Text = CStr(grdSchedule(e.ColumnIndex, e.RowIndex).Value)
        If a_RateChanged Then
            a_Cell.Tag = RateMask
            tmp_Schedule.m_Result(e.RowIndex).InterestRate = BoxValue(a_Cell)
        Else
            tmp_Schedule.m_Result(e.RowIndex).Payment = CDec(UnFmt_T_B(a_Cell))
        End If
        ReCalculateFrom(e.RowIndex, a_RateChanged)
        Changed = True
        m_Modify = True
        ShowSchedule()
    End Sub

    ''' <summary>True for an activated copy, which alone prints and exports.</summary>
    Public Function Printb() As Boolean
        Return Author = "OK"
    End Function

    Public Sub PrintPreview()
        If tmp_Schedule Is Nothing Then Exit Sub
        Using a_Report As FormReport = NewReport()
            a_Report.ShowDialog()
        End Using
    End Sub

    ''' <summary>Prints the preview's report on the printer picked in printDialog1.</summary>
    Public Sub printSchedule()
        If tmp_Schedule Is Nothing Or Not Printb() Then Exit Sub
        If printDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        Using a_Report As FormReport = NewReport()
            ' The preview lays its report out when its viewer loads, which is raised here without
            ' showing the window.
            Dim a_Viewer As CrystalReportViewer = CType(a_Report.Controls(0), CrystalReportViewer)
            GetType(UserControl).GetMethod("OnLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(a_Viewer, New Object() {EventArgs.Empty})
            Dim a_Layout As ReportClass = CType(a_Viewer.ReportSource, ReportClass)
            a_Layout.PrintOptions.PrinterName = printDialog1.PrinterSettings.PrinterName
            a_Layout.PrintToPrinter(1, False, 0, 0)
        End Using
    End Sub

    Public Sub exportSchedule()
        If tmp_Schedule Is Nothing Or Not Printb() Then Exit Sub
        Using a_Dialog As New SaveFileDialog
            a_Dialog.Filter = "Comma-separated files (*.csv)|*.csv|All files (*.*)|*.*"
            If a_Dialog.ShowDialog() = DialogResult.OK Then ExportTo(a_Dialog.FileName)
        End Using
    End Sub

    ''' <summary>Writes the schedule rows as comma-separated text under a header line.</summary>
    Public Sub ExportTo(ByVal FileName As String)
        If tmp_Schedule Is Nothing Or Not Printb() Then Exit Sub
        Dim a_Table As DataTable = ScheduleTable()
        Dim a_Lines As New List(Of String)
        a_Lines.Add(String.Join(",", a_Table.Columns.Cast(Of DataColumn).Select(Function(c) Quote(c.ColumnName))))
        For Each a_Row As DataRow In a_Table.Rows
            a_Lines.Add(String.Join(",", a_Row.ItemArray.Select(Function(v) Quote(CStr(v)))))
        Next
        IO.File.WriteAllLines(FileName, a_Lines)
    End Sub

    Private Shared Function Quote(ByVal Value As String) As String
        Return """" & Value.Replace("""", """""") & """"
    End Function

    ''' <summary>The rows as the grid shows them, in its visible columns.</summary>
    Private Function ScheduleTable() As DataTable
        Dim a_Table As New DataTable("Schedule")
        Dim a_Columns As List(Of DataGridViewColumn) = grdSchedule.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList
        For Each a_Column As DataGridViewColumn In a_Columns
            a_Table.Columns.Add(a_Column.Name)
        Next
        For Each a_Row As DataGridViewRow In grdSchedule.Rows
            a_Table.Rows.Add(a_Columns.Select(Function(c) a_Row.Cells(c.Index).Value).ToArray)
        Next
        Return a_Table
    End Function

    ''' <summary>The preview of the schedule, its fields formatted for display.</summary>
    Private Function NewReport() As FormReport
        Dim a_Loan As CRegular_Amortization = Amortization
        Dim a_Report As New FormReport
        a_Report.m_ReportN = m_ReportN
        a_Report.m_Company = a_Loan.Company
        a_Report.m_PrepareBy = a_Loan.PrepareBy
        a_Report.m_Borrower = a_Loan.Borrower
        a_Report.m_Comment = a_Loan.Comment
        a_Report.m_Principal = Money(tmp_Schedule.PrincipalAmount)
        a_Report.m_Interest = tmp_Schedule.InterestRate.ToString(RateMask)
        a_Report.m_Duration = tmp_Schedule.Duration.ToString
        a_Report.m_DurationType = tmp_Schedule.DurationType
        a_Report.m_PaymentsperYear = tmp_Schedule.NumPaymentPerYear.ToString
        a_Report.m_Regular = Money(tmp_Schedule.RegularPayment)
        a_Report.m_Date = a_Loan.DateFirstPayment.ToShortDateString
        a_Report.m_Amount = Money(tmp_Schedule.PrincipalAmount - tmp_Schedule.AdditionLoanCharges - tmp_Schedule.PrepaidInterest)
        a_Report.m_Charges = Money(tmp_Schedule.FinanceCharge)
        a_Report.m_Total = Money(tmp_Schedule.TotalofPayment)
        a_Report.m_TotalPayments = tmp_Schedule.Payments.ToString
        FillReport(a_Report)
        a_Report.ds.Tables.Add(ScheduleTable())
        Return a_Report
    End Function

End Class
