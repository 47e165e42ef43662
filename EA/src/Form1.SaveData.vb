' Saves the state of seven loan calculators into one XML file: regular, balloon, bi-weekly,
' interest-only, extra-principal, variable-principal and quick. Each calculator form is read into
' DataTables that are added to the shared m_DataSet in a fixed order. The order starts with a
' one-row header table. Then, for every type except quick, come three tables: a one-row table of
' the form's inputs, a one-row schedule summary (name ending in 1) and one row per schedule period
' (name ending in 2). The quick type adds only an input table and a second one-row table of form
' fields. Missing schedules are skipped with GoTo labels, but the empty tables are still added.
' After the dataset is written with its schema, the file name goes to the MRU list and every
' form's m_Modify flag is cleared.
Option Strict Off
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports VelleDex
Partial Public Class Form1
	Inherits System.Windows.Forms.Form
	Implements  VelleDex.IMRUClient  

	'---------------------------------------------------------------------------------------
	' SaveData               (Function)           (Private)
	'
	'Description:
	' This function save data set to files
	' Parameters:
	' t_FileName - The save file name
	' Returns:
	'  True  - Success.
	'---------------------------------------------------------------------------------------

	Private Function SaveData(ByVal t_FileName As String) As Boolean
		' a_Data1 and a_Data2 are declared without bounds and are sized later by ReDim for the
		' bi-weekly and interest-only input rows. Every other row buffer is a fixed-size array
		' declared next to the table it fills.
		Dim a_Data1() As Object
		Dim a_Data2() As Object
		' The counter is a Short, so each schedule loop below can index entries only up to 32767.
		' A longer m_Result array raises an OverflowException when the counter steps past that
		' value, because Visual Basic checks integer overflow by default.
		Dim i As Short

		' m_DataSet is a field reused across saves, and every save adds tables with the same fixed
		' names. DataSet.Tables.Add raises a DuplicateNameException when a table of that name is
		' already present. A second save therefore only succeeds if ClearDataSet has removed the
		' tables that the previous save added.
		ClearDataSet()

		' The header table holds a single row with three string columns: a fixed version string,
		' an author string and the moment of the save. Columns added without a type default to
		' String, so each value is stored in its string form.
		Dim t_DataTable As New DataTable("Globe")

		t_DataTable.Columns.Add("Version")
		t_DataTable.Columns.Add("Author")
		t_DataTable.Columns.Add("DateTime")

		' Visual Basic array bounds are upper indexes, not lengths, so t_Row(2) has three slots (0
		' to 2), one per header column. Rows.Add(Object()) puts element n into column n.
		Dim t_Row(2) As Object

		t_Row(0) = "7.0"
		t_Row(1) = "Alex Morgan"
		' Now is the local date and time. It is converted to text because the DateTime column was
		' added without a type.
		t_Row(2) = Now
		t_DataTable.Rows.Add(t_Row)

		' Tables go into m_DataSet strictly in the order they are added here. WriteXml emits them
		' in that same order, header first.
		m_DataSet.Tables.Add(t_DataTable)

		' Each loan type gets a base table for the form inputs, a table ending in 1 for the
		' schedule summary and a table ending in 2 for the per-period rows. The quick type has
		' only two tables and no per-period table.
		Dim t_Regular As Data.DataTable
		Dim t_Regular1 As Data.DataTable
		Dim t_Regular2 As Data.DataTable

		Dim t_Balloon As Data.DataTable
		Dim t_Balloon1 As Data.DataTable
		Dim t_Balloon2 As Data.DataTable

		Dim t_BiWeek As Data.DataTable
		Dim t_BiWeek1 As Data.DataTable
		Dim t_BiWeek2 As Data.DataTable

		Dim t_InterestOnly As Data.DataTable
		Dim t_InterestOnly1 As Data.DataTable
		Dim t_InterestOnly2 As Data.DataTable

		Dim t_ExtraPrincipal As Data.DataTable
		Dim t_ExtraPrincipal1 As Data.DataTable
		Dim t_ExtraPrincipal2 As Data.DataTable

		Dim t_VariablePrincipal As Data.DataTable
		Dim t_VariablePrincipal1 As Data.DataTable
		Dim t_VariablePrincipal2 As Data.DataTable

		Dim t_Quick As Data.DataTable
		Dim t_Quick1 As Data.DataTable

		' This version of code is going to save data to a umber of date set table

		Dim r_Data(12) As Object

		' Table names become the XML element names written for each row, so they must stay unique
		' within m_DataSet. Renaming one changes the file layout.
		t_Regular = New DataTable("Regular")
		t_Regular1 = New DataTable("Regular1")
		t_Regular2 = New DataTable("Regular2")

		' Index n of r_Data must line up with the nth column added below, because Rows.Add assigns
		' by position. Changed comes from the form itself and the other twelve values come from
		' its amortization object. That gives 13 values for 13 columns, indexes 0 to 12.
		r_Data(0) = Me.m_formregular.Changed
		' tmp_Regular_Amortization is dereferenced without a Nothing check, unlike tmp_Schedule
		' further down. It must therefore exist, or a NullReferenceException ends the save before
		' any file is written.
		r_Data(1) = Me.m_formregular.tmp_Regular_Amortization.AdditionLoanCharges
		r_Data(2) = Me.m_formregular.tmp_Regular_Amortization.AnnualInterestRate
		r_Data(3) = Me.m_formregular.tmp_Regular_Amortization.Borrower
		r_Data(4) = Me.m_formregular.tmp_Regular_Amortization.Comment
		r_Data(5) = Me.m_formregular.tmp_Regular_Amortization.Company
		r_Data(6) = Me.m_formregular.tmp_Regular_Amortization.DateFirstPayment
		r_Data(7) = Me.m_formregular.tmp_Regular_Amortization.NumPaymentperYear
		r_Data(8) = Me.m_formregular.tmp_Regular_Amortization.NumYearofLoan
		r_Data(9) = Me.m_formregular.tmp_Regular_Amortization.PrepaidInterest
		r_Data(10) = Me.m_formregular.tmp_Regular_Amortization.PrepareBy
		r_Data(11) = Me.m_formregular.tmp_Regular_Amortization.PrincipalAmount
		r_Data(12) = Me.m_formregular.tmp_Regular_Amortization.Regular_Payment

		' Columns added with only a name are String columns, and Rows.Add converts each Object
		' value to text when it stores it.
		t_Regular.Columns.Add("Changed")
		t_Regular.Columns.Add("AdditionLoanCharges")
		t_Regular.Columns.Add("AnnualInterestRate")
		' Borrower is typed explicitly as String, which is the same as the default for the other
		' untyped columns.
		t_Regular.Columns.Add("Borrower", System.Type.GetType("System.String"))
		t_Regular.Columns.Add("Comment")
		t_Regular.Columns.Add("Company")
		t_Regular.Columns.Add("DateFirstPayment")
		' These two columns are typed UInt32, so Rows.Add must convert their values to an unsigned
		' 32-bit integer. A negative or non-numeric value makes Rows.Add throw an
		' ArgumentException. With WriteSchema, the type is also recorded in the file's schema.
		t_Regular.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_Regular.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_Regular.Columns.Add("PrepaidInterest")
		t_Regular.Columns.Add("PrepareBy")
		t_Regular.Columns.Add("PrincipalAmount")
		t_Regular.Columns.Add("Regular_Payment")
		' Rows.Add(Object()) throws an ArgumentException if the array has more elements than the
		' table has columns. A shorter array leaves the trailing columns at their default, so the
		' array size and the column count are kept equal here.
		t_Regular.Rows.Add(r_Data)

		m_DataSet.Tables.Add(t_Regular)

		' The summary buffer has 17 slots, indexes 0 to 16, matching the 17 summary columns added
		' next.
		Dim r_Data1(16) As Object

		' The summary columns are defined before the Nothing check below. The table therefore has
		' its full schema even when it ends up with no rows.
		t_Regular1.Columns.Add("AdditionLoanCharges")
		t_Regular1.Columns.Add("DaysperYear")
		t_Regular1.Columns.Add("Duration")
		t_Regular1.Columns.Add("DurationType")
		t_Regular1.Columns.Add("ExtraPay")
		t_Regular1.Columns.Add("FinalPayment")
		t_Regular1.Columns.Add("FinanceCharge")
		t_Regular1.Columns.Add("InterestRate")
		t_Regular1.Columns.Add("LoanofYear")
		t_Regular1.Columns.Add("m_pppayments")
		t_Regular1.Columns.Add("NumPaymentperYear")
		t_Regular1.Columns.Add("Payments")
		t_Regular1.Columns.Add("PrepaidInterest")
		t_Regular1.Columns.Add("PrincipalAmount")
		t_Regular1.Columns.Add("RegularPayment")
		t_Regular1.Columns.Add("TotalofPayment")
		t_Regular1.Columns.Add("TotalPay")

		' Ten per-period columns are defined, one per field read from each m_Result entry in the
		' loop below.
		t_Regular2.Columns.Add("AddPrincipalPortion")
		t_Regular2.Columns.Add("Date")
		t_Regular2.Columns.Add("Interest")
		t_Regular2.Columns.Add("InterestPortion")
		t_Regular2.Columns.Add("InterestRate")
		t_Regular2.Columns.Add("Payment")
		t_Regular2.Columns.Add("Principal")
		t_Regular2.Columns.Add("PrincipalPortion")
		t_Regular2.Columns.Add("RemainInterest")
		t_Regular2.Columns.Add("RemainPrincipal")

		' If the form has no schedule, the code skips both filling the summary and the per-period
		' rows. The jump lands on Regular_Cancel, which still adds both tables with zero rows, so
		' the file always contains the same set of tables.
		If Me.m_formregular.tmp_Schedule Is Nothing Then
			GoTo Regular_Cancel
		End If

		' Every field of the schedule summary is copied in column order. Index 9, m_pppayments, is
		' read from the schedule as a member of that name.
		r_Data1(0) = Me.m_formregular.tmp_Schedule.AdditionLoanCharges
		r_Data1(1) = Me.m_formregular.tmp_Schedule.DaysperYear
		r_Data1(2) = Me.m_formregular.tmp_Schedule.Duration
		r_Data1(3) = Me.m_formregular.tmp_Schedule.DurationType
		r_Data1(4) = Me.m_formregular.tmp_Schedule.ExtraPay
		r_Data1(5) = Me.m_formregular.tmp_Schedule.FinalPayment
		r_Data1(6) = Me.m_formregular.tmp_Schedule.FinanceCharge
		r_Data1(7) = Me.m_formregular.tmp_Schedule.InterestRate
		r_Data1(8) = Me.m_formregular.tmp_Schedule.LoanofYear
		r_Data1(9) = Me.m_formregular.tmp_Schedule.m_pppayments
		r_Data1(10) = Me.m_formregular.tmp_Schedule.NumPaymentPerYear
		r_Data1(11) = Me.m_formregular.tmp_Schedule.Payments
		r_Data1(12) = Me.m_formregular.tmp_Schedule.PrepaidInterest
		r_Data1(13) = Me.m_formregular.tmp_Schedule.PrincipalAmount
		r_Data1(14) = Me.m_formregular.tmp_Schedule.RegularPayment
		r_Data1(15) = Me.m_formregular.tmp_Schedule.TotalofPayment
		r_Data1(16) = Me.m_formregular.tmp_Schedule.TotalPay

		' The summary row is added before m_Result is checked. A schedule without period results
		' still records its summary.
		t_Regular1.Rows.Add(r_Data1)

		' When m_Result is Nothing, the summary table keeps its single row but the per-period
		' table stays empty. Both tables are then added at the label.
		If Me.m_formregular.tmp_Schedule.m_Result Is Nothing Then GoTo Regular_Cancel
		' r_Data2 is reused on every pass. Rows.Add copies the array's values into a new row, so
		' overwriting the buffer on the next pass does not alter rows already added.
		Dim r_Data2(9) As Object

		' The loop runs from 0 to Length - 1. For 360 entries, i goes 0 to 359 and produces 360
		' rows. An empty array gives For 0 To -1, which adds no rows.
		For i = 0 To Me.m_formregular.tmp_Schedule.m_Result.Length - 1

			r_Data2(0) = Me.m_formregular.tmp_Schedule.m_Result(i).AddPrincipalPortion
			r_Data2(1) = Me.m_formregular.tmp_Schedule.m_Result(i).Date
			r_Data2(2) = Me.m_formregular.tmp_Schedule.m_Result(i).Interest
			r_Data2(3) = Me.m_formregular.tmp_Schedule.m_Result(i).InterestPortion
			r_Data2(4) = Me.m_formregular.tmp_Schedule.m_Result(i).InterestRate
			r_Data2(5) = Me.m_formregular.tmp_Schedule.m_Result(i).Payment
			r_Data2(6) = Me.m_formregular.tmp_Schedule.m_Result(i).Principal
			r_Data2(7) = Me.m_formregular.tmp_Schedule.m_Result(i).PrincipalPortion
			r_Data2(8) = Me.m_formregular.tmp_Schedule.m_Result(i).RemainInterest
			r_Data2(9) = Me.m_formregular.tmp_Schedule.m_Result(i).RemainPrincipal

			t_Regular2.Rows.Add(r_Data2)
		Next

