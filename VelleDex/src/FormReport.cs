/*
 * Shows a loan report in a Crystal Reports print-preview window that fills the whole form. The
 * caller sets m_ReportN, fills ds and assigns the public string fields, then shows the form. The
 * fields are read only in crystalReportViewer1_Load, which runs when the viewer raises its Load
 * event. That handler picks a report class by m_ReportN and binds ds to it, except for report 15.
 * It then copies the strings into the report's named text objects and hands the report to the
 * viewer. m_DurationType sets how the duration is labelled, except in report 7, where it picks a
 * day-count basis instead.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

namespace VelleDex
{
	/// <summary>
	/// Does no calculation of its own. Every value shown comes from the public fields below, which
	/// the calling code sets before the viewer loads.
	/// </summary>
	public class FormReport : System.Windows.Forms.Form
	{
		/// <summary>
		/// Docked to fill the form. Its ReportSource starts as null and is assigned at most once,
		/// in the Load handler.
		/// </summary>
		private CrystalDecisions.Windows.Forms.CrystalReportViewer crystalReportViewer1;
		/// <summary>
		/// Designer container. InitializeComponent never assigns it, so it stays null and Dispose
		/// skips it.
		/// </summary>
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Picks the report: 1, 3, 5, 7, 9, 11 and 15 are handled. Any other value, including the 0
		/// set by the constructor, leaves ReportSource null and the viewer empty.
		/// </summary>
		public int m_ReportN;
		/// <summary>
		/// Handed to SetDataSource by every report except 15. It must already hold the tables the
		/// chosen report layout reads by the time the viewer loads.
		/// </summary>
		public System.Data.DataSet ds = new System.Data.DataSet("test");
		/// <summary>
		/// These strings are copied verbatim into text objects, so the caller must format them
		/// (currency, percent, dates) before the form loads.
		/// </summary>
		public string m_Company;
		public string m_Comment;
		public string m_PrepareBy;
		public string m_Borrower;
		public string m_Principal;
		public string m_Interest;
		/// <summary>
		/// Plain number text. Most reports append a unit word: with m_Duration "30" and
		/// m_DurationType 0, txtDuration shows "30 Years". If the field is null, C# concatenation
		/// still yields " Years".
		/// </summary>
		public string m_Duration;
		public string m_PaymentsperYear;
		public string m_Regular;
		public string m_Date;
		public string m_Amount;
		public string m_Charges;
		public string m_Total;
		public string m_TotalPayments;
		/// <summary>
		/// Its meaning depends on the report. For 3, 5, 9, 11 and 15, 0 means years, 1 months and 2
		/// a raw count of periods or payments. For 7, 0 selects "360 Days/Year" and 1 "365
		/// Days/Year". Report 1 ignores it, and values the switches don't match leave the layout's
		/// text unchanged.
		/// </summary>
		public int m_DurationType;
		/// <summary>
		/// Read only by reports 9 and 11, into txtInterestSave. m_TimeSave below goes to
		/// txtTimeSave in the same two reports.
		/// </summary>
		public string m_InterestSave;
		public string m_TimeSave;
		/// <summary>
		/// Read only by report 9, into txtAddPayments.
		/// </summary>
		public string m_AddPayment;
		/// <summary>
		/// Read only by report 11, into txtAdditional. m_totalpay below fills txtPeriodical in that
		/// same report.
		/// </summary>
		public string m_Extrapay;
		public string m_totalpay;

		/// <summary>
		/// Builds the viewer first, then sets the selector. The report itself is chosen later, when
		/// the viewer loads, so the caller can still change the fields after construction.
		/// </summary>
		public FormReport()
		{
			InitializeComponent();
			// 0 matches no case in the Load handler, so a form shown without setting m_ReportN
			// displays an empty viewer.
			m_ReportN = 0;
		}

		/// <summary>
		/// Releases the designer container if one exists, then lets the base Form dispose the
		/// viewer and other controls.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Designer layout. Besides sizing the viewer to 712 by 510 and docking it, this wires the
		/// viewer's Load event to crystalReportViewer1_Load, which is where the report gets built.
		/// </summary>
		private void InitializeComponent()
		{
			this.crystalReportViewer1 = new CrystalDecisions.Windows.Forms.CrystalReportViewer();
			this.SuspendLayout();
			// 
			// crystalReportViewer1
			// 
			this.crystalReportViewer1.ActiveViewIndex = -1;
			this.crystalReportViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.crystalReportViewer1.Location = new System.Drawing.Point(0, 0);
			this.crystalReportViewer1.Name = "crystalReportViewer1";
			this.crystalReportViewer1.ReportSource = null;
			this.crystalReportViewer1.Size = new System.Drawing.Size(712, 510);
			this.crystalReportViewer1.TabIndex = 0;
			this.crystalReportViewer1.Load += new System.EventHandler(this.crystalReportViewer1_Load);
			// 
			// FormReport
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(712, 510);
			this.Controls.Add(this.crystalReportViewer1);
			this.MinimizeBox = false;
			this.Name = "FormReport";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "Print Preview";
			this.ResumeLayout(false);

		}

		/// <summary>
		/// Every case follows the same sequence: create the report, bind ds, set the header text
		/// objects, adjust the duration text, then assign ReportSource. Each string key must name a
		/// TextObject in that report's layout. The 'as' cast gives null for an object of another
		/// type, and setting Text on that null throws.
		/// </summary>
		private void crystalReportViewer1_Load(object sender, System.EventArgs e)
		{
			// There is no default branch. An unhandled number skips all of this and leaves the
			// viewer blank.
			switch (m_ReportN)
			{
				// Report 1 writes m_Duration with no unit suffix and never reads m_DurationType,
				// so the caller's text must already carry any unit.
				case 1:
					CRPRegular crp = new CRPRegular();
					// ds is attached before any text object is touched. The header fields set
					// below are independent of the data, so their order among themselves does not
					// matter.
					crp.SetDataSource(ds);
					(crp.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crp.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crp.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crp.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crp.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crp.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crp.ReportDefinition.ReportObjects["txtDuration"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration;
					(crp.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crp.ReportDefinition.ReportObjects["txtRegular"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					(crp.ReportDefinition.ReportObjects["txtDate"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Date;
					(crp.ReportDefinition.ReportObjects["txtAmount"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Amount;
					(crp.ReportDefinition.ReportObjects["txtCharges"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Charges;
					(crp.ReportDefinition.ReportObjects["txtTotal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Total;
					(crp.ReportDefinition.ReportObjects["txtTotalPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TotalPayments;

					// Assigned only after every text object is filled, so the viewer receives the
					// report with its header already complete.
					crystalReportViewer1.ReportSource = crp;
					break;

				// Report 3 sets the same header fields as report 1 except txtDuration. That one is
				// filled, together with its caption Text22, by the switch below.
				case 3:
					CRPBalloon crbl = new CRPBalloon();
					crbl.SetDataSource(ds);
					(crbl.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crbl.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crbl.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crbl.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crbl.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crbl.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crbl.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crbl.ReportDefinition.ReportObjects["txtRegular"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					(crbl.ReportDefinition.ReportObjects["txtDate"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Date;
					(crbl.ReportDefinition.ReportObjects["txtAmount"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Amount;
					(crbl.ReportDefinition.ReportObjects["txtCharges"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Charges;
					(crbl.ReportDefinition.ReportObjects["txtTotal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Total;
					(crbl.ReportDefinition.ReportObjects["txtTotalPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TotalPayments;
					// Both the value and its caption change together, so the label always names
					// the unit that was appended. In this report only, type 2 is captioned
					// "Periods".
					switch (m_DurationType)
					{
						// Example: m_Duration "15" gives txtDuration "15 Years" and the caption
						// "Duration of Loan in Years".
						case 0: 
							(crbl.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration+ " Years";
							(crbl.ReportDefinition.ReportObjects["Text22"] as 
							   CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Years";
							break;
						// Example: m_Duration "180" gives "180 Months".
						case 1:
							(crbl.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration+ " Months";
							(crbl.ReportDefinition.ReportObjects["Text22"] as 
							   CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Months";
							break;
						// No unit is appended, because the caption alone names the unit.
						case 2:
							(crbl.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration;
							(crbl.ReportDefinition.ReportObjects["Text22"] as 
							   CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Periods";
							break;
					}
					// Reached whether or not the switch matched, so an unmatched m_DurationType
					// still shows the report, just without m_Duration.
					crystalReportViewer1.ReportSource = crbl;
					break;	

				// Report 5 fills the same header fields as report 3. Its duration switch differs
				// only in captioning type 2 as "Payments" instead of "Periods".
				case 5:
					CRPInterestOnly crplyintonly = new CRPInterestOnly();
					crplyintonly.SetDataSource(ds);
					(crplyintonly.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crplyintonly.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crplyintonly.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crplyintonly.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crplyintonly.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crplyintonly.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crplyintonly.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crplyintonly.ReportDefinition.ReportObjects["txtRegular"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					(crplyintonly.ReportDefinition.ReportObjects["txtDate"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Date;
					(crplyintonly.ReportDefinition.ReportObjects["txtAmount"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Amount;
					(crplyintonly.ReportDefinition.ReportObjects["txtCharges"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Charges;
					(crplyintonly.ReportDefinition.ReportObjects["txtTotal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Total;
					(crplyintonly.ReportDefinition.ReportObjects["txtTotalPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TotalPayments;
					// Years, months and payments are handled here. With any other value,
					// txtDuration and Text22 keep the text the layout was designed with, so
					// m_Duration does not appear at all.
					switch (m_DurationType)
					{
						// Example: m_Duration "10" becomes "10 Years".
						case 0: 
							(crplyintonly.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Years";
							(crplyintonly.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Years";
							break;
						// Example: m_Duration "120" becomes "120 Months".
						case 1:
							(crplyintonly.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Months";
							(crplyintonly.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Months";
							break;
						// The raw count is written unchanged, for example "240", with "Payments"
						// carried by the caption.
						case 2:
							(crplyintonly.ReportDefinition.ReportObjects["txtDuration"] as
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration;
							(crplyintonly.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Payments";
							break;
					}
					crystalReportViewer1.ReportSource = crplyintonly;
					break;
				// Report 7 always appends " Years" to m_Duration and never touches Text22. Here
				// m_DurationType chooses the day-count text instead.
				case 7:
					CRPBiWeekly crpbw = new CRPBiWeekly();
					crpbw.SetDataSource(ds);
					(crpbw.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crpbw.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crpbw.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crpbw.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crpbw.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crpbw.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crpbw.ReportDefinition.ReportObjects["txtDuration"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Years";
					(crpbw.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crpbw.ReportDefinition.ReportObjects["txtRegular"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					(crpbw.ReportDefinition.ReportObjects["txtDate"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Date;
					(crpbw.ReportDefinition.ReportObjects["txtAmount"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Amount;
					(crpbw.ReportDefinition.ReportObjects["txtCharges"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Charges;
					(crpbw.ReportDefinition.ReportObjects["txtTotal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Total;
					(crpbw.ReportDefinition.ReportObjects["txtTotalPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TotalPayments;
					// Only 0 and 1 are handled. Any other value leaves txtBaseOn with the text
					// stored in the layout.
					switch (m_DurationType)
					{
						// 0 selects the 360-day year text.
						case 0: 
							(crpbw.ReportDefinition.ReportObjects["txtBaseOn"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "360 Days/Year";
							break;
						// 1 selects the 365-day year text.
						case 1: 
							(crpbw.ReportDefinition.ReportObjects["txtBaseOn"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "365 Days/Year";
							break;
					}
					// The duration header was fixed above, so only txtBaseOn depends on
					// m_DurationType in this report.
					crystalReportViewer1.ReportSource = crpbw;
					break;
				// Report 9 fills the standard header and duration fields, then three extra-payment
				// fields that only this report and report 11 carry.
				case 9:
					CRPVariable crpv = new CRPVariable();
					crpv.SetDataSource(ds);
					(crpv.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crpv.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crpv.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crpv.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crpv.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crpv.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crpv.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crpv.ReportDefinition.ReportObjects["txtRegular"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					(crpv.ReportDefinition.ReportObjects["txtDate"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Date;
					(crpv.ReportDefinition.ReportObjects["txtAmount"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Amount;
					(crpv.ReportDefinition.ReportObjects["txtCharges"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Charges;
					(crpv.ReportDefinition.ReportObjects["txtTotal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Total;
					(crpv.ReportDefinition.ReportObjects["txtTotalPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TotalPayments;
					// Same years, months and payments handling as report 5. An unmatched value
					// leaves txtDuration and Text22 as designed.
					switch (m_DurationType)
					{
						case 0: 
							(crpv.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration+ " Years";
							(crpv.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Years";
							break;
						case 1:
							(crpv.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration+ " Months";
							(crpv.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Months";
							break;
						// Raw count with the "Payments" caption, matching reports 5, 11 and 15.
						case 2:
							(crpv.ReportDefinition.ReportObjects["txtDuration"] as
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration;
							(crpv.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Payments";
							break;
					}
					(crpv.ReportDefinition.ReportObjects["txtAddPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_AddPayment;
					(crpv.ReportDefinition.ReportObjects["txtInterestSave"] as
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_InterestSave;
					(crpv.ReportDefinition.ReportObjects["txtTimeSave"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TimeSave;
					// Before this point txtAddPayments, txtInterestSave and txtTimeSave are set
					// from m_AddPayment, m_InterestSave and m_TimeSave. They are set whatever
					// m_DurationType is.
					crystalReportViewer1.ReportSource = crpv;
					break;
				// Report 11 mirrors report 9's header and duration handling. Instead of
				// txtAddPayments, it shows m_Extrapay and m_totalpay, plus the two savings fields.
				case 11:
					CRPAddtional crpad = new CRPAddtional();
					crpad.SetDataSource(ds);
					(crpad.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crpad.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crpad.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crpad.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crpad.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crpad.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crpad.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crpad.ReportDefinition.ReportObjects["txtRegular"] as
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					(crpad.ReportDefinition.ReportObjects["txtDate"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Date;
					(crpad.ReportDefinition.ReportObjects["txtAmount"] as
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Amount;
					(crpad.ReportDefinition.ReportObjects["txtCharges"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Charges;
					(crpad.ReportDefinition.ReportObjects["txtTotal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Total;
					(crpad.ReportDefinition.ReportObjects["txtTotalPayments"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TotalPayments;
					// Same three handled values as report 9, with the same fallback to the
					// layout's text.
					switch (m_DurationType)
					{
						case 0: 
							(crpad.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Years";
							(crpad.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Years";
							break;
						case 1:
							(crpad.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Months";
							(crpad.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Months";
							break;
						case 2:
							(crpad.ReportDefinition.ReportObjects["txtDuration"] as
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration;
							(crpad.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Payments";
							// After the switch, txtAdditional, txtPeriodical, txtInterestSave and
							// txtTimeSave are filled. Like report 9's extras, they do not depend
							// on m_DurationType.
							break;
					}
					(crpad.ReportDefinition.ReportObjects["txtAdditional"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Extrapay;
					(crpad.ReportDefinition.ReportObjects["txtPeriodical"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_totalpay;
					(crpad.ReportDefinition.ReportObjects["txtInterestSave"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_InterestSave;
					(crpad.ReportDefinition.ReportObjects["txtTimeSave"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_TimeSave;
					// By this point every field this report uses has been set, so the viewer gets
					// it complete.
					crystalReportViewer1.ReportSource = crpad;  
					break;
				// Report 15 fills only company, preparer, borrower, comment, principal, interest,
				// payments per year, regular payment and duration.
				case 15:
				// Unlike every other case, no SetDataSource call is made here. The report receives
				// only the text objects set below.
				CRPQuick crpq = new CRPQuick();
					(crpq.ReportDefinition.ReportObjects["txtCompany"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Company;
					(crpq.ReportDefinition.ReportObjects["txtPrepared"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PrepareBy;
					(crpq.ReportDefinition.ReportObjects["txtBorrower"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Borrower;
					(crpq.ReportDefinition.ReportObjects["txtComment"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Comment;
					(crpq.ReportDefinition.ReportObjects["txtPrincipal"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Principal;
					(crpq.ReportDefinition.ReportObjects["txtInterest"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Interest;
					(crpq.ReportDefinition.ReportObjects["txtPaymentsperYear"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_PaymentsperYear;
					(crpq.ReportDefinition.ReportObjects["txtRegular"] as 
						CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Regular;
					// Same years, months and payments handling as reports 5, 9 and 11.
					switch (m_DurationType)
					{
						case 0: 
							(crpq.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Years";
							(crpq.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Years";
							break;
						case 1:
							(crpq.ReportDefinition.ReportObjects["txtDuration"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration + " Months";
							(crpq.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Months";
							break;
						// Raw count, captioned "Payments".
						case 2:
							(crpq.ReportDefinition.ReportObjects["txtDuration"] as
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = m_Duration;
							(crpq.ReportDefinition.ReportObjects["Text22"] as 
								CrystalDecisions.CrystalReports.Engine.TextObject).Text = "Duration of Loan in Payments";
							break;
					}
					// Shows the report with only the header values filled in here.
					crystalReportViewer1.ReportSource = crpq;
					break;
			}
		}
	}
}
