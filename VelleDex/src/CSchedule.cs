/*
 * Builds and rebuilds a loan amortisation schedule held as an array of CScheduleItem rows, one per
 * instalment, from loan parameters kept in properties. Each recalculation walks the rows in order:
 * a row's opening principal is the previous row's remaining principal, its interest is that
 * principal times the annual rate divided by the payments per year, and its stored payment is
 * split into interest and principal portions. The walk stops early when the balance reaches zero,
 * or at the last scheduled row, which absorbs whatever principal is left. Finance charge, total of
 * payments and final payment are summed along the way, and Payments is set to the number of rows
 * used. Property setters raise per-field modified flags that IsModified packs into an integer, and
 * each completed recalculation ends by clearing the flags of all rows.
 */
using System;
using System.Windows.Forms;

namespace VelleDex
{	
	/// <summary>
	/// Loan repayment schedule.
	/// </summary>	
	public class CSchedule
	{	
		/// <summary>
		/// Constructor
		/// </summary>

		public CSchedule()
		{
			// A parameterless schedule has no rows and reports no modified fields; m_Result stays
			// null until an array is assigned, and the indexer getter throws until then.
			ClearFlag(false);
			m_Result = null;			
		}
		public CSchedule(uint Payments)
		{
			// A sized schedule starts with every field flagged as modified, and each of its rows
			// is created up front so later loops can write to any index below that count without a
			// null check.
			ClearFlag(true);
			m_Result = new CScheduleItem[Payments];
			for (int i=0;i<Payments;i++)
			{
				m_Result[i] = new CScheduleItem();
			}			
		}

