using Microsoft.Win32;

namespace VelleDex
{
	/// <summary>
	/// The company texts put on reports, each with a flag saying whether it is shown. They are kept
	/// under the current user's registry key Software\ValdaLor\EAW\Company.
	/// </summary>
	public class CCompanyData
	{
		private const string RegistryPath = @"Software\ValdaLor\EAW\Company";

		public string Company = "";
		public string Prepareby = "";
		public string Borrower = "";
		public string Comment = "";
		public bool bCompany;
		public bool bPrepareby;
		public bool bBorrower;
		public bool bComment;

		/// <summary>
		/// Reads the saved values; with nothing saved yet every field keeps its value.
		/// </summary>
		public void LoadData()
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(RegistryPath))
			{
				if (key == null)
				{
					return;
				}
				Company = (string)key.GetValue("Company", Company);
				Prepareby = (string)key.GetValue("Prepareby", Prepareby);
				Borrower = (string)key.GetValue("Borrower", Borrower);
				Comment = (string)key.GetValue("Comment", Comment);
				bCompany = (string)key.GetValue("bCompany", bCompany.ToString()) == bool.TrueString;
				bPrepareby = (string)key.GetValue("bPrepareby", bPrepareby.ToString()) == bool.TrueString;
				bBorrower = (string)key.GetValue("bBorrower", bBorrower.ToString()) == bool.TrueString;
				bComment = (string)key.GetValue("bComment", bComment.ToString()) == bool.TrueString;
			}
		}

		public void SaveData()
		{
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RegistryPath))
			{
				key.SetValue("Company", Company);
				key.SetValue("Prepareby", Prepareby);
				key.SetValue("Borrower", Borrower);
				key.SetValue("Comment", Comment);
				key.SetValue("bCompany", bCompany.ToString());
				key.SetValue("bPrepareby", bPrepareby.ToString());
				key.SetValue("bBorrower", bBorrower.ToString());
				key.SetValue("bComment", bComment.ToString());
			}
		}
	}
}
