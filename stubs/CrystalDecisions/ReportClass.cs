// Stand-in for the Crystal Reports engine (CrystalDecisions.CrystalReports.Engine), which no
// package registry serves. A report is a list of lines of named text objects, followed by the
// rows of the first table of its data set; the viewer shows those lines and PrintToPrinter prints
// them with System.Drawing.Printing. Only the members the project calls are here.
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Drawing.Printing;
using System.Linq;

namespace CrystalDecisions.CrystalReports.Engine
{
	public class ReportObject
	{
		public string Name { get; internal set; }
	}

	public class TextObject : ReportObject
	{
		public string Text { get; set; }
	}

	public class ReportObjects
	{
		internal readonly List<ReportObject> Items = new List<ReportObject>();

		public ReportObject this[string name]
		{
			get { return Items.FirstOrDefault(o => o.Name == name); }
		}
	}

	public class ReportDefinition
	{
		private readonly ReportObjects m_Objects = new ReportObjects();

		public ReportObjects ReportObjects
		{
			get { return m_Objects; }
		}
	}

	public class PrintOptions
	{
		public string PrinterName { get; set; }
	}

	public class ReportClass
	{
		private readonly ReportDefinition m_Definition = new ReportDefinition();
		private readonly PrintOptions m_PrintOptions = new PrintOptions();
		private readonly List<TextObject[]> m_Lines = new List<TextObject[]>();
		private DataSet m_Data;

		public ReportDefinition ReportDefinition
		{
			get { return m_Definition; }
		}

		public PrintOptions PrintOptions
		{
			get { return m_PrintOptions; }
		}

		public void SetDataSource(DataSet dataSet)
		{
			m_Data = dataSet;
		}

		/// <summary>
		/// Adds one line of the layout. Each part is a text object's name, or "name=text" for one
		/// that starts with a text.
		/// </summary>
		protected void AddLine(params string[] parts)
		{
			TextObject[] line = parts.Select(p => new TextObject
			{
				Name = p.Split('=')[0],
				Text = p.Contains("=") ? p.Substring(p.IndexOf('=') + 1) : ""
			}).ToArray();
			m_Definition.ReportObjects.Items.AddRange(line);
			m_Lines.Add(line);
		}

		/// <summary>The text lines, then a header and one line for each row of the data set.</summary>
		public string[] GetLines()
		{
			List<string> lines = m_Lines.Select(l => string.Join(" ", l.Select(o => o.Text))).ToList();
			if (m_Data != null && m_Data.Tables.Count > 0)
			{
				DataTable table = m_Data.Tables[0];
				lines.Add("");
				lines.Add(string.Join("", table.Columns.Cast<DataColumn>().Select(c => c.ColumnName.PadLeft(14))));
				foreach (DataRow row in table.Rows)
				{
					lines.Add(string.Join("", row.ItemArray.Select(v => Convert.ToString(v).PadLeft(14))));
				}
			}
			return lines.ToArray();
		}

		public void PrintToPrinter(int nCopies, bool collated, int startPageN, int endPageN)
		{
			string[] lines = GetLines();
			int next = 0;
			using (Font font = new Font(FontFamily.GenericMonospace, 8))
			using (PrintDocument document = new PrintDocument())
			{
				if (!string.IsNullOrEmpty(m_PrintOptions.PrinterName))
				{
					document.PrinterSettings.PrinterName = m_PrintOptions.PrinterName;
				}
				document.PrinterSettings.Copies = (short)nCopies;
				document.PrinterSettings.Collate = collated;
				document.PrintPage += (sender, e) =>
				{
					// Mono's printer surface counts in points (1/72 inch), while the page's bounds
					// are in hundredths of an inch: the transform makes them agree. Mono hands the
					// same graphics to every page, so each page starts from no transform.
					e.Graphics.ResetTransform();
					if (Type.GetType("Mono.Runtime") != null)
					{
						e.Graphics.ScaleTransform(0.72f, 0.72f);
					}
					// The print shrinks until the widest line keeps to the margins.
					float scale = Math.Min(1f, e.MarginBounds.Width / lines.Max(l => e.Graphics.MeasureString(l, font).Width));
					e.Graphics.ScaleTransform(scale, scale);
					float y = e.MarginBounds.Top;
					while (next < lines.Length && y + font.Height * scale <= e.MarginBounds.Bottom)
					{
						e.Graphics.DrawString(lines[next++], font, Brushes.Black, e.MarginBounds.Left / scale, y / scale);
						y += font.Height * scale;
					}
					e.HasMorePages = next < lines.Length;
				};
				document.Print();
			}
		}
	}
}