		public void ClearAllFlag()
		{
			// Resets the flag of every row in the array, not only the rows counted by Payments, so
			// every element must be non-null.
			for (uint i=0;i<m_Result.Length;i++)
			{
				m_Result[i].ClearFlag(false); 
			}
		}
		/// <summary>
		/// Builds the schedule from row 0 onward using the payment already stored in each row and
		/// the date in row 0; the array must hold at least NumPaymentPerYear * LoanofYear rows. The
		/// method value picks the interest rule for row 0 (0 and 1 are handled alike) and, only for
		/// 0, how later dates are derived; for other values later rows copy the previous date.
		/// </summary>
		public bool ReCalculate(int method)
		{
			int i;
			// Row 0 starts from the amount actually financed: the loan amount less extra loan
			// charges and prepaid interest, e.g. 10000 - 200 - 50 = 9750.
			m_Result[0].Principal = m_PrincipalAmount - AdditionLoanCharges - PrepaidInterest;
			switch(method)
			{
				case 0:
					// Periodic interest is the annual rate divided by payments per year, applied
					// to the opening principal; the product is taken in double and rounded to
					// cents, e.g. 9750 at 0.06 with 12 payments gives 48.75.
					m_Result[0].Interest = (decimal)((double)m_Result[0].Principal*((double)(m_InterestRate/m_NumPaymentPerYear)));
					m_Result[0].Interest = decimal.Round(m_Result[0].Interest,2);
					break;
				case 1:
					m_Result[0].Interest = (decimal)((double)m_Result[0].Principal*((double)(m_InterestRate/m_NumPaymentPerYear)));
					m_Result[0].Interest = decimal.Round(m_Result[0].Interest,2);
					break;
			}
			// The payment itself is not computed here; the caller's value in the row is only
			// rounded to cents.
			m_Result[0].Payment = decimal.Round(m_Result[0].Payment,2);
			m_Result[0].PrincipalPortion = m_Result[0].Payment - m_Result[0].Interest;
			// When the payment does not cover the interest, all of it counts as interest and the
			// shortfall stays in RemainInterest: interest 10.00 and payment 8.00 give a principal
			// portion of -2.00, an interest portion of 8.00 and 2.00 remaining interest.
			m_Result[0].InterestPortion = (m_Result[0].PrincipalPortion > 0) ? m_Result[0].Interest : m_Result[0].Payment;
			m_Result[0].InterestRate = m_InterestRate;
			m_Result[0].RemainInterest = m_Result[0].Interest - m_Result[0].InterestPortion;
			m_Result[0].RemainPrincipal = m_Result[0].Principal - m_Result[0].PrincipalPortion;
			
			// Totals restart from row 0 so repeated calls do not add onto an earlier run.
			m_FinanceCharge = m_Result[0].Interest;
			m_TotalofPayment = m_Result[0].Payment;

			// Runs through the scheduled count of instalments, e.g. 12 a year over 30 years gives
			// rows 1 to 359, unless a break below ends it first.
			for (i=1;decimal.Compare(i,m_NumPaymentPerYear * m_LoanofYear)<0;i++)
			{
				
				// Defaults the date to the previous row's, which is what rows keep when method is
				// not 0.
				m_Result[i].Date = m_Result[i-1].Date;
				switch(method)
				{
					case 0:
						// Month-based frequencies offset from row 0's date by a multiple of
						// months, so the day-of-month clamp of AddMonths does not pile up: from
						// Jan 31, monthly rows fall on Feb 28 or 29, then Mar 31. Weekly rows add
						// 7 days per instalment; the cast drops any fraction of the frequency.
						switch((int)m_NumPaymentPerYear)
							{
								case 1:
									m_Result[i].Date = ((m_Result[0].Date).AddYears(i));
									break;
								case 2:
									m_Result[i].Date = ((m_Result[0].Date).AddMonths(6*i));
									break;
								case 3: 
									m_Result[i].Date = ((m_Result[0].Date).AddMonths(4*i));
									break;
								case 4:
									m_Result[i].Date = ((m_Result[0].Date).AddMonths(3*i));
									break;
								case 5:
								default:
									// Other frequencies step from the previous row by 365 divided
									// by the frequency, which may be fractional: 26 a year adds
									// about 14.04 days each time, and 5 a year adds 73.
									m_Result[i].Date = ((m_Result[i-1].Date).AddDays((double)(365/m_NumPaymentPerYear)));
									break;
								case 6:
									m_Result[i].Date = ((m_Result[0].Date).AddMonths(2*i));
									break;
								case 12:
									m_Result[i].Date = ((m_Result[0].Date).AddMonths(i));
									break;
								case 52:
									m_Result[i].Date = ((m_Result[0].Date).AddDays(7*i));
									break;
							}
						break;
				}
				// Each row opens with the balance the previous row left.
				m_Result[i].Principal = m_Result[i-1].RemainPrincipal;
				
				// Interest left unpaid by an earlier short payment is added to this row's interest
				// before rounding; this uses the schedule-wide rate, not the row's own.
				m_Result[i].Interest = (decimal)((double)m_Result[i].Principal*((double)(m_InterestRate/m_NumPaymentPerYear))) + m_Result[i-1].RemainInterest;
				m_Result[i].Interest = decimal.Round(m_Result[i].Interest,2);

				m_Result[i].Payment = decimal.Round(m_Result[i].Payment,2);
				m_Result[i].PrincipalPortion = m_Result[i].Payment - m_Result[i].Interest;
				m_Result[i].InterestPortion = (m_Result[i].PrincipalPortion > 0) ? m_Result[i].Interest : m_Result[i].Payment;
				m_Result[i].InterestRate = m_InterestRate;
				m_Result[i].RemainInterest = m_Result[i].Interest - m_Result[i].InterestPortion;
				m_Result[i].RemainPrincipal = m_Result[i].Principal - m_Result[i].PrincipalPortion;
				// A balance above zero means the loan continues; otherwise this payment overshoots
				// and the branch below trims it.
				if (m_Result[i].RemainPrincipal> 0)
				{
					m_FinanceCharge += m_Result[i].Interest;
					m_TotalofPayment += m_Result[i].Payment;
				}
				else
				{
					// Adding the non-positive remainder trims the payment to exactly what clears
					// the loan: principal 50.00, interest 0.50 and payment 88.85 leave -38.35, so
					// the principal portion becomes 50.00 and the payment 50.50.
					m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
					m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
					m_Result[i].RemainPrincipal = 0;
					m_FinalPayment = m_Result[i].Payment;
					m_FinanceCharge += m_Result[i].Interest;
					m_TotalofPayment += m_Result[i].Payment;
					break;
				}

				// On the last scheduled row any balance still owed is folded in as a larger
				// closing payment; only that remainder is added to the total because the row's
				// payment was already counted above.
				if(i == Payments - 1)
				{
					m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
					m_Result[i].InterestRate = m_InterestRate;
					m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
					m_TotalofPayment += m_Result[i].RemainPrincipal;
					m_Result[i].RemainPrincipal = (decimal)0.00;
					m_FinalPayment = m_Result[i].Payment;
					break;
				}
			}	
			// When a break ends the loop, i is the index of the last row used, so i+1 is the
			// number of rows in the schedule.
			Payments = (i+1);
			// Rows just rewritten are marked unmodified.
			ClearAllFlag();
			return true;
		}

