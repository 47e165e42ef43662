/*
 * Checks Form3's text-box helpers, which read the format mask from each box's Tag. It also checks
 * the company data's round trip through the registry and FormReport's choice and filling of
 * layouts. The registry test runs inside KeepingCompanyData so that the user's own saved values
 * survive it. The report tests show a FormReport, take the report its viewer was given, and read
 * both named text objects and the report's lines.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Windows.Forms;
using Microsoft.Win32;
using Xunit;

namespace VelleDex.Tests
{
	public class Form3Tests
	{
		static TextBox Box(string text, string mask)
		{
			return new TextBox { Text = text, Tag = mask };
		}

		[Fact]
		public void UnFmtTBReadsMoneyPercentAndNegativeValues()
		{
			Form3 f = new Form3();
			// Currency signs and group separators are dropped, parentheses make the value
			// negative, and a percent divides by 100 (7.5% gives 0.075). Text with no number reads
			// as zero.
			Assert.Equal(1234.50m, decimal.Parse(f.UnFmt_T_B(Box("$1,234.50", ""))));
			Assert.Equal(-1234.50m, decimal.Parse(f.UnFmt_T_B(Box("($1,234.50)", ""))));
			Assert.Equal(0.12m, decimal.Parse(f.UnFmt_T_B(Box("12%", ""))));
			Assert.Equal(0.075m, decimal.Parse(f.UnFmt_T_B(Box("7.5%", ""))));
			Assert.Equal(0m, decimal.Parse(f.UnFmt_T_B(Box("abc", ""))));
		}

		[Fact]
		public void FmtTBFormatsByTheMaskInTheTag()
		{
			Form3 f = new Form3();
			const string money = "$#,##0.00;($#,##0.00)";
			Assert.Equal("$1,234.50", f.Fmt_T_B(Box("1234.5", money)));
			Assert.Equal("($1,234.50)", f.Fmt_T_B(Box("-1234.5", money)));
			// A value already in parentheses is read as negative before formatting; text that is
			// not a number formats as zero.
			Assert.Equal("($1,234.50)", f.Fmt_T_B(Box("(1234.5)", money)));
			Assert.Equal("12.500%", f.Fmt_T_B(Box("0.125", "0.000%")));
			Assert.Equal("0.000%", f.Fmt_T_B(Box("x", "0.000%")));
		}

		[Fact]
		public void CkKeyPressNumericTakesDigitsAndEditKeysOnly()
		{
			Form3 f = new Form3();
			TextBox box = Box("123", "0");
			Assert.Equal(Keys.D7, f.CkKeyPressNumeric(Keys.D7, box));
			Assert.Equal(Keys.Back, f.CkKeyPressNumeric(Keys.Back, box));
			Assert.Equal(Keys.None, f.CkKeyPressNumeric(Keys.A, box));
			Assert.Equal("123", box.Text);

			// With the whole text selected, a typed digit removes the selection but is only
			// returned, not inserted, so the box is left empty.
			box.SelectAll();
			f.CkKeyPressNumeric(Keys.D1, box);
			Assert.Equal("", box.Text);
		}

		const string CompanyPath = @"Software\ValdaLor\EAW\Company";

		/// <summary>Runs action, then leaves the user's company data as it was found.</summary>
		static void KeepingCompanyData(Action action)
		{
			// absent is the outermost of the three keys that does not exist yet, or null when the
			// company key is already there. Deleting it afterwards removes every key the test
			// created, parents included.
			string absent = new[] { @"Software\ValdaLor", @"Software\ValdaLor\EAW", CompanyPath }.FirstOrDefault(p =>
			{
				using (RegistryKey key = Registry.CurrentUser.OpenSubKey(p)) return key == null;
			});
			List<Tuple<string, object, RegistryValueKind>> values = new List<Tuple<string, object, RegistryValueKind>>();
			// Each value is kept with its kind so it is written back as the same registry type.
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(CompanyPath))
				if (key != null) values.AddRange(key.GetValueNames().Select(n => Tuple.Create(n, key.GetValue(n), key.GetValueKind(n))));
			try
			{
				action();
			}
			finally
			{
				// With false, a missing key is no error. When the company key existed, it is
				// deleted and rebuilt from the kept values, which also drops any value the test
				// added.
				Registry.CurrentUser.DeleteSubKeyTree(absent ?? CompanyPath, false);
				if (absent == null)
					using (RegistryKey key = Registry.CurrentUser.CreateSubKey(CompanyPath))
						values.ForEach(v => key.SetValue(v.Item1, v.Item2, v.Item3));
			}
		}

		[Fact]
		public void CompanyDataSavedIsLoadedAgain()
		{
			CCompanyData read = new CCompanyData();
			KeepingCompanyData(() =>
			{
				new CCompanyData { Company = "Acme Loans", Prepareby = "Pat", Borrower = "Lee", Comment = "Draft", bCompany = true, bComment = true }.SaveData();
				read.LoadData();
			});

			// Flags left unset are saved as False and load back as false.
			Assert.Equal(new object[] { "Acme Loans", "Pat", "Lee", "Draft", true, false, false, true },
				new object[] { read.Company, read.Prepareby, read.Borrower, read.Comment, read.bCompany, read.bPrepareby, read.bBorrower, read.bComment });
		}

		static ReportClass Preview(FormReport f)
		{
			f.Show();
			// The viewer must be the form's first control; its ReportSource is read once the form
			// has been shown.
			ReportClass report = (ReportClass)((CrystalReportViewer)f.Controls[0]).ReportSource;
			f.Close();
			return report;
		}

		static string Text(ReportClass report, string name)
		{
			return ((TextObject)report.ReportDefinition.ReportObjects[name]).Text;
		}

		[Fact]
		public void FormReportShowsTheRegularLayoutWithItsFieldsAndRows()
		{
			FormReport f = new FormReport { m_ReportN = 1, m_Company = "Acme Loans", m_Principal = "$10,000.00", m_Duration = "1" };
			DataTable rows = f.ds.Tables.Add("Schedule");
			rows.Columns.Add("Payment");
			// The data set's first table gives the rows, so the report's last line is this row
			// right-aligned in 14 characters, hence the Trim.
			rows.Rows.Add("$888.49");

			ReportClass report = Preview(f);

			Assert.IsType<CRPRegular>(report);
			Assert.Equal("Acme Loans", Text(report, "txtCompany"));
			Assert.Equal("$10,000.00", Text(report, "txtPrincipal"));
			Assert.Equal("1", Text(report, "txtDuration"));
			Assert.Contains("Principal Amount: $10,000.00", report.GetLines());
			Assert.Equal("$888.49", report.GetLines().Last().Trim());
		}

		[Fact]
		public void FormReportShowsTheQuickLayoutWithTheDurationInItsUnit()
		{
			// m_ReportN 15 picks the quick layout, and m_DurationType 1 puts the months unit both
			// in the duration field and in its label line.
			ReportClass report = Preview(new FormReport { m_ReportN = 15, m_Regular = "$332.14", m_Duration = "36", m_DurationType = 1 });

			Assert.IsType<CRPQuick>(report);
			Assert.Equal("$332.14", Text(report, "txtRegular"));
			Assert.Equal("36 Months", Text(report, "txtDuration"));
			Assert.Contains("Duration of Loan in Months 36 Months", report.GetLines());
		}
	}
}
