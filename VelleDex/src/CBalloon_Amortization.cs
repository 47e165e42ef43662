using System;
using System.Windows;
using System.Windows.Forms;
namespace VelleDex
{
	public class CBalloon_Amortization:CRegular_Amortization
	{
		#region " Private Variables  "
		private int m_DurationType;
		private int m_KnowType;
		private decimal m_AmountofPayment;
		private int m_BalloonPayments;
		private decimal m_BalloonPayment;
		public decimal MaxPayments;
		#endregion

		public CBalloon_Amortization()
		{
		}

		#region " Private Functions "
		/// <summary>
		/// Counts the instalments that fit inside the term, beginning with the first payment date.
		/// Each date is stepped from the first payment date, as Calc steps them, so a month-end date
		/// does not drift; each that still falls strictly before the end date adds one. For example,
		/// a term of 3 months paid monthly gives 3, 12 months from 31 January gives 12, and a term
		/// of 10 weeks paid at 52 per year gives 10. With no payments a year none fit, as with a term
		/// in years.
		/// </summary>
		public int GetPayments() 
		{
			int nBalloon = 0;
			if (NumPaymentperYear == 0)
			{
				return 0;
			}
			DateTime sDate = DateFirstPayment;
			DateTime eDate = DateFirstPayment;
			switch (DurationType) 
			{
				case 0: //Year
					eDate = eDate.AddYears((int)NumYearofLoan);
					break;
				case 1: //Month
					eDate = eDate.AddMonths((int)NumYearofLoan);
					break;
				case 2: //Week
					eDate = eDate.AddDays((int)(NumYearofLoan * 7));
					break;
			}
			nBalloon = 1;
			while (eDate > sDate) 
			{
				switch (NumPaymentperYear) 
				{
                    case 1:
                        sDate = DateFirstPayment.AddYears(nBalloon);
                        break;
                    case 2:
                        sDate = DateFirstPayment.AddMonths(6 * nBalloon);
                        break;
                    case 3:
                        sDate = DateFirstPayment.AddMonths(4 * nBalloon);
                        break;
                    case 4:
                        sDate = DateFirstPayment.AddMonths(3 * nBalloon);
                        break;
                    case 6:
                        sDate = DateFirstPayment.AddMonths(2 * nBalloon);
                        break;
                    case 12:
                        sDate = DateFirstPayment.AddMonths(nBalloon);
                        break;
                    case 52:
                        sDate = DateFirstPayment.AddDays(7 * nBalloon);
                        break;
                    default:
                        // Other frequencies step by a whole number of days, so 24 per year gives
                        // 365/24 = 15 days.
                        sDate = DateFirstPayment.AddDays((int)(365 / NumPaymentperYear) * nBalloon);
                        break;
				}
				if (sDate >= eDate) 
				{
					break;
				}
				nBalloon += 1;
			}
			return nBalloon;

		} //End GetPayments

		#endregion  //End Private functions