		/// <summary>
		/// Rebuilds the schedule from row posi onward while keeping earlier rows, after resetting
		/// Payments to the full term. With finterest set, a new level payment is worked out from
		/// row posi's principal and rate; with fpayment set, row posi's payment is copied to every
		/// later row. Returns false before changing anything when the frequency is zero.
		/// </summary>
		public bool ReCalculate(int posi,bool finterest,bool fpayment)
		{
			int i = posi;
			if (NumPaymentPerYear==0)
			{
				MessageBox.Show("Number of Payment/Year must bigger than 0","Error");
				return false;
			}
			// Overwrites any shorter count left by an earlier run, so the whole term is available
			// again; the frequency is truncated to an integer here.
			Payments = (int)NumPaymentPerYear*m_LoanofYear;
			if(finterest)
			{
				decimal rate = m_Result[i].InterestRate;
				double compound =1.0;
				double periodRate = (double)m_Result[i].InterestRate/(double)NumPaymentPerYear;
				// Builds (1 + q) raised to the number of instalments left, Payments - posi.
				for (i=posi;i<Payments;i++)
				{
					 compound =compound*(periodRate+1);
				}
				// Level-payment formula from instalment posi onward: Principal * q * (1+q)^n /
				// ((1+q)^n - 1), where q is the rate per instalment and n is the number of
				// instalments left. For example, 1000 at 0.12 with 12 payments a year gives q =
				// 0.01, n = 12, (1.01)^12 ≈ 1.1268 and a payment of about 88.85. At a zero rate the
				// principal is shared out over the instalments left.
				decimal levelPayment = periodRate == 0 ? m_Result[posi].Principal / (Payments - posi) : (decimal)((double)m_Result[posi].Principal * periodRate *(compound /(compound-1.0)));
				// Every remaining row gets the rounded level payment and the rate taken from row
				// posi.
				for (i=posi;i<Payments;i++)
				{
					m_Result[i].Payment = decimal.Round(levelPayment,2);
					m_Result[i].InterestRate = rate;
				}
			}

			// Read after the step above, so with both flags set the level payment just computed is
			// what gets copied; with only fpayment it is whatever the caller placed in row posi.
			decimal payment = m_Result[posi].Payment;
			if(fpayment)
			{
				for (i=posi;i<Payments;i++)
				{
					m_Result[i].Payment = payment;
				}
			}
			
			m_FinanceCharge = (decimal)0.00;
			m_TotalofPayment = (decimal)0.00;
			// Rows before posi keep their values and only count toward the totals; from posi on
			// each row is replayed.
			for (i=0;i<Payments;i++)
			{
				if (i<posi)
				{
					m_FinanceCharge += m_Result[i].Interest;
					m_TotalofPayment += m_Result[i].Payment;
				}
				else
				{
					if (i == 0)
					{
						// When the replay starts at row 0 its principal is rebuilt from the loan
						// amount.
						m_Result[0].Principal = m_PrincipalAmount - AdditionLoanCharges - PrepaidInterest;
						// Interest here uses each row's own InterestRate, so rates can differ row
						// to row, and no unpaid interest from the previous row is carried in.
						m_Result[0].Interest = (decimal)((double)m_Result[0].Principal*((double)(m_Result[0].InterestRate/m_NumPaymentPerYear)));
						
					}
					else
					{
						m_Result[i].Principal = m_Result[i-1].RemainPrincipal;
						m_Result[i].Interest = (decimal)((double)m_Result[i].Principal * ((double)(m_Result[i].InterestRate/m_NumPaymentPerYear)));
					}
					
					m_Result[i].Interest = decimal.Round(m_Result[i].Interest,2);
					m_Result[i].Payment = decimal.Round(m_Result[i].Payment,2);
					m_Result[i].PrincipalPortion = m_Result[i].Payment - m_Result[i].Interest;
					m_Result[i].InterestPortion = (m_Result[i].PrincipalPortion > 0) ? m_Result[i].Interest : m_Result[i].Payment;
					m_Result[i].RemainInterest = m_Result[i].Interest - m_Result[i].InterestPortion;
					m_Result[i].RemainPrincipal = m_Result[i].Principal - m_Result[i].PrincipalPortion;
					// Same closing rules as in ReCalculate(int): an overshoot is trimmed in the
					// else branch, and the last scheduled row absorbs any balance left.
					if (m_Result[i].RemainPrincipal> 0)
					{
						m_FinanceCharge += m_Result[i].Interest;
						m_TotalofPayment += m_Result[i].Payment;
					}
					else
					{
						m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
						m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
						m_Result[i].RemainPrincipal = (decimal)0.00;
						m_FinalPayment = m_Result[i].Payment;
						m_FinanceCharge += m_Result[i].Interest;
						m_TotalofPayment += m_Result[i].Payment;
						break;
					}

					if(i == Payments - 1)
					{
						m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
						m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
						m_TotalofPayment += m_Result[i].RemainPrincipal;
						m_Result[i].RemainPrincipal = (decimal)0.00;
						m_FinalPayment = m_Result[i].Payment;
						break;
					}					
				}
			}

			// i is the last row replayed when a break fires, giving the new row count.
			Payments =(i+1);
			ClearAllFlag();
			return true;
		}
        /// <summary>
        /// Same replay as ReCalculate(int, bool, bool), except Payments is not reset, so the level
        /// payment and the replay cover only the rows counted by the current Payments value, which
        /// earlier runs may have shortened.
        /// </summary>
        public bool ReCalculate1(int posi, bool finterest, bool fpayment)
        {
            int i = posi;
            if (NumPaymentPerYear == 0)
            {
                MessageBox.Show("Number of Payment/Year must bigger than 0", "Error");
                return false;
            }
            if (finterest)
            {
                decimal rate = m_Result[i].InterestRate;
                double compound = 1.0;
                double periodRate = (double)m_Result[i].InterestRate / (double)NumPaymentPerYear;
                for (i = posi; i < Payments; i++)
                {
                    compound = compound * (periodRate + 1);
                }
                // Same level-payment formula as the overload above, spread over Payments - posi
                // instalments.
                decimal levelPayment = periodRate == 0 ? m_Result[posi].Principal / (Payments - posi) : (decimal)((double)m_Result[posi].Principal * periodRate * (compound / (compound - 1.0)));
                for (i = posi; i < Payments; i++)
                {
                    m_Result[i].Payment = decimal.Round(levelPayment, 2);
                    m_Result[i].InterestRate = rate;
                }
            }

            decimal payment = m_Result[posi].Payment;
            if (fpayment)
            {
                for (i = posi; i < Payments; i++)
                {
                    m_Result[i].Payment = payment;
                }
            }
            
            m_FinanceCharge = (decimal)0.00;
            m_TotalofPayment = (decimal)0.00;

            for (i = 0; i < Payments; i++)
            {
                if (i < posi)
                {
					m_FinanceCharge += m_Result[i].Interest;
					m_TotalofPayment += m_Result[i].Payment;					
                }
                else
                {
                    if (i == 0)
                    {
                        m_Result[0].Principal = m_PrincipalAmount - AdditionLoanCharges - PrepaidInterest;
                        m_Result[0].Interest = (decimal)((double)m_Result[0].Principal * ((double)(m_Result[0].InterestRate / m_NumPaymentPerYear)));
                    }
                    else
                    {
                        m_Result[i].Principal = m_Result[i - 1].RemainPrincipal;
                        m_Result[i].Interest = (decimal)((double)m_Result[i].Principal * ((double)(m_Result[i].InterestRate / m_NumPaymentPerYear)));
                    }
                    m_Result[i].Interest = decimal.Round(m_Result[i].Interest, 2);
                    m_Result[i].Payment = decimal.Round(m_Result[i].Payment, 2);
                    m_Result[i].PrincipalPortion = m_Result[i].Payment - m_Result[i].Interest;
                    m_Result[i].InterestPortion = (m_Result[i].PrincipalPortion > 0) ? m_Result[i].Interest : m_Result[i].Payment;
                    m_Result[i].RemainInterest = m_Result[i].Interest - m_Result[i].InterestPortion;
                    m_Result[i].RemainPrincipal = m_Result[i].Principal - m_Result[i].PrincipalPortion;
                    if (m_Result[i].RemainPrincipal > 0)
                    {
                        m_FinanceCharge += m_Result[i].Interest;
                        m_TotalofPayment += m_Result[i].Payment;
                    }
                    else
                    {
                        m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
                        m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
                        m_Result[i].RemainPrincipal = (decimal)0.00;
                        m_FinalPayment = m_Result[i].Payment;
                        m_FinanceCharge += m_Result[i].Interest;
                        m_TotalofPayment += m_Result[i].Payment;
                        break;
                    }

                    if (i == Payments - 1)
                    {
                        m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
                        m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
                        m_TotalofPayment += m_Result[i].RemainPrincipal;
                        m_Result[i].RemainPrincipal = (decimal)0.00;
                        m_FinalPayment = m_Result[i].Payment;
                        break;
                    }
                }
            }

            Payments = (i + 1);
            ClearAllFlag();
            return true;
        }
        /// <summary>
        /// Replays the schedule for interest-only instalments over p_payments rows: with finterest
        /// set, each row from posi on pays just the periodic interest on row posi's principal, so
        /// the balance stays put and the last row pays it off.
        /// </summary>
        public bool ReCalculateInterest(int posi, bool finterest, bool fpayment, int p_payments)
        {
            int i = posi;
            if (NumPaymentPerYear==0)
            {
                MessageBox.Show("Number of Payment/Year must bigger than 0","Error");
                return false;
            }
            
            // The caller fixes the row count; the array must hold at least that many rows.
            Payments = p_payments;
            if(finterest)
            {
                decimal rate = m_Result[i].InterestRate;
                double periodRate = (double)m_Result[i].InterestRate / (double)NumPaymentPerYear;
                // The instalment is one period's interest on the opening principal: 1000 at 0.12
                // with 12 payments a year gives 10.00, and the last row then pays 1010.00.
                decimal interestPayment = (decimal)((double)m_Result[posi].Principal * periodRate);
                for (i = posi; i < Payments; i++)
                {
                    m_Result[i].Payment = decimal.Round(interestPayment, 2);
                    m_Result[i].InterestRate = rate;
                }
            }

            decimal payment = m_Result[posi].Payment;
            if(fpayment)
            {
                for (i=posi;i<Payments;i++)
                {
                    m_Result[i].Payment = payment;
                }
            }
			
			m_FinanceCharge = (decimal)0.00;
			m_TotalofPayment = (decimal)0.00;
			for (i=0;i<Payments;i++)
			{
                if (i < posi)
                {
					m_FinanceCharge += m_Result[i].Interest;
					m_TotalofPayment += m_Result[i].Payment;							
                }
                else
                {
                    if (i == 0)
                    {
                        m_Result[0].Principal = m_PrincipalAmount - AdditionLoanCharges - PrepaidInterest;
                        m_Result[0].Interest = (decimal)((double)m_Result[0].Principal * ((double)(m_Result[0].InterestRate / m_NumPaymentPerYear)));
                    }
                    else
                    {
                        m_Result[i].Principal = m_Result[i - 1].RemainPrincipal;
                        m_Result[i].Interest = (decimal)((double)m_Result[i].Principal * ((double)(m_Result[i].InterestRate / m_NumPaymentPerYear)));
                    }
                    m_Result[i].Interest = decimal.Round(m_Result[i].Interest, 2);
                    m_Result[i].Payment = decimal.Round(m_Result[i].Payment, 2);
                    m_Result[i].PrincipalPortion = m_Result[i].Payment - m_Result[i].Interest;
                    m_Result[i].InterestPortion = (m_Result[i].PrincipalPortion > 0) ? m_Result[i].Interest : m_Result[i].Payment;
                    m_Result[i].RemainInterest = m_Result[i].Interest - m_Result[i].InterestPortion;
                    m_Result[i].RemainPrincipal = m_Result[i].Principal - m_Result[i].PrincipalPortion;
                    if (m_Result[i].RemainPrincipal > 0)
                    {
                        m_FinanceCharge += m_Result[i].Interest;
                        m_TotalofPayment += m_Result[i].Payment;
                    }
                    else
                    {
                        m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
                        m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
                        m_Result[i].RemainPrincipal = (decimal)0.00;
                        m_FinalPayment = m_Result[i].Payment;
                        m_FinanceCharge += m_Result[i].Interest;
                        m_TotalofPayment += m_Result[i].Payment;
                        break;
                    }

                    if (i == Payments - 1)
                    {
                        // The remaining principal is added to the total before the step that
                        // zeroes it; this row's payment was counted already.
                        m_TotalofPayment += m_Result[i].RemainPrincipal;
                        m_Result[i].PrincipalPortion = m_Result[i].PrincipalPortion + m_Result[i].RemainPrincipal;
                        m_Result[i].Payment = m_Result[i].Payment + m_Result[i].RemainPrincipal;
                        m_Result[i].RemainPrincipal = (decimal)0.00;
                        m_FinalPayment = m_Result[i].Payment;
                        break;
                    }
                }
			}

			Payments =(i+1);
			ClearAllFlag();
			return true;
		}
		#region Member Methods
        