' Both the Nothing check on the schedule and the Nothing check on m_Result jump here. The normal
' path after the loop also arrives here, so the two schedule tables are added exactly once in
' every case.
Regular_Cancel:

		m_DataSet.Tables.Add(t_Regular1)
		m_DataSet.Tables.Add(t_Regular2)

		' The balloon section repeats the regular pattern: input table, summary table, per-period
		' table. Its input table has six extra columns for balloon-specific values.
		t_Balloon = New Data.DataTable("Balloon")
		t_Balloon1 = New Data.DataTable("Balloon1")
		t_Balloon2 = New Data.DataTable("Balloon2")

		' ReDim without Preserve discards the 13 regular values and gives 19 empty slots. That is
		' safe because t_Regular already holds its own copy of the row.
		ReDim r_Data(18)

		' These 19 columns, ending with MaxPayments, fix the positions that r_Data(0) to
		' r_Data(18) must fill below.
		t_Balloon.Columns.Add("Changed")
		t_Balloon.Columns.Add("AdditionLoanCharges")
		t_Balloon.Columns.Add("AmountofPayment")
		t_Balloon.Columns.Add("AnnualInterestRate")
		t_Balloon.Columns.Add("BalloonPayment")
		t_Balloon.Columns.Add("BalloonPayments")
		t_Balloon.Columns.Add("Borrower")
		t_Balloon.Columns.Add("Comment")
		t_Balloon.Columns.Add("Company")
		t_Balloon.Columns.Add("DateFirstPayment")
		t_Balloon.Columns.Add("DurationType")
		t_Balloon.Columns.Add("KnowType")
		' As in the regular table, these two counts are typed UInt32. A value that cannot convert
		' makes Rows.Add throw an ArgumentException.
		t_Balloon.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_Balloon.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_Balloon.Columns.Add("PrepaidInterest")
		t_Balloon.Columns.Add("PrepareBy")
		t_Balloon.Columns.Add("PrincipalAmount")
		t_Balloon.Columns.Add("Regular_Payment")
		t_Balloon.Columns.Add("MaxPayments")

		r_Data(0) = Me.m_formballoon.Changed
		' The trailing parentheses have no arguments. Under Option Strict Off each member is
		' simply evaluated, whether it is a property or a parameterless function, and its result
		' is stored.
		r_Data(1) = Me.m_formballoon.tmp_Balloon_Amortization.AdditionLoanCharges()
		r_Data(2) = Me.m_formballoon.tmp_Balloon_Amortization.AmountofPayment()
		r_Data(3) = Me.m_formballoon.tmp_Balloon_Amortization.AnnualInterestRate()
		r_Data(4) = Me.m_formballoon.tmp_Balloon_Amortization.BalloonPayment()
		r_Data(5) = Me.m_formballoon.tmp_Balloon_Amortization.BalloonPayments()
		r_Data(6) = Me.m_formballoon.tmp_Balloon_Amortization.Borrower()
		r_Data(7) = Me.m_formballoon.tmp_Balloon_Amortization.Comment()
		r_Data(8) = Me.m_formballoon.tmp_Balloon_Amortization.Company()
		r_Data(9) = Me.m_formballoon.tmp_Balloon_Amortization.DateFirstPayment()
		r_Data(10) = Me.m_formballoon.tmp_Balloon_Amortization.DurationType()
		r_Data(11) = Me.m_formballoon.tmp_Balloon_Amortization.KnowType()
		r_Data(12) = Me.m_formballoon.tmp_Balloon_Amortization.NumPaymentperYear()
		r_Data(13) = Me.m_formballoon.tmp_Balloon_Amortization.NumYearofLoan()
		r_Data(14) = Me.m_formballoon.tmp_Balloon_Amortization.PrepaidInterest()
		r_Data(15) = Me.m_formballoon.tmp_Balloon_Amortization.PrepareBy()
		r_Data(16) = Me.m_formballoon.tmp_Balloon_Amortization.PrincipalAmount()
		r_Data(17) = Me.m_formballoon.tmp_Balloon_Amortization.Regular_Payment()
		' MaxPayments is read without parentheses and lands in slot 18, the last column added
		' above.
		r_Data(18) = Me.m_formballoon.tmp_Balloon_Amortization.MaxPayments
		t_Balloon.Rows.Add(r_Data)

		' The balloon input table is added before its summary and per-period tables, keeping the
		' same three-table order used for every loan type.
		m_DataSet.Tables.Add(t_Balloon)

		' r_Data3 holds the 17 balloon summary values, indexes 0 to 16, in the same column order
		' as the regular summary.
		Dim r_Data3(16) As Object

		' The summary schema is identical to Regular1's, column for column. Only the table name
		' tells the two apart in the file.
		t_Balloon1.Columns.Add("AdditionLoanCharges")
		t_Balloon1.Columns.Add("DaysperYear")
		t_Balloon1.Columns.Add("Duration")
		t_Balloon1.Columns.Add("DurationType")
		t_Balloon1.Columns.Add("ExtraPay")
		t_Balloon1.Columns.Add("FinalPayment")
		t_Balloon1.Columns.Add("FinanceCharge")
		t_Balloon1.Columns.Add("InterestRate")
		t_Balloon1.Columns.Add("LoanofYear")
		t_Balloon1.Columns.Add("m_pppayments")
		t_Balloon1.Columns.Add("NumPaymentperYear")
		t_Balloon1.Columns.Add("Payments")
		t_Balloon1.Columns.Add("PrepaidInterest")
		t_Balloon1.Columns.Add("PrincipalAmount")
		t_Balloon1.Columns.Add("RegularPayment")
		t_Balloon1.Columns.Add("TotalofPayment")
		t_Balloon1.Columns.Add("TotalPay")

		' The per-period schema is identical to Regular2's. Each table is still a separate
		' DataTable, because one DataTable cannot belong to two tables in a DataSet.
		t_Balloon2.Columns.Add("AddPrincipalPortion")
		t_Balloon2.Columns.Add("Date")
		t_Balloon2.Columns.Add("Interest")
		t_Balloon2.Columns.Add("InterestPortion")
		t_Balloon2.Columns.Add("InterestRate")
		t_Balloon2.Columns.Add("Payment")
		t_Balloon2.Columns.Add("Principal")
		t_Balloon2.Columns.Add("PrincipalPortion")
		t_Balloon2.Columns.Add("RemainInterest")
		t_Balloon2.Columns.Add("RemainPrincipal")

		' With no balloon schedule, the code jumps straight to Balloon_Cancel, and Balloon1 and
		' Balloon2 are added with no rows.
		If Me.m_formballoon.tmp_Schedule Is Nothing Then
			GoTo Balloon_Cancel
		End If

		r_Data3(0) = Me.m_formballoon.tmp_Schedule.AdditionLoanCharges
		r_Data3(1) = Me.m_formballoon.tmp_Schedule.DaysperYear
		r_Data3(2) = Me.m_formballoon.tmp_Schedule.Duration
		r_Data3(3) = Me.m_formballoon.tmp_Schedule.DurationType
		r_Data3(4) = Me.m_formballoon.tmp_Schedule.ExtraPay
		r_Data3(5) = Me.m_formballoon.tmp_Schedule.FinalPayment
		r_Data3(6) = Me.m_formballoon.tmp_Schedule.FinanceCharge
		r_Data3(7) = Me.m_formballoon.tmp_Schedule.InterestRate
		r_Data3(8) = Me.m_formballoon.tmp_Schedule.LoanofYear
		r_Data3(9) = Me.m_formballoon.tmp_Schedule.m_pppayments
		r_Data3(10) = Me.m_formballoon.tmp_Schedule.NumPaymentPerYear
		r_Data3(11) = Me.m_formballoon.tmp_Schedule.Payments
		r_Data3(12) = Me.m_formballoon.tmp_Schedule.PrepaidInterest
		r_Data3(13) = Me.m_formballoon.tmp_Schedule.PrincipalAmount
		r_Data3(14) = Me.m_formballoon.tmp_Schedule.RegularPayment
		r_Data3(15) = Me.m_formballoon.tmp_Schedule.TotalofPayment
		r_Data3(16) = Me.m_formballoon.tmp_Schedule.TotalPay

		' The summary row is stored even if the per-period results turn out to be missing.
		t_Balloon1.Rows.Add(r_Data3)

		' A missing m_Result array leaves Balloon2 empty while Balloon1 keeps its summary row.
		If Me.m_formballoon.tmp_Schedule.m_Result Is Nothing Then GoTo Balloon_Cancel

		' r_Data4 is the reusable per-period buffer for the balloon loop. Each Rows.Add takes its
		' own copy of the values.
		Dim r_Data4(9) As Object

		' One row is written per m_Result entry, in array order, so the file keeps the schedule's
		' period sequence.
		For i = 0 To Me.m_formballoon.tmp_Schedule.m_Result.Length - 1
			r_Data4(0) = Me.m_formballoon.tmp_Schedule.m_Result(i).AddPrincipalPortion
			r_Data4(1) = Me.m_formballoon.tmp_Schedule.m_Result(i).Date
			r_Data4(2) = Me.m_formballoon.tmp_Schedule.m_Result(i).Interest
			r_Data4(3) = Me.m_formballoon.tmp_Schedule.m_Result(i).InterestPortion
			r_Data4(4) = Me.m_formballoon.tmp_Schedule.m_Result(i).InterestRate
			r_Data4(5) = Me.m_formballoon.tmp_Schedule.m_Result(i).Payment
			r_Data4(6) = Me.m_formballoon.tmp_Schedule.m_Result(i).Principal
			r_Data4(7) = Me.m_formballoon.tmp_Schedule.m_Result(i).PrincipalPortion
			r_Data4(8) = Me.m_formballoon.tmp_Schedule.m_Result(i).RemainInterest
			r_Data4(9) = Me.m_formballoon.tmp_Schedule.m_Result(i).RemainPrincipal
			t_Balloon2.Rows.Add(r_Data4)
		Next

