/*
 * Defines the report layouts as lines of named text objects. CRPLayout's constructor adds the
 * title, the labelled company and loan-term lines and, when asked, five totals lines. Each
 * subclass passes its title and may append lines of its own. A part written "name=text" is a fixed
 * label. The other part on a line starts empty and is found by name through
 * ReportDefinition.ReportObjects to be given its text.
 */
using CrystalDecisions.CrystalReports.Engine;

namespace VelleDex
{
	/// <summary>
	/// The report layouts FormReport fills: a title, the company texts, the loan terms and, but for
	/// the quick layout, the totals; the schedule rows follow from the data set.
	/// </summary>
	public abstract class CRPLayout : ReportClass
	{
		protected CRPLayout(string title, bool totals)
		{
			AddLine("Text1=" + title);
			AddLine("Text2=Company:", "txtCompany");
			AddLine("Text3=Prepared by:", "txtPrepared");
			AddLine("Text4=Borrower:", "txtBorrower");
			AddLine("Text5=Comment:", "txtComment");
			AddLine("Text6=Principal Amount:", "txtPrincipal");
			AddLine("Text7=Annual Interest Rate:", "txtInterest");
			AddLine("Text22=Duration of Loan", "txtDuration");
			AddLine("Text8=Payments per Year:", "txtPaymentsperYear");
			AddLine("Text9=Regular Payment:", "txtRegular");
			// CRPQuick passes false, so its report has no lines for first-payment date, amount
			// financed, finance charge, total or count; looking up txtDate to txtTotalPayments in
			// it finds nothing.
			if (totals)
			{
				AddLine("Text10=First Payment Date:", "txtDate");
				AddLine("Text11=Amount Financed:", "txtAmount");
				AddLine("Text12=Finance Charge:", "txtCharges");
				AddLine("Text13=Total of Payments:", "txtTotal");
				AddLine("Text14=Number of Payments:", "txtTotalPayments");
			}
		}
	}

	public class CRPRegular : CRPLayout
	{
		public CRPRegular() : base("Regular Amortization Schedule", true) { }
	}

	public class CRPBalloon : CRPLayout
	{
		public CRPBalloon() : base("Balloon Payment Schedule", true) { }
	}

	public class CRPInterestOnly : CRPLayout
	{
		public CRPInterestOnly() : base("Interest Only Schedule", true) { }
	}

	public class CRPBiWeekly : CRPLayout
	{
		/// <summary>
		/// The base constructor runs first, so this line comes after every shared line, totals
		/// included.
		/// </summary>
		public CRPBiWeekly() : base("Bi-weekly Schedule", true)
		{
			AddLine("Text15=Interest Based on:", "txtBaseOn");
		}
	}

	public class CRPVariable : CRPLayout
	{
		public CRPVariable() : base("Variable Principal Payment Schedule", true)
		{
			AddLine("Text16=Additional Payments:", "txtAddPayments");
			AddLine("Text17=Interest Saved:", "txtInterestSave");
			AddLine("Text18=Payments Saved:", "txtTimeSave");
		}
	}

	public class CRPAddtional : CRPLayout
	{
		public CRPAddtional() : base("Extra Principal Payment Schedule", true)
		{
			AddLine("Text16=Extra Principal Payment:", "txtAdditional");
			AddLine("Text19=Total Periodical Payment:", "txtPeriodical");
			AddLine("Text17=Interest Saved:", "txtInterestSave");
			AddLine("Text18=Payments Saved:", "txtTimeSave");
		}
	}

	public class CRPQuick : CRPLayout
	{
		public CRPQuick() : base("Quick Calculation", false) { }
	}
}