		/// <summary>
		/// Gives access to row ID; the getter throws when no rows exist, and an index outside the
		/// array throws as arrays do.
		/// </summary>
		public CScheduleItem this[int ID]
		{
			get // Getter the propertiy
			{
				if (m_Result==null) 
				{
					throw (new System.Exception ("Schedule is Null."));
				}							
				return m_Result[ID];
			}
			set
			{
				m_Result[ID] = value;
			}
		}
		
		#endregion	
		
		#region Member Propeties
		/// <summary>
		/// Each setter in this region raises its own modified flag, which IsModified reports;
		/// getters leave flags alone.
		/// </summary>
		public decimal PrincipalAmount
		{
			get 
			{
				return m_PrincipalAmount;
			}
			set
			{
				m_fPrincipalAmount = true;
				m_PrincipalAmount = value;
			}
		}
		public decimal InterestRate
		{
			get
			{
				return m_InterestRate;
			}
			set
			{
				m_fInterestRate = true;
				m_InterestRate = value;
			}
		}
		public decimal Duration
		{
			get
			{
				return m_Duration;
			}
			set
			{
				m_fDuration = true;
				m_Duration = value;
			}
		}
		/// <summary>
		/// Also the divisor for the periodic rate; the posi-based recalculations reject 0.
		/// </summary>
		public decimal NumPaymentPerYear
		{
			get
			{
				return m_NumPaymentPerYear;
			}
			set
			{
				m_fNumPaymentPerYear = true;
				m_NumPaymentPerYear = value;
			}
		}
		public decimal RegularPayment
		{
			get
			{
				return m_RegularPayment;
			}
			set
			{
				m_fRegularPayment = true;
				m_RegularPayment = value;
			}
		}
		public decimal FinalPayment
		{
			get
			{
				return m_FinalPayment;
			}
			set
			{
				m_fFinalPayment = true;
				m_FinalPayment = value;
			}
		}
		public decimal FinanceCharge
		{
			get
			{
				return m_FinanceCharge;
			}
			set
			{
				m_fFinanceCharge = true;
				m_FinanceCharge = value;
			}
		}
		public decimal TotalofPayment
		{
			get
			{
				return m_TotalofPayment;
			}
			set
			{
				m_fTotalofPayment = true;
				m_TotalofPayment = value;
			}
		}
		public decimal PrepaidInterest
		{
			get
			{
				return m_PrepaidInterest;
			}
			set
			{
				m_PrepaidInterest = value; 
				m_fPrepaidInterest = true;
			}
		}
		/// <summary>
		/// Setting the row count flags it too, so each recalculation, which assigns Payments,
		/// leaves this flag raised.
		/// </summary>
		public int Payments
		{
			get
			{
				return m_Payments;
			}
			set
			{
				m_fPayments = true;
				m_Payments = value;
			}
		}
		public int DaysperYear
		{
			get
			{
				return m_DaysperYear;
			}
			set
			{
				m_fDaysperYear = true;
				m_DaysperYear = value;
			}
		}
		public decimal AdditionLoanCharges
		{
			get
			{
				return m_AdditionLoanCharges;
			}
			set
			{
				m_fAdditionLoanCharges = true;
				m_AdditionLoanCharges = value;
			}
		}
		public decimal ExtraPay
		{
			get
			{
				return m_ExtraPay;
			}
			set
			{
				m_fExtraPay = true;
				m_ExtraPay = value;
			}
		}
		public decimal TotalPay
		{
			get
			{
				return m_TotalPay;
			}
			set
			{
				m_fTotalPay = true;
				m_TotalPay = value;
			}
		}
		/// <summary>
		/// Term in whole years; multiplied by NumPaymentPerYear it gives the scheduled instalment
		/// count.
		/// </summary>
		public int LoanofYear
		{
			get
			{
				return m_LoanofYear;
			}
			set
			{
				m_fLoanofYear = true;
				m_LoanofYear = value;
			}
		}

