// Stand-in for the Crystal Reports viewer (CrystalDecisions.Windows.Forms), which no package
// registry serves: it shows the lines of the report it is given in a read-only text box.
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;

namespace CrystalDecisions.Windows.Forms
{
	public class CrystalReportViewer : UserControl
	{
		private readonly TextBox m_Page = new TextBox();
		private object m_ReportSource;

		public CrystalReportViewer()
		{
			m_Page.Multiline = true;
			m_Page.ReadOnly = true;
			m_Page.ScrollBars = ScrollBars.Both;
			m_Page.WordWrap = false;
			m_Page.Dock = DockStyle.Fill;
			m_Page.Font = new Font(FontFamily.GenericMonospace, 9);
			Controls.Add(m_Page);
		}

		public int ActiveViewIndex { get; set; }

		public object ReportSource
		{
			get { return m_ReportSource; }
			set
			{
				m_ReportSource = value;
				ReportClass report = value as ReportClass;
				m_Page.Lines = report == null ? new string[0] : report.GetLines();
			}
		}
	}
}
