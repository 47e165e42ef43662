/*
 * Builds a biweekly amortization schedule from loan settings held on the inherited base. Calc
 * checks the inputs and derives a 14-day periodic rate. It then fills rows in order, each opening
 * with the previous row's remaining principal, and trims the row that clears the balance. Finally
 * it stores the payment count and compares the total paid with twelve MonthlyPay amounts per year.
 * Each input error shows a message box and returns null.
 */
namespace VelleDex
{
    public class CBiWeekly_Amortization : CRegular_Amortization
    {
        public CBiWeekly_Amortization()
        {
        }
        /// <summary>
        /// A value of 1 selects a 365-day year for the periodic rate; any other value selects a
        /// 360-day year.
        /// </summary>
        private int m_DaysperYear=0;
        public int DaysperYear{
            get{ return m_DaysperYear;}
            set{ m_DaysperYear = value;}
        }
        /// <summary>
        /// Calc sets this to twelve MonthlyPay amounts per loan year minus the schedule's total
        /// paid, rounded to cents.
        /// </summary>
        private decimal m_InterestSave=0;
        public decimal InterestSave{
            get{ return m_InterestSave;}
            set{ m_InterestSave = value;}
        }
        /// <summary>
        /// Calc sets this to the number of rows actually used, which is fewer than 26 per year when
        /// the balance clears early.
        /// </summary>
        private int m_NumofPayments=0;
        public int NumofPayments{
            get{ return m_NumofPayments;}
            set{ m_NumofPayments = value;}
        }
	
        /// <summary>
        /// Calc reads this only to compute InterestSave; it plays no part in the schedule rows.
        /// </summary>
        private decimal m_MonthlyPay;
        public decimal MonthlyPay
        {
            get{return m_MonthlyPay; }
            set{m_MonthlyPay = value; }
        }

