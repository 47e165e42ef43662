/*
 * Solves a level-payment loan for whichever one of principal, annual rate, term or regular payment
 * is missing, working from the other three held in the inherited loan properties. CalcQ picks the
 * unknown, turns the annual rate into a rate per period and the term into a payment count through
 * GetPayments, calls one solver and writes its answer back to the matching property. The principal
 * handed to the solvers is net of prepaid interest and additional loan charges, and a solved
 * principal has them added back. The rate, payment and term solvers report input they cannot solve
 * with a message box and a fallback value (zero, or 9999 for a term that never ends) rather than
 * throwing.
 */
using System;
namespace VelleDex
{
    public class CQuick_Amortization : CRegular_Amortization
    {
        private int m_Unknow;					//Unknow
        /// <summary>
        /// GetPayments reads 0 as years, 1 as months and 2 as a plain payment count held in
        /// NumYearofLoan; CalcQ switches it to 2 after solving for the term.
        /// </summary>
        private int m_DurationType;				//Duration of loan type : Year/Month/...

        public CQuick_Amortization()
            : base()
        {
        }
        public int Unknown
        {
            get
            {
                return m_Unknow;
            }
            set
            {
                m_Unknow = value;
            }
        }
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

        //Calculate Payment
        private int GetPayments()
        {
            // Number of payments from the duration type: 0 multiplies payments per year by years,
            // 1 is a term in months, and 2 takes NumYearofLoan as the count itself. Any other type
            // gives 0.
            int payments = 0;
            switch (DurationType)
            {
                case 0:
                    payments = (int)(NumPaymentperYear * NumYearofLoan);
                    break;
                // Both operands are uint, so the division is integer: 4 payments a year over 7
                // months gives (28 + 11) / 12 = 3, where 28 / 12 alone would truncate to 2.
                case 1:
                    // A term in months: payments per year times months / 12, a part payment
                    // counting as one.
                    payments = (int)((NumPaymentperYear * NumYearofLoan + 11) / 12);
                    break;
                case 2:
                    payments = (int)NumYearofLoan;
                    break;
            }
            return (payments);
        }
        /// <summary>
        /// Solves for the quantity chosen by the argument (0 principal, 1 annual rate, 2 term, 3
        /// regular payment), not by the Unknown property; any other value changes nothing. It
        /// returns true in every case, so failure shows only through the solvers' message boxes and
        /// fallback results.
        /// </summary>
        public bool CalcQ(int unknown)
        {
            decimal mPrincipal = 0.00M;
            double mRate = 0;
            int mN = 0;
            decimal mpayment = 0.00M;
            switch (unknown)
            {
                case 0:
                    //principal amount
                    CalcPrincipal(GetPayments(), ref mPrincipal, ((double)AnnualInterestRate / NumPaymentperYear), Regular_Payment);
                    // The solver yields what the payments repay; prepaid interest and additional
                    // charges are added back so PrincipalAmount stays gross, matching the netting
                    // in cases 1 to 3 and in Calc.
                    PrincipalAmount = mPrincipal + PrepaidInterest + AdditionLoanCharges;
                    PrincipalAmount = decimal.Round(PrincipalAmount, 2);
                    break;
                case 1:
                    //annual interest rate
                    CalcRate((int)NumPaymentperYear, (PrincipalAmount - PrepaidInterest - AdditionLoanCharges), ref mRate, GetPayments(), Regular_Payment);
                    // CalcRate returns a rate per period; multiplying by payments per year gives
                    // the annual figure, so 0.01 with 12 payments a year becomes 0.12.
                    AnnualInterestRate = (decimal)mRate * NumPaymentperYear;
                    break;
                case 2:
                    //Duration of loan
                    CalcTerm((int)NumPaymentperYear, PrincipalAmount - PrepaidInterest - AdditionLoanCharges,
                        ((double)AnnualInterestRate / NumPaymentperYear), ref mN, Regular_Payment);
                    // The term comes back as a payment count, so DurationType 2 makes GetPayments
                    // read NumYearofLoan as that count rather than as years or months.
                    DurationType = 2;
                    NumYearofLoan = (uint)mN;
                    break;
                case 3:
                    //Regular payment
                    CalcPayment((int)NumPaymentperYear, PrincipalAmount - PrepaidInterest - AdditionLoanCharges,
                        ((double)AnnualInterestRate / NumPaymentperYear), GetPayments(), out mpayment);
                    Regular_Payment = decimal.Round(mpayment, 2);
                    break;
            }
            return (true);
        }
        //Function used for Newton's method for compound interest
        private double Func0(double m_Principal, double m_RegPay, int m_n, double m_Dx)
        {
            // Returns (1 + x)^n (P x - A) + A, which is zero exactly when A = P x (1 + x)^n / ((1
            // + x)^n - 1), the level-payment formula, so its root is the rate per period. At x = A
            // / P the bracket is zero and the result is A, which is positive.
            double mPowerInt = PowerInterest(m_Dx, m_n);
            // PowerInterest marks overflow with -1; -1E+100 passes that on, and CalcEquation
            // treats anything below -1E+99 as failure.
            if (mPowerInt < 0)
            {
                return (-1E+100);
            }
            mPowerInt = mPowerInt * (m_Principal * m_Dx - m_RegPay);
            return ((mPowerInt + m_RegPay));
        }
        //Function used for Newton's method for compound interest
        private double Func1(double m_Principal, double m_RegPay, int m_n, double m_Dx)
        {
            // Computes (n (P x - A) + P (1 + x)) times (1 + x)^n, which is (1 + x) times the
            // derivative of Func0; CalcEquation divides by it for the Newton step on its upper
            // bound.
            double mres = (m_Principal * m_Dx - m_RegPay);
            mres *= m_n;
            mres += (m_Principal * (m_Dx + 1));
            double mpwrint = PowerInterest(m_Dx, m_n);
            if (mpwrint < 0)
                return (-1E+100);
            mres *= mpwrint;
            return (mres);
        }
        //Calculate (1 + R(i)) ^ n
        // n is periods
        private double PowerInterest(double m_Rate, int m_n)
        {
            // Multiplies n times, so an n of zero or less gives 1; a result above 1E+101 comes
            // back as -1 to mark overflow.
            double i = 1.00;
            int j = 0;
            while (j < m_n)
            {
                i = i * (1 + m_Rate);
                j++;
            }
            if (i > 1.0E+101)
                i = -1.0;
            return (i);
        }
        //Calculate Annual Interest Rate with Newton's method
        //N: number of payments - Regular Payment- Principal Amount
        private double CalcEquation(double m_Principal, double m_RegPay, int m_n, double m_Dx)
        {
            // Fails unless the total of payments exceeds the principal by more than m_Dx of one
            // payment: for P 1000, A 88.85 and n 12 that margin is 66.2 / 88.85, about 0.745.
            if ((((m_RegPay * m_n) - m_Principal) / m_RegPay) <= m_Dx)
            {
                return (-1E+100);
            }
            // A single payment is solved directly as (A - P) / A, with no iteration.
            if (m_n == 1)
            {
                return ((m_RegPay - m_Principal) / (m_RegPay));
            }
            double x1;
            double x2;
            double temp;
            double test;
            double minit;
            double dtest;
            int count;
            minit = 1.0;
            dtest = 0.0;
            count = 0;
            // x1 starts below the root and x2 = A / P above it: for P 1000, A 88.85 and n 12, x1
            // is 66.2 / 13000, about 0.0051, x2 is 0.08885, and the root lies near 0.01.
            x1 = (m_RegPay * m_n) - m_Principal;
            x1 /= (m_Principal * (m_n + 1));
            x2 = m_RegPay / m_Principal;
            // The pair must bracket the root, with Func0 negative at x1 and positive at x2, or no
            // rate is returned.
            test = Func0(m_Principal, m_RegPay, m_n, x1);
            if (test >= 0.0)
                return (-1E+100);
            test = Func0(m_Principal, m_RegPay, m_n, x2);
            if (test <= 0.0)
                return (-1E+100);
            if (x1 >= x2)
                return (-1E+100);
            if (x1 <= m_Dx)
                return (-1E+100);
            // Loops until the gap relative to x1 is within m_Dx. Each pass moves x1 up to the
            // secant point between the bounds and x2 down by a Newton step, so the bracket closes
            // from both sides; a secant point not above x1, crossed bounds or more than about a
            // thousand passes end it with a negative result.
            while (((x2 - x1) / x1) > m_Dx)
            {
                test = Func0(m_Principal, m_RegPay, m_n, x1);
                if (test < -1E+99)
                {
                    return (-1);
                }
                dtest = Func0(m_Principal, m_RegPay, m_n, x2);
                if (dtest < -1E+99)
                {
                    return (-1);
                }
                temp = x1 * dtest - x2 * test;
                temp /= (dtest - test);
                if (x1 >= temp)
                {
                    return (-1E+100);
                }
                x1 = temp;
                minit = Func1(m_Principal, m_RegPay, m_n, x2);
                if (minit < -1E+99)
                {
                    return (-1);
                }
                x2 = x2 - (dtest / minit);
                if (x1 >= x2)
                {
                    return (-1);
                }
                if (count++ > 1000)
                {
                    return (-1);
                }
            }
            // The midpoint of the final bracket is the rate per period; every failure above
            // returns a negative number instead, which CalcRate checks for.
            return ((x2 + x1) / 2.0);
        }
        /// <summary>
        /// Present value of m_N payments of m_Payment at m_Rate per period, rounded to cents: one
        /// payment is discounted once, a zero rate just multiplies, otherwise P = A ((1 + r)^n - 1)
        /// / (r (1 + r)^n). For 88.85 at 0.01 over 12 that is 88.85 × 0.126825 / 0.01126825, about
        /// 1000; zero payments at a nonzero rate give zero.
        /// </summary>
        private void CalcPrincipal(int m_N, ref decimal m_Principal, double m_Rate, decimal m_Payment)
        {
            if (m_N == 1)
            {
                m_Principal = m_Payment / (decimal)(1 + m_Rate);
            }
            else
            {
                if (m_Rate == 0)
                {
                    m_Principal = m_N * m_Payment;
                }
                else
                {
                    double mTemp_Payment;
                    double mTemp = PowerInterest(m_Rate, m_N);
                    mTemp_Payment = ((double)m_Payment) * (mTemp - 1.0);
                    mTemp_Payment /= (m_Rate * mTemp);
                    m_Principal = (decimal)(mTemp_Payment);
                }
            }
            m_Principal = decimal.Round(m_Principal, 2);
        }
        /// <summary>
        /// Finds the rate per period at which m_N payments of m_Payment repay m_Principal. mTest,
        /// 0.000005 divided by payments per year (about 4.2e-7 at 12), is both the smallest surplus
        /// of payments over principal accepted and the tolerance CalcEquation iterates to.
        /// </summary>
        private void CalcRate(int m_paymentperyear, decimal m_Principal, ref double m_Rate, int m_N, decimal m_Payment)
        {
            double mTest = 0.000005;
            mTest = mTest / m_paymentperyear;
            // Payments that exactly repay the principal mean there is no interest.
            if ((m_Payment * m_N - m_Principal) == 0)
            {
                m_Rate = 0.00;
            }
            else
            {
                // A surplus below mTest, a shortfall included, cannot be solved and falls back to
                // a zero rate with a warning.
                if ((m_Payment * m_N - m_Principal) < (decimal)mTest)
                {
                    System.Windows.Forms.MessageBox.Show("Decrease Principal amount of loan or increase payment per period", "Warning");
                    m_Rate = 0.00;
                }
                else
                {
                    m_Rate = CalcEquation((double)m_Principal, (double)m_Payment, m_N, mTest);
                    if (m_Rate < 0)
                    {
                        System.Windows.Forms.MessageBox.Show("To small amount", "Warning");
                        m_Rate = 0.00;
                    }
                }
            }
        }
        /// <summary>
        /// Level payment per period, P r x / (x - 1) with x = (1 + r)^n, rounded to cents: for 1000
        /// at 0.01 over 12, x is about 1.1268 and the payment 88.85.
        /// </summary>
        private void CalcPayment(int m_PaymentperYear, decimal m_Principal, double m_Rate, int m_N, out decimal m_Payment)
        {
            double temp = PowerInterest(m_Rate, m_N);
            // Needs a positive rate, at least one payment, and no overflow (which gives -1); at a
            // zero rate the principal is shared out over the payments.
            if (temp > 1)
            {
                m_Payment = (decimal)((double)m_Principal * m_Rate * temp / (temp - 1.0));
                m_Payment = decimal.Round(m_Payment, 2);
            }
            else if (m_Rate == 0 && m_N > 0)
            {
                m_Payment = decimal.Round(m_Principal / m_N, 2);
            }
            else
            {
                m_Payment = (decimal)0.00;
                System.Windows.Forms.MessageBox.Show("Too big principal amount", "Error");
            }
            // A payment within half a cent of one period's interest P r would barely reduce the
            // balance, so it is rejected as an annual rate too high and set to zero.
            if ((System.Math.Abs(m_Payment - (m_Principal * (decimal)m_Rate))) < (decimal)0.005)
            {
                m_Payment = (decimal)0.00;
                System.Windows.Forms.MessageBox.Show("Too big annual rate", "Error");
            }
        }
        /// <summary>
        /// Counts payments by stepping the balance down: each pass charges one period's interest on
        /// what remains, rounded to cents, and subtracts the rest of the payment. m_N is
        /// incremented from its incoming value, which CalcQ passes as 0, and a final partial
        /// payment counts as a whole one.
        /// </summary>
        private void CalcTerm(int m_PaymentsperYear, decimal m_Principal, double m_Rate, ref int m_N, decimal m_Payment)
        {
            decimal temp = ((decimal)(m_Rate * (double)m_Principal));
            temp = decimal.Round(temp, 2);
            // If the first period's interest is at least the payment the balance never falls, so
            // the count is set to 9999 and returned before the limit check at the end.
            if (temp >= m_Payment)
            {
                System.Windows.Forms.MessageBox.Show("Amount of payment per period must be >"
                    + temp.ToString("c"), "Warning");
                m_N = 9999;
                return;
            }
            // Otherwise one payment covers principal plus interest: 1000 at 0.01 with a payment of
            // 1010 or more gives a count of 1 without looping.
            if (m_Payment < (temp + m_Principal))
            {
                // For 1000 at 0.01 with 88.85 a period, the first pass charges 10.00 and cuts the
                // balance by 78.85; the loop stops once the balance reaches zero or below, or the
                // count passes 9999.
                while (m_Principal > 0)
                {
                    temp = ((decimal)(m_Rate * (double)m_Principal));
                    temp = decimal.Round(temp, 2);
                    m_Principal -= m_Payment - temp;
                    if ((m_N++) >= 9999)
                        break;
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("Less than 1", "Warning");
                m_N = 1;
            }
            // A count of 9999 or more from the loop is reported and replaced by 0.
            if (m_N > 9998)
            {
                System.Windows.Forms.MessageBox.Show(" More then 9999", "Warning");
                m_N = 0;
            }
        }
    }
}
