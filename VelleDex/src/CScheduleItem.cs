/*
 * Holds the values of one schedule row, each a private field behind a property whose setter also
 * raises that field's own flag. Getters leave the flags alone, and a setter raises its flag even
 * when the new value equals the old one. ClearFlag writes one value to all ten flags, so after
 * ClearFlag(false) a flag is true only for a property set since then.
 */
using System;

namespace VelleDex
{
	/// <summary>
	/// One instalment of a CSchedule. Setting a property marks it modified, as CSchedule does with its
	/// own terms.
	/// </summary>
	public class CScheduleItem
	{
		/// <summary>
		/// Each value field is followed by its flag. A new property needs such a pair, a setter
		/// that raises the flag, and a line in ClearFlag. Until set, the date holds DateTime's
		/// default, each decimal holds zero and each flag is false.
		/// </summary>
		private DateTime m_Date;
		private bool m_fDate;
		private decimal m_Principal;
		private bool m_fPrincipal;
		private decimal m_Interest;
		private bool m_fInterest;
		private decimal m_Payment;
		private bool m_fPayment;
		private decimal m_PrincipalPortion;
		private bool m_fPrincipalPortion;
		private decimal m_InterestPortion;
		private bool m_fInterestPortion;
		private decimal m_InterestRate;
		private bool m_fInterestRate;
		private decimal m_RemainInterest;
		private bool m_fRemainInterest;
		private decimal m_RemainPrincipal;
		private bool m_fRemainPrincipal;
		private decimal m_AddPrincipalPortion;
		private bool m_fAddPrincipalPortion;

		public DateTime Date
		{
			get { return m_Date; }
			set { m_fDate = true; m_Date = value; }
		}
		public decimal Principal
		{
			get { return m_Principal; }
			set { m_fPrincipal = true; m_Principal = value; }
		}
		public decimal Interest
		{
			get { return m_Interest; }
			set { m_fInterest = true; m_Interest = value; }
		}
		public decimal Payment
		{
			get { return m_Payment; }
			set { m_fPayment = true; m_Payment = value; }
		}
		public decimal PrincipalPortion
		{
			get { return m_PrincipalPortion; }
			set { m_fPrincipalPortion = true; m_PrincipalPortion = value; }
		}
		public decimal InterestPortion
		{
			get { return m_InterestPortion; }
			set { m_fInterestPortion = true; m_InterestPortion = value; }
		}
		public decimal InterestRate
		{
			get { return m_InterestRate; }
			set { m_fInterestRate = true; m_InterestRate = value; }
		}
		public decimal RemainInterest
		{
			get { return m_RemainInterest; }
			set { m_fRemainInterest = true; m_RemainInterest = value; }
		}
		public decimal RemainPrincipal
		{
			get { return m_RemainPrincipal; }
			set { m_fRemainPrincipal = true; m_RemainPrincipal = value; }
		}
		public decimal AddPrincipalPortion
		{
			get { return m_AddPrincipalPortion; }
			set { m_fAddPrincipalPortion = true; m_AddPrincipalPortion = value; }
		}

		/// <summary>
		/// Sets every modified flag to the given value; false marks nothing as modified.
		/// </summary>
		public void ClearFlag(bool flag)
		{
			// All ten flags must be listed here; one left out would keep its old state across a
			// reset.
			m_fDate = flag;
			m_fPrincipal = flag;
			m_fInterest = flag;
			m_fPayment = flag;
			m_fPrincipalPortion = flag;
			m_fInterestPortion = flag;
			m_fInterestRate = flag;
			m_fRemainInterest = flag;
			m_fRemainPrincipal = flag;
			m_fAddPrincipalPortion = flag;
		}
	}
}
