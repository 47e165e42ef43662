' Restores the state of seven forms from an XML file. GetData reads the file into a DataSet using
' the schema stored inside it and checks a Globe table for the expected version and author. It
' then copies named columns into each form's pending amortization inputs and schedule. Each form
' with a schedule uses three tables: the base name holds inputs in row 0, the name ending in 1
' holds a schedule summary in row 0, and the name ending in 2 holds one row per schedule line.
' Quick uses only Quick and Quick1. Sections run in a fixed order and write straight into the
' forms, so a failure partway leaves earlier forms loaded and later ones untouched.
Option Strict Off
Option Explicit On
Imports System.Xml
Imports VelleDex

Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Implements IMRUClient


	''' <summary>
	''' Returns True only when the header check and every section load without an exception. It
	''' returns False after showing a message box if the header values do not match or if anything
	''' throws. There is no rollback: values already assigned to earlier forms, and any ReUpdate
	''' calls already made, stay in place when a later section fails. A False result only means the
	''' load did not finish, not that nothing changed.
	''' </summary>
	Private Function GetData(ByVal t_FileName As String) As Boolean

		' Holds every table read from the file. The tables and their column types come from the
		' schema embedded in the file, so the names used below must match that schema exactly.
		Dim ds As New DataSet("EAW70")
        ' Shared row index for all six schedule loops. Because it is a Short, each loop can
        ' address at most 32767 schedule lines.
        Dim iRow As Short


		' Everything from opening the file to the last Quick1 field sits inside this Try. A
		' missing file, malformed XML, a missing table, an empty table or an unconvertible cell
		' all end in the same Catch below.
		Try

			' These reader settings shape how the file is parsed before any data reaches the
			' DataSet.
			Dim readerSettings As New XmlReaderSettings()
			' With Prohibit, a file that contains a DTD makes the reader throw an XmlException.
			' That lands in the Catch and is reported like any other format error.
			readerSettings.DtdProcessing = DtdProcessing.Prohibit
			' With no resolver set, the reader does not fetch any external resource the XML might
			' reference.
			readerSettings.XmlResolver = Nothing
			' The Using block closes the file as soon as ReadXml returns or throws, so the handle
			' is released before the rest of the method runs.
			Using reader As XmlReader = XmlReader.Create(t_FileName, readerSettings)
				' ReadSchema builds the tables from the inline schema and then loads the rows. A
				' file whose schema lacks one of the tables named below gives Nothing from
				' ds.Tables(name), and the first access to it throws into the Catch.
				ds.ReadXml(reader, XmlReadMode.ReadSchema)
			End Using

			Dim Version As String
			' Row 0 of Globe must exist, otherwise Rows(0) throws. Option Strict Off lets the
			' Object cell be assigned to a String without an explicit conversion.
			Version = ds.Tables("Globe").Rows(0)("Version")
			' This is an exact string comparison, so a file whose Version reads "7" or "7.00" is
			' rejected.
			If Version <> "7.0" Then
				MessageBox.Show("File Format Error.")
				' Both header checks run before any form is touched, so rejecting the file here
				' leaves all forms exactly as they were.
				GetData = False
				Exit Function
			End If
			' The Version variable is reused to hold the Author cell from the same Globe row.
			Version = ds.Tables("Globe").Rows(0)("Author")
			' The author must equal this fixed text character for character; any other value is
			' treated as a format error.
			If Version <> "Alex Morgan" Then
				MessageBox.Show("File Format Error.")
				GetData = False
				Exit Function
			End If


			'///////////////////////////////////////////////////////
			'//For  Regular
			'///////////////////////////////////////////////////////

			m_formregular.Changed = CBool(ds.Tables("Regular").Rows(0)("Changed"))
			' Regular inputs come from row 0 of the Regular table; Changed has already been copied
			' just above. Each conversion throws on a DBNull or unparsable cell, which aborts the
			' whole load with the forms before this one already updated.
			m_formregular.tmp_Regular_Amortization.AdditionLoanCharges = CDec(ds.Tables("Regular").Rows(0)("AdditionLoanCharges"))
			m_formregular.tmp_Regular_Amortization.AnnualInterestRate = CDec(ds.Tables("Regular").Rows(0)("AnnualInterestRate"))
			m_formregular.tmp_Regular_Amortization.Borrower = CStr(ds.Tables("Regular").Rows(0)("Borrower"))
			m_formregular.tmp_Regular_Amortization.Comment = CStr(ds.Tables("Regular").Rows(0)("Comment"))
			m_formregular.tmp_Regular_Amortization.Company = CStr(ds.Tables("Regular").Rows(0)("Company"))
			' CDate accepts a Date cell or text that parses as a date under the current culture;
			' anything else throws into the Catch.
			m_formregular.tmp_Regular_Amortization.DateFirstPayment = CDate(ds.Tables("Regular").Rows(0)("DateFirstPayment"))
			' CUInt throws an OverflowException for negative values. A stored -1 therefore fails
			' the load instead of wrapping to a large number.
			m_formregular.tmp_Regular_Amortization.NumPaymentperYear = CUInt(ds.Tables("Regular").Rows(0)("NumPaymentperYear"))
			m_formregular.tmp_Regular_Amortization.NumYearofLoan = CUInt(ds.Tables("Regular").Rows(0)("NumYearofLoan"))
			m_formregular.tmp_Regular_Amortization.PrepaidInterest = CDec(ds.Tables("Regular").Rows(0)("PrepaidInterest"))
			m_formregular.tmp_Regular_Amortization.PrepareBy = CStr(ds.Tables("Regular").Rows(0)("PrepareBy"))
			m_formregular.tmp_Regular_Amortization.PrincipalAmount = CDec(ds.Tables("Regular").Rows(0)("PrincipalAmount"))
			m_formregular.tmp_Regular_Amortization.Regular_Payment = CDec(ds.Tables("Regular").Rows(0)("Regular_Payment"))

            ' If the summary table has no rows, the form gets no schedule at all, and Regular2 is
            ' not consulted even if it holds rows.
            If ds.Tables("Regular1").Rows.Count = 0 Then
                m_formregular.tmp_Schedule = Nothing
            Else
                ' The schedule is sized from the number of detail rows, not from any summary
                ' field. For example, 360 rows in Regular2 give CSchedule(360), and the loop below
                ' fills indices 0 through 359.
                Dim SchedulerNumber As UInt32 = Convert.ToUInt32(ds.Tables("Regular2").Rows.Count)
                ' A new CSchedule replaces whatever schedule the form held before, so no lines
                ' from an earlier load survive.
                m_formregular.tmp_Schedule = New CSchedule(SchedulerNumber)
                ' Summary values come from row 0 of Regular1. Any further rows in that table are
                ' ignored.
                m_formregular.tmp_Schedule.AdditionLoanCharges = CDec(ds.Tables("Regular1").Rows(0)("AdditionLoanCharges"))
                m_formregular.tmp_Schedule.DaysperYear = CInt(ds.Tables("Regular1").Rows(0)("DaysperYear"))
                m_formregular.tmp_Schedule.Duration = CDec(ds.Tables("Regular1").Rows(0)("Duration"))
                m_formregular.tmp_Schedule.DurationType = CInt(ds.Tables("Regular1").Rows(0)("DurationType"))
                m_formregular.tmp_Schedule.ExtraPay = CDec(ds.Tables("Regular1").Rows(0)("ExtraPay"))
                m_formregular.tmp_Schedule.FinalPayment = CDec(ds.Tables("Regular1").Rows(0)("FinalPayment"))
                m_formregular.tmp_Schedule.FinanceCharge = CDec(ds.Tables("Regular1").Rows(0)("FinanceCharge"))
                m_formregular.tmp_Schedule.InterestRate = CDec(ds.Tables("Regular1").Rows(0)("InterestRate"))
                m_formregular.tmp_Schedule.LoanofYear = CInt(ds.Tables("Regular1").Rows(0)("LoanofYear"))
                ' m_pppayments is read with CInt, so a fractional value in the file is rounded
                ' (banker's rounding) rather than rejected.
                m_formregular.tmp_Schedule.m_pppayments = CInt(ds.Tables("Regular1").Rows(0)("m_pppayments"))
                ' Here NumPaymentPerYear is converted with CDec, while the amortization input of
                ' the same meaning uses CUInt. Each conversion function must match its target
                ' property's type.
                m_formregular.tmp_Schedule.NumPaymentPerYear = CDec(ds.Tables("Regular1").Rows(0)("NumPaymentPerYear"))
                m_formregular.tmp_Schedule.Payments = CInt(ds.Tables("Regular1").Rows(0)("Payments"))
                m_formregular.tmp_Schedule.PrepaidInterest = CDec(ds.Tables("Regular1").Rows(0)("PrepaidInterest"))
                m_formregular.tmp_Schedule.PrincipalAmount = CDec(ds.Tables("Regular1").Rows(0)("PrincipalAmount"))
                m_formregular.tmp_Schedule.RegularPayment = CDec(ds.Tables("Regular1").Rows(0)("RegularPayment"))
                m_formregular.tmp_Schedule.TotalofPayment = CDec(ds.Tables("Regular1").Rows(0)("TotalofPayment"))
                m_formregular.tmp_Schedule.TotalPay = CDec(ds.Tables("Regular1").Rows(0)("TotalPay"))
                ' With a summary row but no detail rows, the schedule object keeps its summary
                ' values but m_Result is set to Nothing. In that case this section makes no
                ' ReUpdate call.
                If ds.Tables("Regular2").Rows.Count = 0 Then
                    m_formregular.tmp_Schedule.m_Result = Nothing
                Else
                    ' The upper bound is Count - 1, converted to Short. With more than 32768
                    ' detail rows, CShort overflows and the load ends in the Catch.
                    For iRow = 0 To CShort(ds.Tables("Regular2").Rows.Count - 1)
                        ' Writing m_Result(iRow) relies on the constructor above having given
                        ' m_Result at least as many entries as Regular2 has rows. Each line's ten
                        ' fields are copied from the row with the same index.
                        m_formregular.tmp_Schedule.m_Result(iRow).AddPrincipalPortion = CDec(ds.Tables("Regular2").Rows(iRow)("AddPrincipalPortion"))
                        m_formregular.tmp_Schedule.m_Result(iRow).Date = CDate(ds.Tables("Regular2").Rows(iRow)("Date"))
                        m_formregular.tmp_Schedule.m_Result(iRow).Interest = CDec(ds.Tables("Regular2").Rows(iRow)("Interest"))
                        m_formregular.tmp_Schedule.m_Result(iRow).InterestPortion = CDec(ds.Tables("Regular2").Rows(iRow)("InterestPortion"))
                        m_formregular.tmp_Schedule.m_Result(iRow).InterestRate = CDec(ds.Tables("Regular2").Rows(iRow)("InterestRate"))
                        m_formregular.tmp_Schedule.m_Result(iRow).Payment = CDec(ds.Tables("Regular2").Rows(iRow)("Payment"))
                        m_formregular.tmp_Schedule.m_Result(iRow).Principal = CDec(ds.Tables("Regular2").Rows(iRow)("Principal"))
                        m_formregular.tmp_Schedule.m_Result(iRow).PrincipalPortion = CDec(ds.Tables("Regular2").Rows(iRow)("PrincipalPortion"))
                        m_formregular.tmp_Schedule.m_Result(iRow).RemainInterest = CDec(ds.Tables("Regular2").Rows(iRow)("RemainInterest"))
                        m_formregular.tmp_Schedule.m_Result(iRow).RemainPrincipal = CDec(ds.Tables("Regular2").Rows(iRow)("RemainPrincipal"))
                    Next
                    ' ReUpdate runs only after every detail row has been copied. For this form it
                    ' is reached only when both Regular1 and Regular2 have rows.
                    m_formregular.ReUpdate()
                End If
            End If


            '///////////////////////////////////////////////////////'

            '//For BalloonForm
            '///////////////////////////////////////////////////////'

            m_formballoon.Changed = CBool(ds.Tables("Balloon").Rows(0)("Changed"))
			' Balloon inputs come from row 0 of the Balloon table and follow the same pattern as
			' Regular, with extra balloon-specific columns.
			m_formballoon.tmp_Balloon_Amortization.AdditionLoanCharges = CDec(ds.Tables("Balloon").Rows(0)("AdditionLoanCharges"))
			m_formballoon.tmp_Balloon_Amortization.AmountofPayment = CDec(ds.Tables("Balloon").Rows(0)("AmountofPayment"))
			m_formballoon.tmp_Balloon_Amortization.AnnualInterestRate = CDec(ds.Tables("Balloon").Rows(0)("AnnualInterestRate"))
			' BalloonPayment (Decimal) and BalloonPayments (Integer, next line) are separate
			' columns. Each has its own conversion, and both must exist in the file.
			m_formballoon.tmp_Balloon_Amortization.BalloonPayment = CDec(ds.Tables("Balloon").Rows(0)("BalloonPayment"))
			m_formballoon.tmp_Balloon_Amortization.BalloonPayments = CInt(ds.Tables("Balloon").Rows(0)("BalloonPayments"))
			m_formballoon.tmp_Balloon_Amortization.Borrower = CStr(ds.Tables("Balloon").Rows(0)("Borrower"))
			m_formballoon.tmp_Balloon_Amortization.Comment = CStr(ds.Tables("Balloon").Rows(0)("Comment"))
			m_formballoon.tmp_Balloon_Amortization.Company = CStr(ds.Tables("Balloon").Rows(0)("Company"))
			m_formballoon.tmp_Balloon_Amortization.DateFirstPayment = CDate(ds.Tables("Balloon").Rows(0)("DateFirstPayment"))
			m_formballoon.tmp_Balloon_Amortization.DurationType = CInt(ds.Tables("Balloon").Rows(0)("DurationType"))
			' KnowType is stored as an integer code and copied unchanged. This method does not
			' check its range.
			m_formballoon.tmp_Balloon_Amortization.KnowType = CInt(ds.Tables("Balloon").Rows(0)("KnowType"))
			m_formballoon.tmp_Balloon_Amortization.NumPaymentperYear = CUInt(ds.Tables("Balloon").Rows(0)("NumPaymentperYear"))
			m_formballoon.tmp_Balloon_Amortization.NumYearofLoan = CUInt(ds.Tables("Balloon").Rows(0)("NumYearofLoan"))
			m_formballoon.tmp_Balloon_Amortization.PrepaidInterest = CDec(ds.Tables("Balloon").Rows(0)("PrepaidInterest"))
			m_formballoon.tmp_Balloon_Amortization.PrepareBy = CStr(ds.Tables("Balloon").Rows(0)("PrepareBy"))
			m_formballoon.tmp_Balloon_Amortization.PrincipalAmount = CDec(ds.Tables("Balloon").Rows(0)("PrincipalAmount"))
			m_formballoon.tmp_Balloon_Amortization.Regular_Payment = CDec(ds.Tables("Balloon").Rows(0)("Regular_Payment"))
			' MaxPayments is read with CDec, so the cell may hold a fractional value without
			' failing the conversion.
			m_formballoon.tmp_Balloon_Amortization.MaxPayments = CDec(ds.Tables("Balloon").Rows(0)("MaxPayments"))

            ' As with Regular, an empty Balloon1 leaves the form without a schedule and skips
            ' Balloon2 entirely.
            If ds.Tables("Balloon1").Rows.Count = 0 Then
                m_formballoon.tmp_Schedule = Nothing
            Else
                ' Sized from the Balloon2 row count. Zero detail rows produce a CSchedule(0) whose
                ' m_Result is set to Nothing just below.
                Dim tmp_SchedulerNumber As UInt32 = Convert.ToUInt32(ds.Tables("Balloon2").Rows.Count)
                m_formballoon.tmp_Schedule = New CSchedule(tmp_SchedulerNumber)
                m_formballoon.tmp_Schedule.AdditionLoanCharges = CDec(ds.Tables("Balloon1").Rows(0)("AdditionLoanCharges"))
                m_formballoon.tmp_Schedule.DaysperYear = CInt(ds.Tables("Balloon1").Rows(0)("DaysperYear"))
                m_formballoon.tmp_Schedule.Duration = CDec(ds.Tables("Balloon1").Rows(0)("Duration"))
                m_formballoon.tmp_Schedule.DurationType = CInt(ds.Tables("Balloon1").Rows(0)("DurationType"))
                m_formballoon.tmp_Schedule.ExtraPay = CDec(ds.Tables("Balloon1").Rows(0)("ExtraPay"))
                m_formballoon.tmp_Schedule.FinalPayment = CDec(ds.Tables("Balloon1").Rows(0)("FinalPayment"))
                m_formballoon.tmp_Schedule.FinanceCharge = CDec(ds.Tables("Balloon1").Rows(0)("FinanceCharge"))
                m_formballoon.tmp_Schedule.InterestRate = CDec(ds.Tables("Balloon1").Rows(0)("InterestRate"))
                m_formballoon.tmp_Schedule.LoanofYear = CInt(ds.Tables("Balloon1").Rows(0)("LoanofYear"))
                m_formballoon.tmp_Schedule.m_pppayments = CInt(ds.Tables("Balloon1").Rows(0)("m_pppayments"))
                m_formballoon.tmp_Schedule.NumPaymentPerYear = CDec(ds.Tables("Balloon1").Rows(0)("NumPaymentPerYear"))
                m_formballoon.tmp_Schedule.Payments = CInt(ds.Tables("Balloon1").Rows(0)("Payments"))
                m_formballoon.tmp_Schedule.PrepaidInterest = CDec(ds.Tables("Balloon1").Rows(0)("PrepaidInterest"))
                m_formballoon.tmp_Schedule.PrincipalAmount = CDec(ds.Tables("Balloon1").Rows(0)("PrincipalAmount"))
                m_formballoon.tmp_Schedule.RegularPayment = CDec(ds.Tables("Balloon1").Rows(0)("RegularPayment"))
                m_formballoon.tmp_Schedule.TotalofPayment = CDec(ds.Tables("Balloon1").Rows(0)("TotalofPayment"))
                m_formballoon.tmp_Schedule.TotalPay = CDec(ds.Tables("Balloon1").Rows(0)("TotalPay"))
                ' An empty Balloon2 table leaves m_Result as Nothing, but here that does not skip
                ' ReUpdate.
                If ds.Tables("Balloon2").Rows.Count = 0 Then
                    m_formballoon.tmp_Schedule.m_Result = Nothing
                Else
                    ' This loop has the same Short limit and index-by-index copy as the Regular
                    ' loop.
                    For iRow = 0 To CShort(ds.Tables("Balloon2").Rows.Count - 1)
                        m_formballoon.tmp_Schedule.m_Result(iRow).AddPrincipalPortion = CDec(ds.Tables("Balloon2").Rows(iRow)("AddPrincipalPortion"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).Date = CDate(ds.Tables("Balloon2").Rows(iRow)("Date"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).Interest = CDec(ds.Tables("Balloon2").Rows(iRow)("Interest"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).InterestPortion = CDec(ds.Tables("Balloon2").Rows(iRow)("InterestPortion"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).InterestRate = CDec(ds.Tables("Balloon2").Rows(iRow)("InterestRate"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).Payment = CDec(ds.Tables("Balloon2").Rows(iRow)("Payment"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).Principal = CDec(ds.Tables("Balloon2").Rows(iRow)("Principal"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).PrincipalPortion = CDec(ds.Tables("Balloon2").Rows(iRow)("PrincipalPortion"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).RemainInterest = CDec(ds.Tables("Balloon2").Rows(iRow)("RemainInterest"))
                        m_formballoon.tmp_Schedule.m_Result(iRow).RemainPrincipal = CDec(ds.Tables("Balloon2").Rows(iRow)("RemainPrincipal"))
                    Next
                End If
                ' Unlike the other scheduled sections, this ReUpdate sits outside the inner If. It
                ' runs whenever Balloon1 has a row, including when m_Result was set to Nothing.
                m_formballoon.ReUpdate()
            End If


            '///////////////////////////////////////////////////////'

            '//For BiWeeKly
            '///////////////////////////////////////////////////////'

            m_formBiweek.Changed = CBool(ds.Tables("BiWeek").Rows(0)("Changed"))
			' BiWeek inputs come from row 0 of the BiWeek table. This section adds DaysperYear,
			' InterestSave, MonthlyPay and NumofPayments to the common input columns.
			m_formBiweek.tmp_BiWeekly_Amortization.AdditionLoanCharges = CDec(ds.Tables("BiWeek").Rows(0)("AdditionLoanCharges"))
			m_formBiweek.tmp_BiWeekly_Amortization.AnnualInterestRate = CDec(ds.Tables("BiWeek").Rows(0)("AnnualInterestRate"))
			m_formBiweek.tmp_BiWeekly_Amortization.Borrower = CStr(ds.Tables("BiWeek").Rows(0)("Borrower"))
			m_formBiweek.tmp_BiWeekly_Amortization.Comment = CStr(ds.Tables("BiWeek").Rows(0)("Comment"))
			m_formBiweek.tmp_BiWeekly_Amortization.Company = CStr(ds.Tables("BiWeek").Rows(0)("Company"))
			m_formBiweek.tmp_BiWeekly_Amortization.DateFirstPayment = CDate(ds.Tables("BiWeek").Rows(0)("DateFirstPayment"))
			' DaysperYear is converted with CInt; a non-numeric cell throws and aborts the load
			' from this point.
			m_formBiweek.tmp_BiWeekly_Amortization.DaysperYear = CInt(ds.Tables("BiWeek").Rows(0)("DaysperYear"))
			m_formBiweek.tmp_BiWeekly_Amortization.InterestSave = CDec(ds.Tables("BiWeek").Rows(0)("InterestSave"))
			m_formBiweek.tmp_BiWeekly_Amortization.MonthlyPay = CDec(ds.Tables("BiWeek").Rows(0)("MonthlyPay"))
			m_formBiweek.tmp_BiWeekly_Amortization.NumofPayments = CInt(ds.Tables("BiWeek").Rows(0)("NumofPayments"))
			m_formBiweek.tmp_BiWeekly_Amortization.NumPaymentperYear = CUInt(ds.Tables("BiWeek").Rows(0)("NumPaymentperYear"))
			m_formBiweek.tmp_BiWeekly_Amortization.NumYearofLoan = CUInt(ds.Tables("BiWeek").Rows(0)("NumYearofLoan"))
			m_formBiweek.tmp_BiWeekly_Amortization.PrepaidInterest = CDec(ds.Tables("BiWeek").Rows(0)("PrepaidInterest"))
			m_formBiweek.tmp_BiWeekly_Amortization.PrepareBy = CStr(ds.Tables("BiWeek").Rows(0)("PrepareBy"))
			m_formBiweek.tmp_BiWeekly_Amortization.PrincipalAmount = CDec(ds.Tables("BiWeek").Rows(0)("PrincipalAmount"))
			m_formBiweek.tmp_BiWeekly_Amortization.Regular_Payment = CDec(ds.Tables("BiWeek").Rows(0)("Regular_Payment"))

            ' An empty BiWeek1 leaves the form with no schedule. Otherwise BiWeek1 row 0 supplies
            ' the summary and BiWeek2 the lines.
            If ds.Tables("BiWeek1").Rows.Count = 0 Then
                m_formBiweek.tmp_Schedule = Nothing
            Else
                ' temp_SchedulerNumber is declared inside the Else block, so later sections can
                ' reuse the same name without a conflict.
                Dim temp_SchedulerNumber As UInt32 = Convert.ToUInt32(ds.Tables("BiWeek2").Rows.Count)
                m_formBiweek.tmp_Schedule = New CSchedule(temp_SchedulerNumber)
                m_formBiweek.tmp_Schedule.AdditionLoanCharges = CDec(ds.Tables("BiWeek1").Rows(0)("AdditionLoanCharges"))
                m_formBiweek.tmp_Schedule.DaysperYear = CInt(ds.Tables("BiWeek1").Rows(0)("DaysperYear"))
                m_formBiweek.tmp_Schedule.Duration = CDec(ds.Tables("BiWeek1").Rows(0)("Duration"))
                m_formBiweek.tmp_Schedule.DurationType = CInt(ds.Tables("BiWeek1").Rows(0)("DurationType"))
                m_formBiweek.tmp_Schedule.ExtraPay = CDec(ds.Tables("BiWeek1").Rows(0)("ExtraPay"))
                m_formBiweek.tmp_Schedule.FinalPayment = CDec(ds.Tables("BiWeek1").Rows(0)("FinalPayment"))
                m_formBiweek.tmp_Schedule.FinanceCharge = CDec(ds.Tables("BiWeek1").Rows(0)("FinanceCharge"))
                m_formBiweek.tmp_Schedule.InterestRate = CDec(ds.Tables("BiWeek1").Rows(0)("InterestRate"))
                m_formBiweek.tmp_Schedule.LoanofYear = CInt(ds.Tables("BiWeek1").Rows(0)("LoanofYear"))
                m_formBiweek.tmp_Schedule.m_pppayments = CInt(ds.Tables("BiWeek1").Rows(0)("m_pppayments"))
                m_formBiweek.tmp_Schedule.NumPaymentPerYear = CDec(ds.Tables("BiWeek1").Rows(0)("NumPaymentPerYear"))
                m_formBiweek.tmp_Schedule.Payments = CInt(ds.Tables("BiWeek1").Rows(0)("Payments"))
                m_formBiweek.tmp_Schedule.PrepaidInterest = CDec(ds.Tables("BiWeek1").Rows(0)("PrepaidInterest"))
                m_formBiweek.tmp_Schedule.PrincipalAmount = CDec(ds.Tables("BiWeek1").Rows(0)("PrincipalAmount"))
                m_formBiweek.tmp_Schedule.RegularPayment = CDec(ds.Tables("BiWeek1").Rows(0)("RegularPayment"))
                m_formBiweek.tmp_Schedule.TotalofPayment = CDec(ds.Tables("BiWeek1").Rows(0)("TotalofPayment"))
                m_formBiweek.tmp_Schedule.TotalPay = CDec(ds.Tables("BiWeek1").Rows(0)("TotalPay"))
                ' Zero detail rows: the schedule keeps its summary, m_Result becomes Nothing, and
                ' this section makes no ReUpdate call.
                If ds.Tables("BiWeek2").Rows.Count = 0 Then
                    m_formBiweek.tmp_Schedule.m_Result = Nothing
                Else
                    ' This loop runs from 0 to BiWeek2 row count minus one and copies each line
                    ' into the matching m_Result entry.
                    For iRow = 0 To CShort(ds.Tables("BiWeek2").Rows.Count - 1)
                        m_formBiweek.tmp_Schedule.m_Result(iRow).AddPrincipalPortion = CDec(ds.Tables("BiWeek2").Rows(iRow)("AddPrincipalPortion"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).Date = CDate(ds.Tables("BiWeek2").Rows(iRow)("Date"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).Interest = CDec(ds.Tables("BiWeek2").Rows(iRow)("Interest"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).InterestPortion = CDec(ds.Tables("BiWeek2").Rows(iRow)("InterestPortion"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).InterestRate = CDec(ds.Tables("BiWeek2").Rows(iRow)("InterestRate"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).Payment = CDec(ds.Tables("BiWeek2").Rows(iRow)("Payment"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).Principal = CDec(ds.Tables("BiWeek2").Rows(iRow)("Principal"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).PrincipalPortion = CDec(ds.Tables("BiWeek2").Rows(iRow)("PrincipalPortion"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).RemainInterest = CDec(ds.Tables("BiWeek2").Rows(iRow)("RemainInterest"))
                        m_formBiweek.tmp_Schedule.m_Result(iRow).RemainPrincipal = CDec(ds.Tables("BiWeek2").Rows(iRow)("RemainPrincipal"))
                    Next
                    ' Reached only when BiWeek2 has at least one row, after all of them are
                    ' copied.
                    m_formBiweek.ReUpdate()
                End If
            End If

            '///////////////////////////////////////////////////////'
            '//For InterestOnly
            '///////////////////////////////////////////////////////'

            m_formInterestOnly.Changed = CBool(ds.Tables("InterestOnly").Rows(0)("Changed"))
            ' InterestOnly inputs come from row 0 of the InterestOnly table. They add DurationType
            ' to the common columns and have no balloon or extra-payment fields.
            m_formInterestOnly.tmp_InterestOnly_Amortization.AdditionLoanCharges = CDec(ds.Tables("InterestOnly").Rows(0)("AdditionLoanCharges"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.AnnualInterestRate = CDec(ds.Tables("InterestOnly").Rows(0)("AnnualInterestRate"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.Borrower = CStr(ds.Tables("InterestOnly").Rows(0)("Borrower"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.Comment = CStr(ds.Tables("InterestOnly").Rows(0)("Comment"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.Company = CStr(ds.Tables("InterestOnly").Rows(0)("Company"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.DateFirstPayment = CDate(ds.Tables("InterestOnly").Rows(0)("DateFirstPayment"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.DurationType = CInt(ds.Tables("InterestOnly").Rows(0)("DurationType"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.NumPaymentperYear = CUInt(ds.Tables("InterestOnly").Rows(0)("NumPaymentperYear"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.NumYearofLoan = CUInt(ds.Tables("InterestOnly").Rows(0)("NumYearofLoan"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.PrepaidInterest = CDec(ds.Tables("InterestOnly").Rows(0)("PrepaidInterest"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.PrepareBy = CStr(ds.Tables("InterestOnly").Rows(0)("PrepareBy"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.PrincipalAmount = CDec(ds.Tables("InterestOnly").Rows(0)("PrincipalAmount"))
            m_formInterestOnly.tmp_InterestOnly_Amortization.Regular_Payment = CDec(ds.Tables("InterestOnly").Rows(0)("Regular_Payment"))

            ' An empty InterestOnly1 leaves this form without a schedule; otherwise its row 0
            ' becomes the summary.
            If ds.Tables("InterestOnly1").Rows.Count = 0 Then
                m_formInterestOnly.tmp_Schedule = Nothing
            Else
                Dim temp_SchedulerNumber As UInt32 = Convert.ToUInt32(ds.Tables("InterestOnly2").Rows.Count)
                m_formInterestOnly.tmp_Schedule = New CSchedule(temp_SchedulerNumber)
                m_formInterestOnly.tmp_Schedule.AdditionLoanCharges = CDec(ds.Tables("InterestOnly1").Rows(0)("AdditionLoanCharges"))
                m_formInterestOnly.tmp_Schedule.DaysperYear = CInt(ds.Tables("InterestOnly1").Rows(0)("DaysperYear"))
                m_formInterestOnly.tmp_Schedule.Duration = CDec(ds.Tables("InterestOnly1").Rows(0)("Duration"))
                m_formInterestOnly.tmp_Schedule.DurationType = CInt(ds.Tables("InterestOnly1").Rows(0)("DurationType"))
                m_formInterestOnly.tmp_Schedule.ExtraPay = CDec(ds.Tables("InterestOnly1").Rows(0)("ExtraPay"))
                m_formInterestOnly.tmp_Schedule.FinalPayment = CDec(ds.Tables("InterestOnly1").Rows(0)("FinalPayment"))
                m_formInterestOnly.tmp_Schedule.FinanceCharge = CDec(ds.Tables("InterestOnly1").Rows(0)("FinanceCharge"))
                m_formInterestOnly.tmp_Schedule.InterestRate = CDec(ds.Tables("InterestOnly1").Rows(0)("InterestRate"))
                m_formInterestOnly.tmp_Schedule.LoanofYear = CInt(ds.Tables("InterestOnly1").Rows(0)("LoanofYear"))
                m_formInterestOnly.tmp_Schedule.m_pppayments = CInt(ds.Tables("InterestOnly1").Rows(0)("m_pppayments"))
                m_formInterestOnly.tmp_Schedule.NumPaymentPerYear = CDec(ds.Tables("InterestOnly1").Rows(0)("NumPaymentPerYear"))
                m_formInterestOnly.tmp_Schedule.Payments = CInt(ds.Tables("InterestOnly1").Rows(0)("Payments"))
                m_formInterestOnly.tmp_Schedule.PrepaidInterest = CDec(ds.Tables("InterestOnly1").Rows(0)("PrepaidInterest"))
                m_formInterestOnly.tmp_Schedule.PrincipalAmount = CDec(ds.Tables("InterestOnly1").Rows(0)("PrincipalAmount"))
                m_formInterestOnly.tmp_Schedule.RegularPayment = CDec(ds.Tables("InterestOnly1").Rows(0)("RegularPayment"))
                m_formInterestOnly.tmp_Schedule.TotalofPayment = CDec(ds.Tables("InterestOnly1").Rows(0)("TotalofPayment"))
                m_formInterestOnly.tmp_Schedule.TotalPay = CDec(ds.Tables("InterestOnly1").Rows(0)("TotalPay"))
                ' With no InterestOnly2 rows, m_Result is Nothing and this section makes no
                ' ReUpdate call.
                If ds.Tables("InterestOnly2").Rows.Count = 0 Then
                    m_formInterestOnly.tmp_Schedule.m_Result = Nothing
                Else
                    ' Each InterestOnly2 row maps to the m_Result entry with the same index, up to
                    ' the Short limit on iRow.
                    For iRow = 0 To CShort(ds.Tables("InterestOnly2").Rows.Count - 1)
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).AddPrincipalPortion = CDec(ds.Tables("InterestOnly2").Rows(iRow)("AddPrincipalPortion"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).Date = CDate(ds.Tables("InterestOnly2").Rows(iRow)("Date"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).Interest = CDec(ds.Tables("InterestOnly2").Rows(iRow)("Interest"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).InterestPortion = CDec(ds.Tables("InterestOnly2").Rows(iRow)("InterestPortion"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).InterestRate = CDec(ds.Tables("InterestOnly2").Rows(iRow)("InterestRate"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).Payment = CDec(ds.Tables("InterestOnly2").Rows(iRow)("Payment"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).Principal = CDec(ds.Tables("InterestOnly2").Rows(iRow)("Principal"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).PrincipalPortion = CDec(ds.Tables("InterestOnly2").Rows(iRow)("PrincipalPortion"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).RemainInterest = CDec(ds.Tables("InterestOnly2").Rows(iRow)("RemainInterest"))
                        m_formInterestOnly.tmp_Schedule.m_Result(iRow).RemainPrincipal = CDec(ds.Tables("InterestOnly2").Rows(iRow)("RemainPrincipal"))
                    Next
                    ' Runs once, after the whole InterestOnly schedule has been filled.
                    m_formInterestOnly.ReUpdate()
                End If
            End If

            '///////////////////////////////////////////////////////'
            '//For ExtraPrincipalPayment
            '///////////////////////////////////////////////////////'

            m_formFormExtraPrincipalPayment.Changed = CBool(ds.Tables("ExtraPrincipal").Rows(0)("Changed"))
            ' ExtraPrincipal inputs come from row 0 of the ExtraPrincipal table. This table
            ' carries the most input columns, including its own TotalPay.
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.AdditionLoanCharges = CDec(ds.Tables("ExtraPrincipal").Rows(0)("AdditionLoanCharges"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.AnnualInterestRate = CDec(ds.Tables("ExtraPrincipal").Rows(0)("AnnualInterestRate"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Borrower = CStr(ds.Tables("ExtraPrincipal").Rows(0)("Borrower"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Comment = CStr(ds.Tables("ExtraPrincipal").Rows(0)("Comment"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Company = CStr(ds.Tables("ExtraPrincipal").Rows(0)("Company"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.DateFirstPayment = CDate(ds.Tables("ExtraPrincipal").Rows(0)("DateFirstPayment"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.DurationType = CInt(ds.Tables("ExtraPrincipal").Rows(0)("DurationType"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.ExtraPay = CDec(ds.Tables("ExtraPrincipal").Rows(0)("ExtraPay"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.ExtraPrincipal = CDec(ds.Tables("ExtraPrincipal").Rows(0)("ExtraPrincipal"))
            ' ExtraType is a Boolean column. CBool accepts a Boolean cell, text such as "True", or
            ' a number where zero means False.
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.ExtraType = CBool(ds.Tables("ExtraPrincipal").Rows(0)("ExtraType"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.InterestSave = CDec(ds.Tables("ExtraPrincipal").Rows(0)("InterestSave"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.MonthlyPay = CDec(ds.Tables("ExtraPrincipal").Rows(0)("MonthlyPay"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.NumofPayments = CInt(ds.Tables("ExtraPrincipal").Rows(0)("NumofPayments"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.NumPaymentperYear = CUInt(ds.Tables("ExtraPrincipal").Rows(0)("NumPaymentperYear"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.NumYearofLoan = CUInt(ds.Tables("ExtraPrincipal").Rows(0)("NumYearofLoan"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.PrepaidInterest = CDec(ds.Tables("ExtraPrincipal").Rows(0)("PrepaidInterest"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.PrepareBy = CStr(ds.Tables("ExtraPrincipal").Rows(0)("PrepareBy"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.PrincipalAmount = CDec(ds.Tables("ExtraPrincipal").Rows(0)("PrincipalAmount"))
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.Regular_Payment = CDec(ds.Tables("ExtraPrincipal").Rows(0)("Regular_Payment"))
            ' TotalPay appears both here among the inputs and in ExtraPrincipal1 for the schedule.
            ' The two are read from different tables and can differ.
            m_formFormExtraPrincipalPayment.tmp_ExtraPrincipal_Amortization.TotalPay = CDec(ds.Tables("ExtraPrincipal").Rows(0)("TotalPay"))

            ' An empty ExtraPrincipal1 gives no schedule; otherwise a CSchedule sized from
            ' ExtraPrincipal2 is built.
            If ds.Tables("ExtraPrincipal1").Rows.Count = 0 Then
                m_formFormExtraPrincipalPayment.tmp_Schedule = Nothing
            Else
                Dim temp_SchedulerNumber As UInt32 = Convert.ToUInt32(ds.Tables("ExtraPrincipal2").Rows.Count)
                m_formFormExtraPrincipalPayment.tmp_Schedule = New CSchedule(temp_SchedulerNumber)
                m_formFormExtraPrincipalPayment.tmp_Schedule.AdditionLoanCharges = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("AdditionLoanCharges"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.DaysperYear = CInt(ds.Tables("ExtraPrincipal1").Rows(0)("DaysperYear"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.Duration = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("Duration"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.DurationType = CInt(ds.Tables("ExtraPrincipal1").Rows(0)("DurationType"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.ExtraPay = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("ExtraPay"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.FinalPayment = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("FinalPayment"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.FinanceCharge = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("FinanceCharge"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.InterestRate = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("InterestRate"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.LoanofYear = CInt(ds.Tables("ExtraPrincipal1").Rows(0)("LoanofYear"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.m_pppayments = CInt(ds.Tables("ExtraPrincipal1").Rows(0)("m_pppayments"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.NumPaymentPerYear = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("NumPaymentPerYear"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.Payments = CInt(ds.Tables("ExtraPrincipal1").Rows(0)("Payments"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.PrepaidInterest = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("PrepaidInterest"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.PrincipalAmount = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("PrincipalAmount"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.RegularPayment = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("RegularPayment"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.TotalofPayment = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("TotalofPayment"))
                m_formFormExtraPrincipalPayment.tmp_Schedule.TotalPay = CDec(ds.Tables("ExtraPrincipal1").Rows(0)("TotalPay"))
                ' Zero detail rows leave m_Result as Nothing, and this section makes no ReUpdate
                ' call.
                If ds.Tables("ExtraPrincipal2").Rows.Count = 0 Then
                    m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result = Nothing
                Else
                    ' This loop copies ExtraPrincipal2 rows into the schedule lines, with the same
                    ' 32767 row ceiling imposed by iRow.
                    For iRow = 0 To CShort(ds.Tables("ExtraPrincipal2").Rows.Count - 1)
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).AddPrincipalPortion = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("AddPrincipalPortion"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).Date = CDate(ds.Tables("ExtraPrincipal2").Rows(iRow)("Date"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).Interest = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("Interest"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).InterestPortion = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("InterestPortion"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).InterestRate = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("InterestRate"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).Payment = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("Payment"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).Principal = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("Principal"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).PrincipalPortion = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("PrincipalPortion"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).RemainInterest = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("RemainInterest"))
                        m_formFormExtraPrincipalPayment.tmp_Schedule.m_Result(iRow).RemainPrincipal = CDec(ds.Tables("ExtraPrincipal2").Rows(iRow)("RemainPrincipal"))
                    Next
                    ' This ReUpdate follows the full copy of the ExtraPrincipal schedule.
                    m_formFormExtraPrincipalPayment.ReUpdate()
                End If
            End If

            '///////////////////////////////////////////////////////'
            '//For VariablePrincipalPayment
            '///////////////////////////////////////////////////////'

            m_formFormVariablePrincipalPayment.Changed = CBool(ds.Tables("VariablePrincipal").Rows(0)("Changed"))
            ' VariablePrincipal inputs come from row 0 of the VariablePrincipal table, including
            ' its own KnowType code and a MonthlyPayment column.
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.AdditionLoanCharges = CDec(ds.Tables("VariablePrincipal").Rows(0)("AdditionLoanCharges"))
            ' AddPrincipalPayment is read with CInt, not CDec, so a fractional value in the file
            ' is rounded to a whole number on load.
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.AddPrincipalPayment = CInt(ds.Tables("VariablePrincipal").Rows(0)("AddPrincipalPayment"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.AnnualInterestRate = CDec(ds.Tables("VariablePrincipal").Rows(0)("AnnualInterestRate"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Borrower = CStr(ds.Tables("VariablePrincipal").Rows(0)("Borrower"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Comment = CStr(ds.Tables("VariablePrincipal").Rows(0)("Comment"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Company = CStr(ds.Tables("VariablePrincipal").Rows(0)("Company"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.DateFirstPayment = CDate(ds.Tables("VariablePrincipal").Rows(0)("DateFirstPayment"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.DurationType = CInt(ds.Tables("VariablePrincipal").Rows(0)("DurationType"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.InterestSave = CDec(ds.Tables("VariablePrincipal").Rows(0)("InterestSave"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.KnowType = CInt(ds.Tables("VariablePrincipal").Rows(0)("KnowType"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.MonthlyPayment = CDec(ds.Tables("VariablePrincipal").Rows(0)("MonthlyPayment"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.NumofPayments = CInt(ds.Tables("VariablePrincipal").Rows(0)("NumofPayments"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.NumPaymentperYear = CUInt(ds.Tables("VariablePrincipal").Rows(0)("NumPaymentperYear"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.NumYearofLoan = CUInt(ds.Tables("VariablePrincipal").Rows(0)("NumYearofLoan"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.PrepaidInterest = CDec(ds.Tables("VariablePrincipal").Rows(0)("PrepaidInterest"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.PrepareBy = CStr(ds.Tables("VariablePrincipal").Rows(0)("PrepareBy"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.PrincipalAmount = CDec(ds.Tables("VariablePrincipal").Rows(0)("PrincipalAmount"))
            m_formFormVariablePrincipalPayment.tmp_VariablePrincipal_Amortization.Regular_Payment = CDec(ds.Tables("VariablePrincipal").Rows(0)("Regular_Payment"))

            ' The same three-table rule applies: no VariablePrincipal1 row means no schedule for
            ' this form.
            If ds.Tables("VariablePrincipal1").Rows.Count = 0 Then
                m_formFormVariablePrincipalPayment.tmp_Schedule = Nothing
            Else
                ' The schedule is sized from the VariablePrincipal2 row count; for example, 12
                ' detail rows give CSchedule(12) and indices 0 through 11.
                Dim temp_SchedulerNumber As UInt32 = Convert.ToUInt32(ds.Tables("VariablePrincipal2").Rows.Count)
                m_formFormVariablePrincipalPayment.tmp_Schedule = New CSchedule(temp_SchedulerNumber)
                m_formFormVariablePrincipalPayment.tmp_Schedule.AdditionLoanCharges = CDec(ds.Tables("VariablePrincipal1").Rows(0)("AdditionLoanCharges"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.DaysperYear = CInt(ds.Tables("VariablePrincipal1").Rows(0)("DaysperYear"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.Duration = CDec(ds.Tables("VariablePrincipal1").Rows(0)("Duration"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.DurationType = CInt(ds.Tables("VariablePrincipal1").Rows(0)("DurationType"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.ExtraPay = CDec(ds.Tables("VariablePrincipal1").Rows(0)("ExtraPay"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.FinalPayment = CDec(ds.Tables("VariablePrincipal1").Rows(0)("FinalPayment"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.FinanceCharge = CDec(ds.Tables("VariablePrincipal1").Rows(0)("FinanceCharge"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.InterestRate = CDec(ds.Tables("VariablePrincipal1").Rows(0)("InterestRate"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.LoanofYear = CInt(ds.Tables("VariablePrincipal1").Rows(0)("LoanofYear"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.m_pppayments = CInt(ds.Tables("VariablePrincipal1").Rows(0)("m_pppayments"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.NumPaymentPerYear = CDec(ds.Tables("VariablePrincipal1").Rows(0)("NumPaymentPerYear"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.Payments = CInt(ds.Tables("VariablePrincipal1").Rows(0)("Payments"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.PrepaidInterest = CDec(ds.Tables("VariablePrincipal1").Rows(0)("PrepaidInterest"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.PrincipalAmount = CDec(ds.Tables("VariablePrincipal1").Rows(0)("PrincipalAmount"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.RegularPayment = CDec(ds.Tables("VariablePrincipal1").Rows(0)("RegularPayment"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.TotalofPayment = CDec(ds.Tables("VariablePrincipal1").Rows(0)("TotalofPayment"))
                m_formFormVariablePrincipalPayment.tmp_Schedule.TotalPay = CDec(ds.Tables("VariablePrincipal1").Rows(0)("TotalPay"))
                ' With no detail rows, m_Result becomes Nothing and this section makes no ReUpdate
                ' call.
                If ds.Tables("VariablePrincipal2").Rows.Count = 0 Then
                    m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result = Nothing
                Else
                    ' This loop copies each VariablePrincipal2 row into the matching m_Result
                    ' entry, with the same Short limit as the other loops.
                    For iRow = 0 To CShort(ds.Tables("VariablePrincipal2").Rows.Count - 1)
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).AddPrincipalPortion = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("AddPrincipalPortion"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).Date = CDate(ds.Tables("VariablePrincipal2").Rows(iRow)("Date"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).Interest = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("Interest"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).InterestPortion = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("InterestPortion"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).InterestRate = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("InterestRate"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).Payment = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("Payment"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).Principal = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("Principal"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).PrincipalPortion = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("PrincipalPortion"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).RemainInterest = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("RemainInterest"))
                        m_formFormVariablePrincipalPayment.tmp_Schedule.m_Result(iRow).RemainPrincipal = CDec(ds.Tables("VariablePrincipal2").Rows(iRow)("RemainPrincipal"))
                    Next
                    ' This is the last ReUpdate call in the method; the Quick section that follows
                    ' makes none.
                    m_formFormVariablePrincipalPayment.ReUpdate()
                End If
            End If

            '///////////////////////////////////////////////////////'
            '//For Quick
            '///////////////////////////////////////////////////////'

            Dim mDataTable1 As New DataTable("Quick")
            Dim mDataTable2 As New DataTable("Quick1")

            ' The Quick section has no schedule tables. Quick row 0 fills tmp_Quick_Amortization
            ' and Quick1 row 0 fills fields on the form itself, so both tables need at least one
            ' row.
            m_formFormQuick.Changed = CBool(ds.Tables("Quick").Rows(0)("Changed"))
            m_formFormQuick.tmp_Quick_Amortization.AdditionLoanCharges = CDec(ds.Tables("Quick").Rows(0)("AdditionLoanCharges"))
            m_formFormQuick.tmp_Quick_Amortization.AnnualInterestRate = CDec(ds.Tables("Quick").Rows(0)("AnnualInterestRate"))
            m_formFormQuick.tmp_Quick_Amortization.Borrower = CStr(ds.Tables("Quick").Rows(0)("Borrower"))
            m_formFormQuick.tmp_Quick_Amortization.Comment = CStr(ds.Tables("Quick").Rows(0)("Comment"))
            m_formFormQuick.tmp_Quick_Amortization.Company = CStr(ds.Tables("Quick").Rows(0)("Company"))
            m_formFormQuick.tmp_Quick_Amortization.DateFirstPayment = CDate(ds.Tables("Quick").Rows(0)("DateFirstPayment"))
            m_formFormQuick.tmp_Quick_Amortization.DurationType = CInt(ds.Tables("Quick").Rows(0)("DurationType"))
            m_formFormQuick.tmp_Quick_Amortization.NumPaymentperYear = CUInt(ds.Tables("Quick").Rows(0)("NumPaymentperYear"))
            m_formFormQuick.tmp_Quick_Amortization.NumYearofLoan = CUInt(ds.Tables("Quick").Rows(0)("NumYearofLoan"))
            m_formFormQuick.tmp_Quick_Amortization.PrepaidInterest = CDec(ds.Tables("Quick").Rows(0)("PrepaidInterest"))
            m_formFormQuick.tmp_Quick_Amortization.PrepareBy = CStr(ds.Tables("Quick").Rows(0)("PrepareBy"))
            m_formFormQuick.tmp_Quick_Amortization.PrincipalAmount = CDec(ds.Tables("Quick").Rows(0)("PrincipalAmount"))
            m_formFormQuick.tmp_Quick_Amortization.Regular_Payment = CDec(ds.Tables("Quick").Rows(0)("Regular_Payment"))
            ' The source column is named "Unkonw" and the property Unknown. The column name must
            ' match the file exactly, or the lookup throws and the load fails at this point.
            m_formFormQuick.tmp_Quick_Amortization.Unknown = CInt(ds.Tables("Quick").Rows(0)("Unkonw"))

            ' From here, values go straight into the form's own fields rather than a pending
            ' amortization object. Quick1 spells its column "Unknow", differently from the Quick
            ' table.
            m_formFormQuick.m_NumberPaymentperYear = CInt(ds.Tables("Quick1").Rows(0)("NumberPaymentperYear"))
            m_formFormQuick.m_Unknow = CInt(ds.Tables("Quick1").Rows(0)("Unknow"))
            m_formFormQuick.m_Principal = CDec(ds.Tables("Quick1").Rows(0)("Principal"))
            m_formFormQuick.m_PrePaidInterest = CDec(ds.Tables("Quick1").Rows(0)("PrePaidInterest"))
            m_formFormQuick.m_AdditionalCharge = CDec(ds.Tables("Quick1").Rows(0)("AdditionalCharge"))
            m_formFormQuick.m_Rate = CDec(ds.Tables("Quick1").Rows(0)("Rate"))
            m_formFormQuick.m_DurationType = CInt(ds.Tables("Quick1").Rows(0)("DurationType"))
            ' Duration is an Integer here, whereas schedule Duration values elsewhere are read as
            ' Decimal. A fractional Duration in Quick1 is rounded.
            m_formFormQuick.m_Duration = CInt(ds.Tables("Quick1").Rows(0)("Duration"))
            m_formFormQuick.m_Payment = CDec(ds.Tables("Quick1").Rows(0)("Payment"))

            ' m_FileName is recorded only after every section has loaded. A failed load keeps the
            ' previous name even though some forms may already hold data from this file.
            m_FileName = t_FileName
            ' Reaching this line means the header matched and every section's cells converted
            ' without error.
            GetData = True
        Catch
            ' This bare Catch treats every exception type alike, such as a missing file, an XML
            ' error, a missing table or row, or a failed conversion. It shows the same text as a
            ' header mismatch, so the caller cannot tell the causes apart.
            MessageBox.Show("File Format Error.")
            ' GetData returns False here, but changes already made to earlier forms are not
            ' undone.
            GetData = False
        End Try


	End Function

End Class