		#region " Public Functions "
		public override CSchedule Calc() 
		{
			uint nPayments=0;
			decimal regPayment =0.0M;
			
			// Only a term given in years can be multiplied directly. Month and week terms are
			// counted by stepping dates.
			if(DurationType==0)
			{
				nPayments=NumPaymentperYear * NumYearofLoan;
			}
			else
			{
				nPayments=(uint)(GetPayments());
			}
			
			if(nPayments==0)
			{
				MessageBox.Show("Number of Payments must bigger than 0", "Error");
				return null;
			}

			CSchedule result = new CSchedule(nPayments);

			// This check comes after the payment count, so a zero frequency is caught first by the
			// zero-payments message.
			if (NumPaymentperYear == 0) 
			{
				MessageBox.Show("Number of Payment/year must bigger than 0", "Error");
				return null;
			}
			// With no balloon payment given, the balloon comes with the last payment of the term.
			if (BalloonPayments < 1)
			{
				BalloonPayments = (int)nPayments;
			}


			// The rate per period, for example 12 divided by 12 gives 1 per period. It is used as a
			// plain fraction, with no division by 100.
			double ratePerPeriod=(double)AnnualInterestRate / NumPaymentperYear;
			
			if(KnowType==0)
			{
				// The instalment is worked out over the full payment count on the net amount
				// financed. The balloon comes from stopping that schedule early after
				// BalloonPayments rows.
				regPayment=CalcP((int)nPayments , ratePerPeriod, PrincipalAmount-AdditionLoanCharges-PrepaidInterest);
			}
			else
			{
				regPayment = m_AmountofPayment;
			}
			regPayment = Math.Round(regPayment , 2);
			result.Duration = NumYearofLoan;
			result.DurationType = DurationType;
			result.FinalPayment = -1;
			result.FinanceCharge = -1;
			result.InterestRate = AnnualInterestRate;
			result.NumPaymentPerYear =  NumPaymentperYear;
			result.PrincipalAmount = PrincipalAmount;
			result.Payments = (int)nPayments;
			result.PrepaidInterest = PrepaidInterest;
			result.AdditionLoanCharges = AdditionLoanCharges;
			result.LoanofYear = (int)NumYearofLoan;

			result.m_Result[0].Date = DateFirstPayment;
            result.FinanceCharge = 0.00M;
            result.TotalofPayment = 0.0M;
			int i=0;
			for(i=0;i<BalloonPayments;i++)
			{
				result.m_Result[i].Payment = regPayment;
				switch(NumPaymentperYear)
				{
					// hang nam",
					case 1:
						result.m_Result[i].Date= result.m_Result[0].Date.AddYears(i);
						break;
					// nua nam",
					case 2:
						result.m_Result[i].Date= result.m_Result[0].Date.AddMonths(6*i);
						break;
					//1 /3 nam"
					case 3:
						result.m_Result[i].Date= result.m_Result[0].Date.AddMonths(4*i);
						break;
					// 1/4 nam"
					case 4:
						result.m_Result[i].Date= result.m_Result[0].Date.AddMonths(3*i);
						break;
					// 1/6 nam"
					case 6:
						result.m_Result[i].Date= result.m_Result[0].Date.AddMonths(2*i);
						break;
					// moi thang",
					case 12:
						result.m_Result[i].Date= result.m_Result[0].Date.AddMonths(i);
						break;
					// moi tuan",
					case 52:
						result.m_Result[i].Date= result.m_Result[0].Date.AddDays(7*i);
						break;
					default :
						if(i!=0)
						{
							// Unlisted frequencies chain from the previous row's date, while the
							// listed ones offset from the first date, so month-end dates do not
							// drift.
							result.m_Result[i].Date= result.m_Result[i-1].Date.AddDays((int)(365 / NumPaymentperYear));
						}
						break;
				}
				if(i==0)
				{
					result.m_Result[i].Principal = PrincipalAmount-AdditionLoanCharges-PrepaidInterest;
				}
				else
				{
					result.m_Result[i].Principal = result.m_Result[i-1].RemainPrincipal;
				}
				result.m_Result[i].Interest = Math.Round((decimal)((double)result.m_Result[i].Principal * ratePerPeriod) , 2);
				
				// When the instalment is smaller than the interest, only the instalment is booked
				// as interest paid, and the unpaid part builds up in RemainInterest.
				result.m_Result[i].InterestPortion = regPayment > result.m_Result[i].Interest ? result.m_Result[i].Interest : regPayment;
				result.m_Result[i].InterestRate = AnnualInterestRate;
				// This uses the full interest rather than InterestPortion, so it goes negative
				// when the payment is below the interest, and the principal then grows.
				result.m_Result[i].PrincipalPortion = regPayment - result.m_Result[i].Interest;
				if(i==0)
				{
					result.m_Result[i].RemainInterest = result.m_Result[i].Interest-result.m_Result[i].InterestPortion;
				}
				else
				{
					result.m_Result[i].RemainInterest = result.m_Result[i-1].RemainInterest + (result.m_Result[i].Payment > result.m_Result[i].Interest ? 0 : result.m_Result[i].Interest - result.m_Result[i].InterestPortion);
				}
				result.m_Result[i].RemainPrincipal = result.m_Result[i].Principal - result.m_Result[i].PrincipalPortion;
				
				result.FinanceCharge +=result.m_Result[i].InterestPortion;
				result.TotalofPayment+=regPayment;
				
				// tra tron goi",
				if(result.m_Result[i].RemainPrincipal <=0)
				{
					result.m_Result[i].Payment= result.m_Result[i].Payment + result.m_Result[i].RemainPrincipal;
					result.m_Result[i].PrincipalPortion+=result.m_Result[i].RemainPrincipal;
					result.TotalofPayment += result.m_Result[i].RemainPrincipal;
					result.m_Result[i].RemainPrincipal = Math.Round((decimal)0.00,2);
					i+=1;
					break;
				}
			}
			// Payments is reset to the number of rows actually filled, which may be fewer than the
			// nPayments allocated when the loan pays off early.
			result.Payments = i;
			
			// If the regular instalments did not clear the loan within BalloonPayments periods,
			// the whole remaining principal is added to the last row, and that row becomes the
			// balloon payment.
			if(result.m_Result[result.Payments-1].RemainPrincipal >0)
			{
				result.m_Result[result.Payments-1].Payment= result.m_Result[result.Payments-1].Payment+ result.m_Result[result.Payments-1].RemainPrincipal;
				result.m_Result[result.Payments-1].PrincipalPortion+=result.m_Result[result.Payments-1].RemainPrincipal;
				result.TotalofPayment += result.m_Result[result.Payments-1].RemainPrincipal;
				result.m_Result[result.Payments-1].RemainPrincipal = Math.Round((decimal)0.00 , 2);
		
			}

			result.FinalPayment = result.m_Result[result.Payments-1].Payment;
			BalloonPayment = result.FinalPayment;
			result.RegularPayment = regPayment;
			Regular_Payment = regPayment;
			
			return result;
		}
		
		#endregion 
		//PUBLIC PROPETY	

		#region " Public Property   "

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

		public int KnowType
		{
			get 
			{
				return m_KnowType;
			}
			set 
			{
				m_KnowType = value;
			}
		}
		public decimal AmountofPayment
		{
			get 
			{
				return m_AmountofPayment;
			}
			set 
			{
				m_AmountofPayment = value;
			}
		}
		public int BalloonPayments
		{
			get 
			{
				return m_BalloonPayments;
			}
			set 
			{
				m_BalloonPayments = value;
			}
		}
		

		public decimal BalloonPayment
		{
			get 
			{
				return m_BalloonPayment;
			}
			set 
			{
				m_BalloonPayment = value;
			}
		}
		#endregion

	} //End CBalloon_amortization
}
