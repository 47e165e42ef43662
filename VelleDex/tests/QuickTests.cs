/*
 * Checks CQuick_Amortization.CalcQ, which works out one of principal, rate, term and payment from
 * the other three; its argument picks the unknown, from 0 for principal to 3 for payment. The base
 * loan is 10000 at 12% with 12 monthly payments, whose payment is 888.49.
 */
using System;
using Xunit;

namespace VelleDex.Tests
{
	public class QuickTests
	{
		static CQuick_Amortization Loan()
		{
			return new CQuick_Amortization
			{
				PrincipalAmount = 10000m, AnnualInterestRate = 0.12m, NumPaymentperYear = 12, NumYearofLoan = 1, Regular_Payment = 888.49m
			};
		}

		[Fact]
		public void CalcQSolvesEachUnknownFromTheOtherThree()
		{
			CQuick_Amortization q = Loan();
			q.Regular_Payment = 0m;
			Assert.True(q.CalcQ(3));
			Assert.Equal(888.49m, q.Regular_Payment);

			q.AnnualInterestRate = 0m;
			Assert.Empty(Boxes.Close(() => q.CalcQ(3)));
			Assert.Equal(833.33m, q.Regular_Payment);

			q = Loan();
			q.PrincipalAmount = 0m;
			q.CalcQ(0);
			Assert.InRange(q.PrincipalAmount, 9999.95m, 10000.05m);

			q = Loan();
			q.AnnualInterestRate = 0m;
			q.CalcQ(1);
			Assert.InRange(q.AnnualInterestRate, 0.1199m, 0.1201m);

			q = Loan();
			q.NumYearofLoan = 0;
			q.CalcQ(2);
			// The solved term is 12 with DurationType 2, a count of payments rather than years.
			Assert.Equal(2, q.DurationType);
			Assert.Equal(12u, q.NumYearofLoan);
		}

		[Fact]
		public void ATermInMonthsCountsItsPaymentsAPartPaymentAsOne()
		{
			CQuick_Amortization q = Loan();
			q.DurationType = 1;
			q.NumYearofLoan = 36;
			q.CalcQ(3);
			Assert.Equal(332.14m, q.Regular_Payment);

			q.NumPaymentperYear = 26;
			q.NumYearofLoan = 5;
			q.AnnualInterestRate = 0.26m;
			q.PrincipalAmount = 1300m;
			q.CalcQ(3);
			// 26 payments a year over 5 months is 10.83 payments, counted as 11; at 0.26/26 = 1% a
			// period, 1300 over 11 payments gives 125.39.
			Assert.Equal(125.39m, q.Regular_Payment);
		}

		[Fact]
		public void APaymentBelowThePeriodsInterestHasNoTerm()
		{
			CQuick_Amortization q = Loan();
			q.Regular_Payment = 50m;
			Assert.Equal(new[] { "Amount of payment per period must be >" + 100m.ToString("c") }, Boxes.Close(() => q.CalcQ(2)));
			// The period's interest is 10000*0.12/12 = 100, so a payment of 50 never lowers the
			// balance and the term is set to 9999.
			Assert.Equal(9999u, q.NumYearofLoan);
		}
	}
}