' Every path through the balloon schedule section reaches this label, so Balloon1 and Balloon2 are
' always added after Balloon.
Balloon_Cancel:
		m_DataSet.Tables.Add(t_Balloon1)
		m_DataSet.Tables.Add(t_Balloon2)

		' The bi-weekly section uses the same three-table layout. Its input table also carries
		' DaysperYear, InterestSave, MonthlyPay and NumofPayments.
		t_BiWeek = New Data.DataTable("BiWeek")
		t_BiWeek1 = New Data.DataTable("BiWeek1")
		t_BiWeek2 = New Data.DataTable("BiWeek2")

		' a_Data1 had no bounds until now. ReDim gives it 17 slots for the 17 bi-weekly input
		' columns.
		ReDim a_Data1(16)

		' Bi-Weekly amortization table

		t_BiWeek.Columns.Add("Changed")
		' Apart from the two UInt32 counts, all of these columns are untyped and hold strings.
		t_BiWeek.Columns.Add("AdditionLoanCharges")
		t_BiWeek.Columns.Add("AnnualInterestRate")
		t_BiWeek.Columns.Add("Borrower")
		t_BiWeek.Columns.Add("Comment")
		t_BiWeek.Columns.Add("Company")
		t_BiWeek.Columns.Add("DateFirstPayment")
		t_BiWeek.Columns.Add("DaysperYear")
		t_BiWeek.Columns.Add("InterestSave")
		t_BiWeek.Columns.Add("MonthlyPay")
		t_BiWeek.Columns.Add("NumofPayments")
		' These two counts are typed UInt32. Rows.Add throws an ArgumentException if the stored
		' value cannot convert.
		t_BiWeek.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_BiWeek.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_BiWeek.Columns.Add("PrepaidInterest")
		t_BiWeek.Columns.Add("PrepareBy")
		t_BiWeek.Columns.Add("PrincipalAmount")
		t_BiWeek.Columns.Add("Regular_Payment")

		' Changed comes from the bi-weekly form itself, and slots 1 to 16 come from
		' tmp_BiWeekly_Amortization. That object is dereferenced unchecked, so it must not be
		' Nothing.
		a_Data1(0) = Me.m_formBiweek.Changed
		a_Data1(1) = Me.m_formBiweek.tmp_BiWeekly_Amortization.AdditionLoanCharges
		a_Data1(2) = Me.m_formBiweek.tmp_BiWeekly_Amortization.AnnualInterestRate
		a_Data1(3) = Me.m_formBiweek.tmp_BiWeekly_Amortization.Borrower
		a_Data1(4) = Me.m_formBiweek.tmp_BiWeekly_Amortization.Comment
		a_Data1(5) = Me.m_formBiweek.tmp_BiWeekly_Amortization.Company
		a_Data1(6) = Me.m_formBiweek.tmp_BiWeekly_Amortization.DateFirstPayment
		a_Data1(7) = Me.m_formBiweek.tmp_BiWeekly_Amortization.DaysperYear
		a_Data1(8) = Me.m_formBiweek.tmp_BiWeekly_Amortization.InterestSave
		a_Data1(9) = Me.m_formBiweek.tmp_BiWeekly_Amortization.MonthlyPay
		a_Data1(10) = Me.m_formBiweek.tmp_BiWeekly_Amortization.NumofPayments
		' The parentheses on these members have no arguments, and the members are read the same
		' way as the ones without them above.
		a_Data1(11) = Me.m_formBiweek.tmp_BiWeekly_Amortization.NumPaymentperYear()
		a_Data1(12) = Me.m_formBiweek.tmp_BiWeekly_Amortization.NumYearofLoan()
		a_Data1(13) = Me.m_formBiweek.tmp_BiWeekly_Amortization.PrepaidInterest()
		a_Data1(14) = Me.m_formBiweek.tmp_BiWeekly_Amortization.PrepareBy()
		a_Data1(15) = Me.m_formBiweek.tmp_BiWeekly_Amortization.PrincipalAmount()
		a_Data1(16) = Me.m_formBiweek.tmp_BiWeekly_Amortization.Regular_Payment()

		' The array length equals the column count, 17, so Rows.Add fills every column.
		t_BiWeek.Rows.Add(a_Data1)

		m_DataSet.Tables.Add(t_BiWeek)

		' a_Data5 holds the 17 bi-weekly summary values, in the shared summary column order.
		Dim a_Data5(16) As Object

		t_BiWeek1.Columns.Add("AdditionLoanCharges")
		t_BiWeek1.Columns.Add("DaysperYear")
		t_BiWeek1.Columns.Add("Duration")
		t_BiWeek1.Columns.Add("DurationType")
		t_BiWeek1.Columns.Add("ExtraPay")
		t_BiWeek1.Columns.Add("FinalPayment")
		t_BiWeek1.Columns.Add("FinanceCharge")
		t_BiWeek1.Columns.Add("InterestRate")
		t_BiWeek1.Columns.Add("LoanofYear")
		t_BiWeek1.Columns.Add("m_pppayments")
		t_BiWeek1.Columns.Add("NumPaymentperYear")
		t_BiWeek1.Columns.Add("Payments")
		t_BiWeek1.Columns.Add("PrepaidInterest")
		t_BiWeek1.Columns.Add("PrincipalAmount")
		t_BiWeek1.Columns.Add("RegularPayment")
		t_BiWeek1.Columns.Add("TotalofPayment")
		t_BiWeek1.Columns.Add("TotalPay")

		t_BiWeek2.Columns.Add("AddPrincipalPortion")
		t_BiWeek2.Columns.Add("Date")
		t_BiWeek2.Columns.Add("Interest")
		t_BiWeek2.Columns.Add("InterestPortion")
		t_BiWeek2.Columns.Add("InterestRate")
		t_BiWeek2.Columns.Add("Payment")
		t_BiWeek2.Columns.Add("Principal")
		t_BiWeek2.Columns.Add("PrincipalPortion")
		t_BiWeek2.Columns.Add("RemainInterest")
		t_BiWeek2.Columns.Add("RemainPrincipal")

		' A missing bi-weekly schedule skips the summary and the per-period rows. The jump goes to
		' BiWeeklyCancel, which still adds both tables empty.
		If Me.m_formBiweek.tmp_Schedule Is Nothing Then
			GoTo BiWeeklyCancel
		End If

		a_Data5(0) = Me.m_formBiweek.tmp_Schedule.AdditionLoanCharges
		a_Data5(1) = Me.m_formBiweek.tmp_Schedule.DaysperYear
		a_Data5(2) = Me.m_formBiweek.tmp_Schedule.Duration
		a_Data5(3) = Me.m_formBiweek.tmp_Schedule.DurationType
		a_Data5(4) = Me.m_formBiweek.tmp_Schedule.ExtraPay
		a_Data5(5) = Me.m_formBiweek.tmp_Schedule.FinalPayment
		a_Data5(6) = Me.m_formBiweek.tmp_Schedule.FinanceCharge
		a_Data5(7) = Me.m_formBiweek.tmp_Schedule.InterestRate
		a_Data5(8) = Me.m_formBiweek.tmp_Schedule.LoanofYear
		a_Data5(9) = Me.m_formBiweek.tmp_Schedule.m_pppayments
		a_Data5(10) = Me.m_formBiweek.tmp_Schedule.NumPaymentPerYear
		a_Data5(11) = Me.m_formBiweek.tmp_Schedule.Payments
		a_Data5(12) = Me.m_formBiweek.tmp_Schedule.PrepaidInterest
		a_Data5(13) = Me.m_formBiweek.tmp_Schedule.PrincipalAmount
		a_Data5(14) = Me.m_formBiweek.tmp_Schedule.RegularPayment
		a_Data5(15) = Me.m_formBiweek.tmp_Schedule.TotalofPayment
		a_Data5(16) = Me.m_formBiweek.tmp_Schedule.TotalPay

		' The summary row is added before m_Result is checked, so it survives even if no period
		' rows exist.
		t_BiWeek1.Rows.Add(a_Data5)

		' With no m_Result, BiWeek2 is added with columns but no rows.
		If Me.m_formBiweek.tmp_Schedule.m_Result Is Nothing Then GoTo BiWeeklyCancel

		' a_Data6 is the reusable bi-weekly per-period buffer, with 10 slots for the 10 schedule
		' columns.
		Dim a_Data6(9) As Object

		' The loop adds one row per schedule entry, from index 0 to Length - 1. It adds none for
		' an empty array.
		For i = 0 To Me.m_formBiweek.tmp_Schedule.m_Result.Length - 1
			a_Data6(0) = Me.m_formBiweek.tmp_Schedule.m_Result(i).AddPrincipalPortion
			a_Data6(1) = Me.m_formBiweek.tmp_Schedule.m_Result(i).Date
			a_Data6(2) = Me.m_formBiweek.tmp_Schedule.m_Result(i).Interest
			a_Data6(3) = Me.m_formBiweek.tmp_Schedule.m_Result(i).InterestPortion
			a_Data6(4) = Me.m_formBiweek.tmp_Schedule.m_Result(i).InterestRate
			a_Data6(5) = Me.m_formBiweek.tmp_Schedule.m_Result(i).Payment
			a_Data6(6) = Me.m_formBiweek.tmp_Schedule.m_Result(i).Principal
			a_Data6(7) = Me.m_formBiweek.tmp_Schedule.m_Result(i).PrincipalPortion
			a_Data6(8) = Me.m_formBiweek.tmp_Schedule.m_Result(i).RemainInterest
			a_Data6(9) = Me.m_formBiweek.tmp_Schedule.m_Result(i).RemainPrincipal
			t_BiWeek2.Rows.Add(a_Data6)
		Next