        public override VelleDex.CSchedule Calc()
        {
            #region parameter check
            // The schedule is sized before the zero check, at 26 rows per loan year.
            CSchedule result=new CSchedule(NumYearofLoan*26);
            if (NumYearofLoan*26==0)
            {
                System.Windows.Forms.MessageBox.Show("Number of Payments must bigger than 0","Error");
                return null;
            }
			
            // This value is only checked for zero; the schedule itself always uses 26 payments per
            // year.
            if (NumPaymentperYear==0)
            {
                System.Windows.Forms.MessageBox.Show("Number of Payment/year must bigger than 0","Error");
                return null;
            }
            #endregion
            #region Calculate
            // The periodic rate is the annual rate per day times 14 days. For example, 0.06 on a
            // 365-day basis gives 0.06/365*14, about 0.0023014.
            double dInterestRate = (double)AnnualInterestRate/(DaysperYear==1?365:360)*14;

            // A payment below one period's interest on the net financed amount is rejected,
            // because the balance would grow instead of shrinking.
            if ((decimal)((double)(PrincipalAmount-PrepaidInterest-AdditionLoanCharges ) * dInterestRate)>Regular_Payment)
            {
                System.Windows.Forms.MessageBox.Show("Payment too small.","Error");
                return null;
            }

			
            #region set header of result
            result.DaysperYear=this.DaysperYear;
            result.FinalPayment=0.00m;
            result.FinanceCharge=0.00m;
            result.InterestRate=AnnualInterestRate;
            result.NumPaymentPerYear=26;
            result.PrincipalAmount=PrincipalAmount;
            result.PrepaidInterest=PrepaidInterest;
            result.AdditionLoanCharges=AdditionLoanCharges;

            result.LoanofYear=(int)NumYearofLoan;
            #endregion 
			
            #region first

            result.m_Result[0].Date = DateFirstPayment;		

            result.m_Result[0].Payment= this.Regular_Payment;
            // Row 0 opens with principal less prepaid interest and additional charges; 10000 at
            // the rate above accrues 23.01.
            result.m_Result[0].Principal= PrincipalAmount-PrepaidInterest-AdditionLoanCharges;
            result.m_Result[0].Interest = decimal.Round((decimal)((double)result.m_Result[0].Principal*dInterestRate),2);
            // Interest is paid first, capped at the payment, and the rest goes to principal. Any
            // unpaid interest goes to RemainInterest and is not added to principal.
            result.m_Result[0].InterestPortion = result.m_Result[0].Payment>result.m_Result[0].Interest?result.m_Result[0].Interest:result.m_Result[0].Payment;
            result.m_Result[0].InterestRate = AnnualInterestRate;
            result.m_Result[0].PrincipalPortion= result.m_Result[0].Payment-result.m_Result[0].InterestPortion;
            result.m_Result[0].RemainInterest= result.m_Result[0].Payment>result.m_Result[0].Interest?0.00m:result.m_Result[0].Interest-result.m_Result[0].Payment;
            result.m_Result[0].RemainPrincipal=result.m_Result[0].Principal-result.m_Result[0].PrincipalPortion;

            result.TotalofPayment+=result.m_Result[0].Payment;
            result.FinanceCharge+=result.m_Result[0].InterestPortion;
            #endregion

            int i = 0;
            // A first payment that already clears the balance is trimmed as a last one is below.
            if (result.m_Result[0].RemainPrincipal<=0)
            {
                result.m_Result[0].PrincipalPortion+=result.m_Result[0].RemainPrincipal;
                result.m_Result[0].Payment+=result.m_Result[0].RemainPrincipal;
                result.TotalofPayment+=result.m_Result[0].RemainPrincipal;
                result.m_Result[0].RemainPrincipal=0.00m;
                result.FinalPayment=result.m_Result[0].Payment;
            }
            else
            for (i=1;i<26*NumYearofLoan;i++)
            {
                result.m_Result[i].Payment= Regular_Payment;
                result.m_Result[i].Date  = DateFirstPayment.AddDays(14*i);
                // Each row opens with the previous row's remaining principal, so rows must be
                // filled in order.
                result.m_Result[i].Principal= result.m_Result[i-1].RemainPrincipal;
                result.m_Result[i].Interest = decimal.Round((decimal)((double)result.m_Result[i].Principal*dInterestRate),2);
                result.m_Result[i].InterestPortion = result.m_Result[i].Payment>result.m_Result[i].Interest?result.m_Result[i].Interest:result.m_Result[i].Payment;
                result.m_Result[i].InterestRate = AnnualInterestRate;
                result.m_Result[i].PrincipalPortion= result.m_Result[i].Payment-result.m_Result[i].InterestPortion;
                result.m_Result[i].RemainInterest= result.m_Result[i].Payment>result.m_Result[i].Interest?0.00m:result.m_Result[i].Interest-result.m_Result[i].Payment;
                result.m_Result[i].RemainPrincipal=result.m_Result[i].Principal-result.m_Result[i].PrincipalPortion;
                // Totals are added here only for rows that leave a positive balance; the clearing
                // row is added after trimming.
                if (result.m_Result[i].RemainPrincipal>0)
                {
                    result.TotalofPayment+=result.m_Result[i].Payment;
                    result.FinanceCharge+=result.m_Result[i].InterestPortion;
                }
                else
                {
                    // RemainPrincipal is zero or negative here, so adding it removes the
                    // overpayment. For example, -35.40 turns a 250.00 payment into 214.60.
                    result.m_Result[i].PrincipalPortion+=result.m_Result[i].RemainPrincipal;
                    result.m_Result[i].Payment+=result.m_Result[i].RemainPrincipal;
                    result.m_Result[i].RemainPrincipal=0.00m;
                    result.TotalofPayment+=result.m_Result[i].Payment;
                    result.FinanceCharge+=result.m_Result[i].InterestPortion;
                    result.FinalPayment=result.m_Result[i].Payment;
                    break;
                }
            }
            result.RegularPayment=Regular_Payment;
            #endregion
            // i is the index of the last filled row, so the count is one more; a loop that ran
            // the whole term without clearing the balance ends one past its last row.
            if (i==26*NumYearofLoan)
            {
                i--;
                // The balance did not clear within the term, so the last regular payment is
                // recorded as final.
                result.FinalPayment=result.m_Result[i].Payment;
            }
            NumofPayments = i+1;
            result.Payments=i+1;
            // For example, a MonthlyPay of 200 over 5 years gives 12000 minus the biweekly total.
            InterestSave= decimal.Round(m_MonthlyPay*12*(decimal)NumYearofLoan - result.TotalofPayment,2);
            return result;
        }
    }
}