		#endregion
		
		#region Public Member MFunctions
		/// <summary>
		/// Packs the flags into one integer; the first thirteen each add a different power of two,
		/// from 0x1 for the loan amount to 0x1000 for days per year.
		/// </summary>
		public int IsModified()
		{
			int flag = 0;
			if (m_fPrincipalAmount ) flag = flag + 0x1;
			if (m_fInterestRate  ) flag = flag + 0x2;
			if (m_fDuration) flag = flag + 0x4;
			if (m_fNumPaymentPerYear  ) flag = flag + 0x8;
			if (m_fRegularPayment) flag = flag + 0x10;
			if (m_fFinalPayment) flag = flag + 0x20;
			if (m_fFinanceCharge  ) flag = flag + 0x40;
			if (m_fTotalofPayment  ) flag = flag + 0x80;
			if (m_fPrepaidInterest    ) flag = flag + 0x100;
			if (m_fAdditionLoanCharges) flag = flag + 0x200;
			if (m_fLoanofYear) flag = flag + 0x400;
			if (m_fPayments) flag = flag + 0x800;
			if (m_fDaysperYear) flag = flag + 0x1000;
			if (m_fExtraPay) flag = flag + 80192;
			if (m_fTotalPay) flag = flag + 160384;
			return flag;
		}
		/// <summary>
		/// Sets all fifteen schedule flags to the same value; it does not touch row flags, which
		/// ClearAllFlag handles, nor DurationType, which has no flag.
		/// </summary>
		public void ClearFlag(bool flag)
		{
			m_fPrincipalAmount = flag;
			m_fInterestRate = flag;
			m_fDuration = flag;
			m_fNumPaymentPerYear = flag;
			m_fRegularPayment = flag;
			m_fFinalPayment = flag;
			m_fFinanceCharge = flag;
			m_fTotalofPayment = flag;
			m_fPrepaidInterest = flag;
			m_fAdditionLoanCharges = flag;
			m_fLoanofYear = flag;
			m_fPayments = flag;
			m_fDaysperYear = flag;
			m_fExtraPay = flag;
			m_fTotalPay = flag;
		}