' Every bi-weekly path reaches this label, so BiWeek1 and BiWeek2 always follow BiWeek in the
' dataset.
BiWeeklyCancel:
		m_DataSet.Tables.Add(t_BiWeek1)
		m_DataSet.Tables.Add(t_BiWeek2)

		' The interest-only section follows the same three-table layout, with 14 input columns.
		t_InterestOnly = New Data.DataTable("InterestOnly")
		t_InterestOnly1 = New Data.DataTable("InterestOnly1")
		t_InterestOnly2 = New Data.DataTable("InterestOnly2")

		' a_Data2 had no bounds until now. ReDim gives it 14 slots, indexes 0 to 13, matching the
		' 14 interest-only input columns.
		ReDim a_Data2(13)

		t_InterestOnly.Columns.Add("Changed")
		t_InterestOnly.Columns.Add("AdditionLoanCharges")
		t_InterestOnly.Columns.Add("AnnualInterestRate")
		t_InterestOnly.Columns.Add("Borrower")
		t_InterestOnly.Columns.Add("Comment")
		t_InterestOnly.Columns.Add("Company")
		t_InterestOnly.Columns.Add("DateFirstPayment")
		t_InterestOnly.Columns.Add("DurationType")
		t_InterestOnly.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_InterestOnly.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_InterestOnly.Columns.Add("PrepaidInterest")
		t_InterestOnly.Columns.Add("PrepareBy")
		t_InterestOnly.Columns.Add("PrincipalAmount")
		t_InterestOnly.Columns.Add("Regular_Payment")

		' Slot 0 comes from the form and slots 1 to 13 come from tmp_InterestOnly_Amortization.
		' That object must exist, because it is not checked for Nothing.
		a_Data2(0) = Me.m_formInterestOnly.Changed
		a_Data2(1) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.AdditionLoanCharges
		a_Data2(2) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.AnnualInterestRate
		a_Data2(3) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.Borrower
		a_Data2(4) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.Comment
		a_Data2(5) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.Company
		a_Data2(6) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.DateFirstPayment
		a_Data2(7) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.DurationType
		a_Data2(8) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.NumPaymentperYear
		a_Data2(9) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.NumYearofLoan
		a_Data2(10) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.PrepaidInterest
		a_Data2(11) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.PrepareBy
		a_Data2(12) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.PrincipalAmount
		a_Data2(13) = Me.m_formInterestOnly.tmp_InterestOnly_Amortization.Regular_Payment


		' The array has exactly 14 elements for 14 columns, so Rows.Add fills every column and
		' does not throw on length.
		t_InterestOnly.Rows.Add(a_Data2)

		m_DataSet.Tables.Add(t_InterestOnly)

		' a_Data7 holds the 17 interest-only summary values, in the shared summary column order.
		Dim a_Data7(16) As Object

		t_InterestOnly1.Columns.Add("AdditionLoanCharges")
		t_InterestOnly1.Columns.Add("DaysperYear")
		t_InterestOnly1.Columns.Add("Duration")
		t_InterestOnly1.Columns.Add("DurationType")
		t_InterestOnly1.Columns.Add("ExtraPay")
		t_InterestOnly1.Columns.Add("FinalPayment")
		t_InterestOnly1.Columns.Add("FinanceCharge")
		t_InterestOnly1.Columns.Add("InterestRate")
		t_InterestOnly1.Columns.Add("LoanofYear")
		t_InterestOnly1.Columns.Add("m_pppayments")
		t_InterestOnly1.Columns.Add("NumPaymentperYear")
		t_InterestOnly1.Columns.Add("Payments")
		t_InterestOnly1.Columns.Add("PrepaidInterest")
		t_InterestOnly1.Columns.Add("PrincipalAmount")
		t_InterestOnly1.Columns.Add("RegularPayment")
		t_InterestOnly1.Columns.Add("TotalofPayment")
		t_InterestOnly1.Columns.Add("TotalPay")

		t_InterestOnly2.Columns.Add("AddPrincipalPortion")
		t_InterestOnly2.Columns.Add("Date")
		t_InterestOnly2.Columns.Add("Interest")
		t_InterestOnly2.Columns.Add("InterestPortion")
		t_InterestOnly2.Columns.Add("InterestRate")
		t_InterestOnly2.Columns.Add("Payment")
		t_InterestOnly2.Columns.Add("Principal")
		t_InterestOnly2.Columns.Add("PrincipalPortion")
		t_InterestOnly2.Columns.Add("RemainInterest")
		t_InterestOnly2.Columns.Add("RemainPrincipal")

		' With no interest-only schedule, the code jumps to InterestOnly_Cancel, and both schedule
		' tables are added empty.
		If Me.m_formInterestOnly.tmp_Schedule Is Nothing Then
			GoTo InterestOnly_Cancel
		End If

		a_Data7(0) = Me.m_formInterestOnly.tmp_Schedule.AdditionLoanCharges
		a_Data7(1) = Me.m_formInterestOnly.tmp_Schedule.DaysperYear
		a_Data7(2) = Me.m_formInterestOnly.tmp_Schedule.Duration
		a_Data7(3) = Me.m_formInterestOnly.tmp_Schedule.DurationType
		a_Data7(4) = Me.m_formInterestOnly.tmp_Schedule.ExtraPay
		a_Data7(5) = Me.m_formInterestOnly.tmp_Schedule.FinalPayment
		a_Data7(6) = Me.m_formInterestOnly.tmp_Schedule.FinanceCharge
		a_Data7(7) = Me.m_formInterestOnly.tmp_Schedule.InterestRate
		a_Data7(8) = Me.m_formInterestOnly.tmp_Schedule.LoanofYear
		a_Data7(9) = Me.m_formInterestOnly.tmp_Schedule.m_pppayments
		a_Data7(10) = Me.m_formInterestOnly.tmp_Schedule.NumPaymentPerYear
		a_Data7(11) = Me.m_formInterestOnly.tmp_Schedule.Payments
		a_Data7(12) = Me.m_formInterestOnly.tmp_Schedule.PrepaidInterest
		a_Data7(13) = Me.m_formInterestOnly.tmp_Schedule.PrincipalAmount
		a_Data7(14) = Me.m_formInterestOnly.tmp_Schedule.RegularPayment
		a_Data7(15) = Me.m_formInterestOnly.tmp_Schedule.TotalofPayment
		a_Data7(16) = Me.m_formInterestOnly.tmp_Schedule.TotalPay

		' The summary row is stored before the per-period results are checked.
		t_InterestOnly1.Rows.Add(a_Data7)

		' A missing m_Result array leaves InterestOnly2 empty, while InterestOnly1 keeps its
		' summary row.
		If Me.m_formInterestOnly.tmp_Schedule.m_Result Is Nothing Then GoTo InterestOnly_Cancel

		Dim a_Data8(9) As Object

		' a_Data8, declared just above, is overwritten on each pass. Rows.Add keeps each row's
		' values separately.
		For i = 0 To Me.m_formInterestOnly.tmp_Schedule.m_Result.Length - 1
			a_Data8(0) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).AddPrincipalPortion
			a_Data8(1) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).Date
			a_Data8(2) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).Interest
			a_Data8(3) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).InterestPortion
			a_Data8(4) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).InterestRate
			a_Data8(5) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).Payment
			a_Data8(6) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).Principal
			a_Data8(7) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).PrincipalPortion
			a_Data8(8) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).RemainInterest
			a_Data8(9) = Me.m_formInterestOnly.tmp_Schedule.m_Result(i).RemainPrincipal
			t_InterestOnly2.Rows.Add(a_Data8)
		Next

