/*
 * Holds the inputs of a level-payment loan (amount, annual rate as a fraction, payments per year,
 * term, prepaid interest, additional charges, first payment date) plus free-text report fields,
 * and turns them into a payment schedule. Calc nets prepaid interest and additional charges out of
 * the principal, derives the rate per period and the level payment, fills a CSchedule with those
 * figures and stores the payment back in Regular_Payment. CalcP applies the same payment formula
 * to a count, rate and amount the caller passes in.
 */
namespace VelleDex
{

    public class CRegular_Amortization
    {
        private decimal m_PrincipalAmount;           //Principal Amount
        /// <summary>
        /// A fraction, not a percentage: Calc divides it by payments per year to get the rate per
        /// period, so 0.12 with 12 payments a year is 0.01.
        /// </summary>
        private decimal m_AnnualInterestRate;        //Annual Interest Rate
        private uint m_NumPaymentperYear;            //Payment per year
        /// <summary>
        /// Calc reads this as years; CQuick_Amortization may keep months or a plain payment count
        /// here instead, as its DurationType says.
        /// </summary>
        private uint m_NumYearofLoan;                //Duration of loan (years) 
        private decimal m_PrepaidInterest;           //Prepaid Interest
        private decimal m_AdditionLoanCharges;       //Additon loan charges
        /// <summary>
        /// Set by Calc to the level payment it works out; CQuick_Amortization.CalcQ reads it as the
        /// payment when solving for principal, rate or term, and writes it when solving for the
        /// payment.
        /// </summary>
        private decimal m_Regular_Payment;
        private System.DateTime m_DateFirstPayment;  //First Payment
        private string m_Company = "";
        private string m_PrepareBy = "";
        private string m_Borrower = "";
        private string m_Comment = "";

        public CRegular_Amortization()
        {
        }
        //property
        public decimal PrincipalAmount
        {
            get
            {
                return m_PrincipalAmount;
            }
            set
            {
                m_PrincipalAmount = value;
            }
        }
        public decimal AnnualInterestRate
        {
            get
            {
                return m_AnnualInterestRate;
            }
            set
            {
                m_AnnualInterestRate = value;
            }
        }
        public uint NumPaymentperYear
        {
            get
            {
                return m_NumPaymentperYear;
            }
            set
            {
                m_NumPaymentperYear = value;
            }
        }
        public uint NumYearofLoan
        {
            get
            {
                return m_NumYearofLoan;
            }
            set
            {
                m_NumYearofLoan = value;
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
                m_AdditionLoanCharges = value;
            }
        }
        public System.DateTime DateFirstPayment
        {
            get
            {
                return m_DateFirstPayment;
            }
            set
            {
                m_DateFirstPayment = value;
            }
        }
        public decimal Regular_Payment
        {
            get
            {
                return m_Regular_Payment;
            }
            set
            {
                m_Regular_Payment = value;
            }
        }
        /// <summary>
        /// Level payment for a loan of pamount over payments periods at pmRate per period: pamount
        /// * r * x / (x - 1), with x = (1 + r)^payments. For 1000 at 0.01 over 12 periods, x is
        /// about 1.1268 and the payment about 88.85. At a zero rate, where x - 1 is zero, the
        /// payment is pamount / payments.
        /// </summary>
        protected internal decimal CalcP(int payments, double pmRate, decimal pamount)
        {
            if (pmRate == 0)
            {
                return pamount / payments;
            }
            double x = 1.0;
            //Calculate the compound number
            for (int i = 0; i < payments; i++)
            {
                // Repeated multiplication raises 1 + pmRate to the power payments, so a count of
                // zero or less leaves x at 1.
                x *= (1.0 + pmRate);
            }
            //Calculate Payment Of Loan
            return (decimal)((double)pamount * pmRate * (x / (x - 1.0)));
        }
        /// <summary>
        /// Builds the schedule for payments per year times years payments and returns it, or shows
        /// an error and returns null when that count is zero.
        /// </summary>
        public virtual CSchedule Calc()
        {
            CSchedule result = new CSchedule(m_NumPaymentperYear * m_NumYearofLoan);
            // The payments repay only the net amount, so the level payment below is worked out on
            // it rather than on the gross PrincipalAmount.
            decimal netAmount = m_PrincipalAmount - m_AdditionLoanCharges - m_PrepaidInterest;//Calculate the net of Principal Amount
            // Callers must handle a null result; without this check the payment formula below
            // would divide by zero.
            if (m_NumPaymentperYear * m_NumYearofLoan == 0)
            {
                System.Windows.Forms.MessageBox.Show("Number of Payments must bigger than 0", "Error");
                return null;
            }
            if (m_NumPaymentperYear == 0)
            {
                System.Windows.Forms.MessageBox.Show("Number of Payment/year must bigger than 0", "Error");
                return null;
            }
            decimal pmt_amount;        //regular payment
            double x = 1.0;       //compound number
            double r;             //Rate per period
            // For example, 0.12 a year with 12 payments gives 0.01 per period.
            r = (double)m_AnnualInterestRate / m_NumPaymentperYear;
            //Calculate the compound number
            for (int i = 0; i < (m_NumPaymentperYear * m_NumYearofLoan); i++)
            {
                // After the loop x is (1 + r)^n for the total payment count n; for r 0.01 and 12
                // payments it is about 1.1268.
                x *= (1.0 + r);
            }
            //Calculate Payment Of Loan; at a zero rate the net amount is shared out over the payments
            pmt_amount = r == 0 ? netAmount / (m_NumPaymentperYear * m_NumYearofLoan) : (decimal)((double)netAmount * r * (x / (x - 1.0)));
            //fill properties
            result.Duration = m_NumYearofLoan;
            result.FinalPayment = -1;
            result.FinanceCharge = -1;
            result.InterestRate = m_AnnualInterestRate;
            result.NumPaymentPerYear = m_NumPaymentperYear;
            result.PrincipalAmount = m_PrincipalAmount;
            result.Payments = (int)(m_NumPaymentperYear * m_NumYearofLoan);
            result.PrepaidInterest = m_PrepaidInterest;
            result.AdditionLoanCharges = m_AdditionLoanCharges;
            result.LoanofYear = (int)NumYearofLoan;
            //fill result
            result.m_Result[0].Date = m_DateFirstPayment;
            for (int i = 0; i < (m_NumPaymentperYear * m_NumYearofLoan); i++)
            {
                result.m_Result[i].Payment = pmt_amount;
            }
            result.RegularPayment = pmt_amount;
            // Writing the payment back lets later reads of Regular_Payment, such as CalcQ in
            // CQuick_Amortization, use the value just computed.
            m_Regular_Payment = pmt_amount;
            //Calculate result
            result.ReCalculate(0);
            return result;
        }

        //Property

        public string Company
        {
            get
            {
                return m_Company;
            }
            set
            {
                m_Company = value;
            }
        }
        public string PrepareBy
        {
            get
            {
                return m_PrepareBy;
            }
            set
            {
                m_PrepareBy = value;
            }
        }
        public string Borrower
        {
            get
            {
                return m_Borrower;
            }
            set
            {
                m_Borrower = value;
            }
        }
        public string Comment
        {
            get
            {
                return m_Comment;
            }
            set
            {
                m_Comment = value;
            }
        }
    }
}