		#endregion		
		/// <summary>
		/// Has no modified flag, so changes to it never show in IsModified.
		/// </summary>
		public int DurationType
		{
			get
			{
				return m_DurationType;
			}
			set
			{
				m_DurationType = value;
			}
		}
        #region Local Variables
        public int m_pppayments;
        /// <summary>
        /// Rows of the schedule, indexed by instalment; its length is fixed when created and may
        /// exceed Payments after a schedule ends early.
        /// </summary>
        public CScheduleItem[] m_Result;
        private int m_LoanofYear;
        private decimal m_PrincipalAmount;
        private decimal m_InterestRate;
        private decimal m_Duration;
        private decimal m_NumPaymentPerYear;
        private decimal m_RegularPayment;
        /// <summary>
        /// Payment of the row that closed the loan in the last recalculation.
        /// </summary>
        private decimal m_FinalPayment;
        /// <summary>
        /// Sum of row interest over the rows used by the last recalculation.
        /// </summary>
        private decimal m_FinanceCharge;
        /// <summary>
        /// Sum of row payments over the same rows.
        /// </summary>
        private decimal m_TotalofPayment;
        private decimal m_PrepaidInterest;
        private decimal m_AdditionLoanCharges;
        private int m_Payments;
        private int m_DaysperYear;
        private decimal m_ExtraPay;
        private decimal m_TotalPay;
        /// <summary>
        /// One flag per settable property, raised by its setter and read by IsModified.
        /// </summary>
        private bool m_fLoanofYear;
        private bool m_fPrincipalAmount;
        private bool m_fInterestRate;
        private bool m_fDuration;
        private bool m_fNumPaymentPerYear;
        private bool m_fRegularPayment;
        private bool m_fFinalPayment;
        private bool m_fFinanceCharge;
        private bool m_fTotalofPayment;
        private bool m_fPrepaidInterest;
        private bool m_fAdditionLoanCharges;
        private bool m_fPayments;
        private bool m_fDaysperYear;
        private bool m_fExtraPay;
        private bool m_fTotalPay;
        private int m_DurationType;

        #endregion
    }
}