' All interest-only paths converge here, keeping the three-table order for this loan type.
InterestOnly_Cancel:
		m_DataSet.Tables.Add(t_InterestOnly1)
		m_DataSet.Tables.Add(t_InterestOnly2)

		' Extra Princiapl Payment amortization table

		t_ExtraPrincipal = New Data.DataTable("ExtraPrincipal")
		' The extra-principal section has the widest input table, 21 columns, followed by the
		' usual summary and per-period tables.
		t_ExtraPrincipal1 = New Data.DataTable("ExtraPrincipal1")
		t_ExtraPrincipal2 = New Data.DataTable("ExtraPrincipal2")

		' a_Data10 has 21 slots, indexes 0 to 20, one for each extra-principal input column added
		' next.
		Dim a_Data10(20) As Object

		t_ExtraPrincipal.Columns.Add("Changed")
		t_ExtraPrincipal.Columns.Add("AdditionLoanCharges")
		t_ExtraPrincipal.Columns.Add("AnnualInterestRate")
		t_ExtraPrincipal.Columns.Add("Borrower")
		t_ExtraPrincipal.Columns.Add("Comment")
		t_ExtraPrincipal.Columns.Add("Company")
		t_ExtraPrincipal.Columns.Add("DateFirstPayment")
		t_ExtraPrincipal.Columns.Add("DurationType")
		t_ExtraPrincipal.Columns.Add("ExtraPay")
		t_ExtraPrincipal.Columns.Add("ExtraPrincipal")
		t_ExtraPrincipal.Columns.Add("ExtraType")
		t_ExtraPrincipal.Columns.Add("InterestSave")
		t_ExtraPrincipal.Columns.Add("MonthlyPay")
		t_ExtraPrincipal.Columns.Add("NumofPayments")
		' These two counts are typed UInt32, like the others. An unconvertible value makes
		' Rows.Add throw an ArgumentException.
		t_ExtraPrincipal.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_ExtraPrincipal.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_ExtraPrincipal.Columns.Add("PrepaidInterest")
		t_ExtraPrincipal.Columns.Add("PrepareBy")
		t_ExtraPrincipal.Columns.Add("PrincipalAmount")
		t_ExtraPrincipal.Columns.Add("Regular_Payment")
		t_ExtraPrincipal.Columns.Add("TotalPay")

		' Changed is read from the form and the remaining 20 values from
		' tmp_ExtraPrincipal_Amortization. That object must not be Nothing, since it is not
		' checked.
		a_Data10(0) = Me.m_formFormExtraPrincipalPayment.Changed
		a_Data10(1) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.AdditionLoanCharges
		a_Data10(2) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.AnnualInterestRate
		a_Data10(3) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Borrower
		a_Data10(4) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Comment
		a_Data10(5) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Company
		a_Data10(6) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.DateFirstPayment
		a_Data10(7) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.DurationType
		a_Data10(8) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.ExtraPay
		a_Data10(9) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.ExtraPrincipal
		a_Data10(10) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.ExtraType
		a_Data10(11) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.InterestSave
		a_Data10(12) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.MonthlyPay
		a_Data10(13) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.NumofPayments
		a_Data10(14) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.NumPaymentperYear
		a_Data10(15) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.NumYearofLoan
		a_Data10(16) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.PrepaidInterest
		a_Data10(17) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.PrepareBy
		a_Data10(18) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.PrincipalAmount
		a_Data10(19) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Regular_Payment
		' TotalPay is evaluated with empty parentheses and fills slot 20, the last input column.
		a_Data10(20) = Me.m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.TotalPay()

		' The 21-element array matches the 21 columns exactly.
		t_ExtraPrincipal.Rows.Add(a_Data10)

		m_DataSet.Tables.Add(t_ExtraPrincipal)

		' a_Data11 holds the 17 extra-principal summary values, in the shared summary column
		' order.
		Dim a_Data11(16) As Object


		t_ExtraPrincipal1.Columns.Add("AdditionLoanCharges")
		t_ExtraPrincipal1.Columns.Add("DaysperYear")
		t_ExtraPrincipal1.Columns.Add("Duration")
		t_ExtraPrincipal1.Columns.Add("DurationType")
		t_ExtraPrincipal1.Columns.Add("ExtraPay")
		t_ExtraPrincipal1.Columns.Add("FinalPayment")
		t_ExtraPrincipal1.Columns.Add("FinanceCharge")
		t_ExtraPrincipal1.Columns.Add("InterestRate")
		t_ExtraPrincipal1.Columns.Add("LoanofYear")
		t_ExtraPrincipal1.Columns.Add("m_pppayments")
		t_ExtraPrincipal1.Columns.Add("NumPaymentperYear")
		t_ExtraPrincipal1.Columns.Add("Payments")
		t_ExtraPrincipal1.Columns.Add("PrepaidInterest")
		t_ExtraPrincipal1.Columns.Add("PrincipalAmount")
		t_ExtraPrincipal1.Columns.Add("RegularPayment")
		t_ExtraPrincipal1.Columns.Add("TotalofPayment")
		t_ExtraPrincipal1.Columns.Add("TotalPay")

		t_ExtraPrincipal2.Columns.Add("AddPrincipalPortion")
		t_ExtraPrincipal2.Columns.Add("Date")
		t_ExtraPrincipal2.Columns.Add("Interest")
		t_ExtraPrincipal2.Columns.Add("InterestPortion")
		t_ExtraPrincipal2.Columns.Add("InterestRate")
		t_ExtraPrincipal2.Columns.Add("Payment")
		t_ExtraPrincipal2.Columns.Add("Principal")
		t_ExtraPrincipal2.Columns.Add("PrincipalPortion")
		t_ExtraPrincipal2.Columns.Add("RemainInterest")
		t_ExtraPrincipal2.Columns.Add("RemainPrincipal")

		' With no schedule on this form, the code jumps to ExtralPrincipal_Cancel, and both
		' schedule tables are added without rows.
		If Me.m_formFormExtraPrincipalPayment.tmp_Schedule Is Nothing Then GoTo ExtralPrincipal_Cancel

		a_Data11(0) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.AdditionLoanCharges
		a_Data11(1) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.DaysperYear
		a_Data11(2) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.Duration
		a_Data11(3) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.DurationType
		a_Data11(4) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.ExtraPay
		a_Data11(5) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.FinalPayment
		a_Data11(6) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.FinanceCharge
		a_Data11(7) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.InterestRate
		a_Data11(8) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.LoanofYear
		a_Data11(9) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_pppayments
		a_Data11(10) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.NumPaymentPerYear
		a_Data11(11) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.Payments
		a_Data11(12) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.PrepaidInterest
		a_Data11(13) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.PrincipalAmount
		a_Data11(14) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.RegularPayment
		a_Data11(15) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.TotalofPayment
		a_Data11(16) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.TotalPay

		' The summary row is added before m_Result is checked.
		t_ExtraPrincipal1.Rows.Add(a_Data11)

		' A missing m_Result array leaves ExtraPrincipal2 empty.
		If Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result Is Nothing Then GoTo ExtralPrincipal_Cancel

		' a_Data12 is the reusable per-period buffer for this loan type.
		Dim a_Data12(9) As Object

		' One row is added per schedule entry, in array order. An empty array adds none.
		For i = 0 To Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result.Length - 1
			a_Data12(0) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).AddPrincipalPortion
			a_Data12(1) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).Date
			a_Data12(2) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).Interest
			a_Data12(3) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).InterestPortion
			a_Data12(4) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).InterestRate
			a_Data12(5) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).Payment
			a_Data12(6) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).Principal
			a_Data12(7) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).PrincipalPortion
			a_Data12(8) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).RemainInterest
			a_Data12(9) = Me.m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(i).RemainPrincipal
			t_ExtraPrincipal2.Rows.Add(a_Data12)
		Next

