using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace VelleDex
{
	/// <summary>
	/// Summary description for Form3.
	/// </summary>
	public class Form3 : System.Windows.Forms.Form
	{
		protected internal CCompanyData m_companydata = new CCompanyData();
		protected System.Windows.Forms.PrintDialog printDialog1;
		protected string m_Comment = "";
		protected string m_Company = "";
		protected string m_PreparedBy = "";
		protected string m_Borrower = "";

		public  bool m_Modify = false;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public string m_Demo;
		private string m_Author;

		public Form3()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Each field is overwritten only when its matching flag is set after LoadData; otherwise
		/// it keeps its current value, which is empty unless set earlier.
		/// </summary>
		protected void LoadCompany()
		{
			m_companydata.LoadData();
			if(m_companydata.bCompany)
			{
				m_Company = m_companydata.Company;
			}
			if(m_companydata.bPrepareby)
			{
				m_PreparedBy = m_companydata.Prepareby;
			}
			if(m_companydata.bBorrower)
			{
				m_Borrower = m_companydata.Borrower;
			}
			if(m_companydata.bComment)
			{
				m_Comment = m_companydata.Comment;
			}
		}

		/// <summary>
		/// For all numeric Key_Press Events </summary>
		/// <param name="riKeyAscii">KeyAscii passed by VB</param>
		/// <param name="roTB">TextBox control of Key_Press Event</param>
		/// <returns></returns>
		public Keys CkKeyPressNumeric(Keys riKeyAscii, TextBox roTB)
		{
			switch (riKeyAscii) 
			{
				case Keys.Back: case Keys.Insert: case Keys.Delete:
					break;
				case Keys.D0: case Keys.D1: case Keys.D2: case Keys.D3: case Keys.D4:
				case Keys.D5: case Keys.D6: case Keys.D7: case Keys.D8: case Keys.D9:
					break;
				default:
					// Any other key is rejected by returning Keys.None. The divide key is kept
					// only when the box's Tag compares after "/".
					if (riKeyAscii != Keys.Divide || 
						roTB.Tag.ToString().CompareTo("/") <= 0)
					{
						return Keys.None;
					}
					break;
			}
			// A key typed while text is selected clears the whole box, not just the selection.
			if (roTB.SelectionLength != 0)
			{
				roTB.Text = "";
			}
			return riKeyAscii;
		}

		/// <summary>
		/// Unformat according to the mask in the Tag </summary>
		/// <param name="roTB">Text Box control</param>
		/// <returns>A Unformatted string</returns>
		public string UnFmt_T_B(TextBox roTB)
		{
			string strValue;
			decimal decValue = 0.00m;

			strValue = roTB.Text;

			// Remove the format characters
			strValue = strValue.Replace("$", "");
			strValue = strValue.Replace(",", "");
			strValue = strValue.Replace("(", "");
			strValue = strValue.Replace(")", "");
			strValue = strValue.Replace("%", "");

			// change the value to decimal type
			try
			{
				// Empty or unparsable text becomes 0, so this never throws on bad input.
				if (strValue == "")
				{
					decValue = 0.00m;
				}
				else
				{
					decValue = Convert.ToDecimal(strValue);
				}
			}
			catch (FormatException)
			{
				decValue = 0.00m;
			}
			roTB.Text.CompareTo("%");
			// Scaling uses the original text, so "12%" gives 0.12.
			if (roTB.Text.IndexOf("%") > 0)
			{
				decValue /= 100;
			}

			// Parentheses mean negative, so "($1,234.50)" returns "-1234.50".
			if (roTB.Text.IndexOf("(") >= 0 && roTB.Text.IndexOf(")") >= 0)
			{
				decValue *= -1; 	// Turn a Negative Number
			}
			// Plain ToString keeps every decimal, so "7.5%" gives 0.075 rather than 0.08.
			strValue = decValue.ToString();
			return strValue;
		}

		/// <summary>
		/// Formate Text Box according to MASK in the TAG</summary>
		/// <param name="roTB">Text Box control </param>
		/// <returns>Formatted string</returns>
		public string Fmt_T_B(TextBox roTB)
		{
			string strMask = roTB.Tag.ToString();
			string strResult;
			decimal decValue;
			
			// A mask with ";" holds positive and negative sections. The absolute value is
			// formatted with the section for its sign, so that section supplies the sign: Tag
			// "$#,##0.00;($#,##0.00)" with "-1234.5" or "(1234.5)" gives "($1,234.50)".
			if (strMask.IndexOf(";") > 0)
			{
				if (roTB.Text.IndexOf("-") >= 0 || 
					(roTB.Text.IndexOf("(")>=0 && roTB.Text.IndexOf(")")>0))
				{
					try
					{
						decValue = Math.Abs(decimal.Parse(roTB.Text, System.Globalization.NumberStyles.Number | System.Globalization.NumberStyles.AllowParentheses));
					}
					catch (FormatException)
					{
						decValue = 0.00m;
					}
					strResult = decValue.ToString(strMask.Substring(strMask.IndexOf(";")+1));
				}
				else
				{
					try
					{
						decValue = Math.Abs((Convert.ToDecimal(roTB.Text)));
					}
					catch (FormatException)
					{
						decValue = 0.00m;
					}
					strResult = decValue.ToString(strMask.Substring(0, strMask.IndexOf(";")));
				}
			}
			else 
			{
				try
				{
					decValue = Convert.ToDecimal(roTB.Text);
				}
				catch (FormatException)
				{
					decValue = 0.00m;
				}
				strResult = decValue.ToString(strMask);
			}
			return strResult;
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.printDialog1 = new System.Windows.Forms.PrintDialog();
			// 
			// Form3
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(115, 0);
			this.Name = "Form3";
			this.Text = "Form3";

		}
		#endregion

		public string Author
		{
			get
			{
				// Returns "OK" only for one exact stored value, otherwise null.
				if ( m_Author == "Jordan Sample" ) 
				{
					return "OK";
				}
				return null;
			}
			set
			{
				m_Author = value;
			}
		}
	}
}