' All extra-principal paths meet here, so its summary and per-period tables are always present.
ExtralPrincipal_Cancel:
		m_DataSet.Tables.Add(t_ExtraPrincipal1)
		m_DataSet.Tables.Add(t_ExtraPrincipal2)

		' The variable-principal section uses the three-table layout, with 19 input columns.
		t_VariablePrincipal = New Data.DataTable("VariablePrincipal")
		t_VariablePrincipal1 = New Data.DataTable("VariablePrincipal1")
		t_VariablePrincipal2 = New Data.DataTable("VariablePrincipal2")

		' a_Data4 has 19 slots for the 19 variable-principal input columns. It is a different
		' buffer from r_Data4, which the balloon loop used.
		Dim a_Data4(18) As Object

		t_VariablePrincipal.Columns.Add("Changed")
		t_VariablePrincipal.Columns.Add("AdditionLoanCharges")
		t_VariablePrincipal.Columns.Add("AddPrincipalPayment")
		t_VariablePrincipal.Columns.Add("AnnualInterestRate")
		t_VariablePrincipal.Columns.Add("Borrower")
		t_VariablePrincipal.Columns.Add("Comment")
		t_VariablePrincipal.Columns.Add("Company")
		t_VariablePrincipal.Columns.Add("DateFirstPayment")
		t_VariablePrincipal.Columns.Add("DurationType")
		t_VariablePrincipal.Columns.Add("InterestSave")
		t_VariablePrincipal.Columns.Add("KnowType")
		t_VariablePrincipal.Columns.Add("MonthlyPayment")
		t_VariablePrincipal.Columns.Add("NumofPayments")
		t_VariablePrincipal.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_VariablePrincipal.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_VariablePrincipal.Columns.Add("PrepaidInterest")
		t_VariablePrincipal.Columns.Add("PrepareBy")
		t_VariablePrincipal.Columns.Add("PrincipalAmount")
		t_VariablePrincipal.Columns.Add("Regular_Payment")

		' Changed comes from the form and slots 1 to 18 come from
		' tmp_VariablePrincipal_Amortization. Slot 2 is AddPrincipalPayment, matching the third
		' column.
		a_Data4(0) = Me.m_formFormVariablePrincipalPayment.Changed
		a_Data4(1) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.AdditionLoanCharges
		a_Data4(2) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.AddPrincipalPayment
		a_Data4(3) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.AnnualInterestRate
		a_Data4(4) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Borrower
		a_Data4(5) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Comment
		a_Data4(6) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Company
		a_Data4(7) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.DateFirstPayment
		a_Data4(8) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.DurationType
		a_Data4(9) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.InterestSave
		a_Data4(10) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.KnowType
		a_Data4(11) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.MonthlyPayment
		a_Data4(12) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.NumofPayments
		a_Data4(13) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.NumPaymentperYear
		a_Data4(14) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.NumYearofLoan
		a_Data4(15) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.PrepaidInterest
		a_Data4(16) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.PrepareBy
		a_Data4(17) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.PrincipalAmount
		a_Data4(18) = Me.m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Regular_Payment

		' The array length equals the column count, 19.
		t_VariablePrincipal.Rows.Add(a_Data4)

		m_DataSet.Tables.Add(t_VariablePrincipal)

		' a_Data13 holds the 17 variable-principal summary values, in the shared summary column
		' order.
		Dim a_Data13(16) As Object

		t_VariablePrincipal1.Columns.Add("AdditionLoanCharges")
		t_VariablePrincipal1.Columns.Add("DaysperYear")
		t_VariablePrincipal1.Columns.Add("Duration")
		t_VariablePrincipal1.Columns.Add("DurationType")
		t_VariablePrincipal1.Columns.Add("ExtraPay")
		t_VariablePrincipal1.Columns.Add("FinalPayment")
		t_VariablePrincipal1.Columns.Add("FinanceCharge")
		t_VariablePrincipal1.Columns.Add("InterestRate")
		t_VariablePrincipal1.Columns.Add("LoanofYear")
		t_VariablePrincipal1.Columns.Add("m_pppayments")
		t_VariablePrincipal1.Columns.Add("NumPaymentperYear")
		t_VariablePrincipal1.Columns.Add("Payments")
		t_VariablePrincipal1.Columns.Add("PrepaidInterest")
		t_VariablePrincipal1.Columns.Add("PrincipalAmount")
		t_VariablePrincipal1.Columns.Add("RegularPayment")
		t_VariablePrincipal1.Columns.Add("TotalofPayment")
		t_VariablePrincipal1.Columns.Add("TotalPay")

		t_VariablePrincipal2.Columns.Add("AddPrincipalPortion")
		t_VariablePrincipal2.Columns.Add("Date")
		t_VariablePrincipal2.Columns.Add("Interest")
		t_VariablePrincipal2.Columns.Add("InterestPortion")
		t_VariablePrincipal2.Columns.Add("InterestRate")
		t_VariablePrincipal2.Columns.Add("Payment")
		t_VariablePrincipal2.Columns.Add("Principal")
		t_VariablePrincipal2.Columns.Add("PrincipalPortion")
		t_VariablePrincipal2.Columns.Add("RemainInterest")
		t_VariablePrincipal2.Columns.Add("RemainPrincipal")

		' With no schedule, the code jumps to VariablePrincipal_Cancel, and the two schedule
		' tables are added empty.
		If Me.m_formFormVariablePrincipalPayment.tmp_Schedule Is Nothing Then GoTo VariablePrincipal_Cancel

		a_Data13(0) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.AdditionLoanCharges
		a_Data13(1) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.DaysperYear
		a_Data13(2) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.Duration
		a_Data13(3) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.DurationType
		a_Data13(4) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.ExtraPay
		a_Data13(5) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.FinalPayment
		a_Data13(6) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.FinanceCharge
		a_Data13(7) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.InterestRate
		a_Data13(8) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.LoanofYear
		a_Data13(9) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_pppayments
		a_Data13(10) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.NumPaymentPerYear
		a_Data13(11) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.Payments
		a_Data13(12) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.PrepaidInterest
		a_Data13(13) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.PrincipalAmount
		a_Data13(14) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.RegularPayment
		a_Data13(15) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.TotalofPayment
		a_Data13(16) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.TotalPay

		' The summary row is stored before m_Result is checked.
		t_VariablePrincipal1.Rows.Add(a_Data13)

		' A missing m_Result array leaves VariablePrincipal2 without rows.
		If Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result Is Nothing Then GoTo VariablePrincipal_Cancel

		' a_Data14 is reused for each period row.
		Dim a_Data14(9) As Object

		' The loop runs over each m_Result entry from index 0 to Length - 1 and adds one row per
		' entry.
		For i = 0 To Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result.Length - 1
			a_Data14(0) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).AddPrincipalPortion
			a_Data14(1) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).Date
			a_Data14(2) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).Interest
			a_Data14(3) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).InterestPortion
			a_Data14(4) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).InterestRate
			a_Data14(5) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).Payment
			a_Data14(6) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).Principal
			a_Data14(7) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).PrincipalPortion
			a_Data14(8) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).RemainInterest
			a_Data14(9) = Me.m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(i).RemainPrincipal
			t_VariablePrincipal2.Rows.Add(a_Data14)
		Next

' Every variable-principal path reaches this label before the quick tables are built.
VariablePrincipal_Cancel:
		m_DataSet.Tables.Add(t_VariablePrincipal1)
		m_DataSet.Tables.Add(t_VariablePrincipal2)

		' The quick type has only two tables and no schedule check. Both its rows are always
		' written, and the form and its amortization object must both exist.
		t_Quick = New Data.DataTable("Quick")
		t_Quick1 = New Data.DataTable("Quick1")


		' a_Data15 has 15 slots for the 15 quick input columns, the last one named Unkonw.
		Dim a_Data15(14) As Object

		t_Quick.Columns.Add("Changed")
		t_Quick.Columns.Add("AdditionLoanCharges")
		t_Quick.Columns.Add("AnnualInterestRate")
		t_Quick.Columns.Add("Borrower")
		t_Quick.Columns.Add("Comment")
		t_Quick.Columns.Add("Company")
		t_Quick.Columns.Add("DateFirstPayment")
		t_Quick.Columns.Add("DurationType")
		t_Quick.Columns.Add("NumPaymentperYear", System.Type.GetType("System.UInt32"))
		t_Quick.Columns.Add("NumYearofLoan", System.Type.GetType("System.UInt32"))
		t_Quick.Columns.Add("PrepaidInterest")
		t_Quick.Columns.Add("PrepareBy")
		t_Quick.Columns.Add("PrincipalAmount")
		t_Quick.Columns.Add("Regular_Payment")
		' Column names are written into the XML exactly as spelled. This column is Unkonw, while
		' Quick1 uses Unknow, so they are two distinct names in the file.
		t_Quick.Columns.Add("Unkonw")

		a_Data15(0) = Me.m_formFormQuick.Changed
		a_Data15(1) = Me.m_formFormQuick.tmp_Quick_Amortization.AdditionLoanCharges
		a_Data15(2) = Me.m_formFormQuick.tmp_Quick_Amortization.AnnualInterestRate
		a_Data15(3) = Me.m_formFormQuick.tmp_Quick_Amortization.Borrower
		a_Data15(4) = Me.m_formFormQuick.tmp_Quick_Amortization.Comment
		a_Data15(5) = Me.m_formFormQuick.tmp_Quick_Amortization.Company
		a_Data15(6) = Me.m_formFormQuick.tmp_Quick_Amortization.DateFirstPayment
		a_Data15(7) = Me.m_formFormQuick.tmp_Quick_Amortization.DurationType
		a_Data15(8) = Me.m_formFormQuick.tmp_Quick_Amortization.NumPaymentperYear
		a_Data15(9) = Me.m_formFormQuick.tmp_Quick_Amortization.NumYearofLoan
		a_Data15(10) = Me.m_formFormQuick.tmp_Quick_Amortization.PrepaidInterest
		a_Data15(11) = Me.m_formFormQuick.tmp_Quick_Amortization.PrepareBy
		a_Data15(12) = Me.m_formFormQuick.tmp_Quick_Amortization.PrincipalAmount
		a_Data15(13) = Me.m_formFormQuick.tmp_Quick_Amortization.Regular_Payment
		' The amortization object's Unknown value fills slot 14, the Unkonw column.
		a_Data15(14) = Me.m_formFormQuick.tmp_Quick_Amortization.Unknown

		t_Quick.Rows.Add(a_Data15)

		m_DataSet.Tables.Add(t_Quick)

		' a_Data16 has 9 slots for Quick1's 9 columns. Unlike the other summary tables, these
		' values come from the quick form's own m_ fields.
		Dim a_Data16(8) As Object

		' Quick1's columns follow their own order, which differs from the summary tables of the
		' other loan types. Slot n below must match column n.
		t_Quick1.Columns.Add("NumberPaymentperYear")
		t_Quick1.Columns.Add("Unknow")
		t_Quick1.Columns.Add("Principal")
		t_Quick1.Columns.Add("PrePaidInterest")
		t_Quick1.Columns.Add("AdditionalCharge")
		t_Quick1.Columns.Add("Rate")
		t_Quick1.Columns.Add("DurationType")
		t_Quick1.Columns.Add("Duration")
		t_Quick1.Columns.Add("Payment")

		a_Data16(0) = Me.m_formFormQuick.m_NumberPaymentperYear
		a_Data16(1) = Me.m_formFormQuick.m_Unknow
		a_Data16(2) = Me.m_formFormQuick.m_Principal
		a_Data16(3) = Me.m_formFormQuick.m_PrePaidInterest
		a_Data16(4) = Me.m_formFormQuick.m_AdditionalCharge
		a_Data16(5) = Me.m_formFormQuick.m_Rate
		a_Data16(6) = Me.m_formFormQuick.m_DurationType
		a_Data16(7) = Me.m_formFormQuick.m_Duration
		a_Data16(8) = Me.m_formFormQuick.m_Payment

		' The nine values fill the nine columns. The table always has exactly one row.
		t_Quick1.Rows.Add(a_Data16)

		' Quick1 is the last table added, so it is the last table written to the file.
		m_DataSet.Tables.Add(t_Quick1)

		' WriteSchema embeds the XSD inline, so the UInt32 column types and all table definitions
		' travel with the data. WriteXml with a file name creates the file or overwrites an
		' existing one. Any I/O error propagates out of this method.
		m_DataSet.WriteXml(t_FileName, System.Data.XmlWriteMode.WriteSchema)
		' The MRU entry is added only after WriteXml has returned. A failed write throws first and
		' leaves the list unchanged.
		m_MRUManager.Add(t_FileName)

		' Clear data set changed flag
		m_formballoon.m_Modify = False
		' The modified flags are cleared only after a successful write, so a failed save leaves
		' every form still marked as modified. All seven forms are reset, starting with the
		' balloon form on the line above.
		m_formBiweek.m_Modify = False
		m_formFormExtraPrincipalPayment.m_Modify = False
		m_formFormQuick.m_Modify = False
		m_formFormVariablePrincipalPayment.m_Modify = False
		m_formInterestOnly.m_Modify = False
		m_formregular.m_Modify = False

		' There is no path that returns False. Any failure surfaces as an exception before this
		' point, and the file, the MRU list and the flags are then left as the failure found them.
		Return True

	End Function

End Class
