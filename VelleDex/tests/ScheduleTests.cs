/*
 * Checks the schedules Calc builds for the regular, biweekly and balloon kinds, and CSchedule's
 * ReCalculate, ReCalculate1 and ReCalculateInterest, which rework rows from a given index. Loan
 * gives every kind the same base loan: 10000 at 12%, one year of monthly payments from 31 January.
 * Its level payment is 888.49, with 100.00 interest in the first month. Calc shows a message box
 * and returns null on bad input, so those cases run through Boxes.Close.
 */
using System;
using Xunit;

namespace VelleDex.Tests
{
	public class ScheduleTests
	{
		static T Loan<T>(T a) where T : CRegular_Amortization
		{
			a.PrincipalAmount = 10000m;
			a.AnnualInterestRate = 0.12m;
			a.NumPaymentperYear = 12;
			a.NumYearofLoan = 1;
			a.DateFirstPayment = new DateTime(2027, 1, 31);
			return a;
		}

		[Fact]
		public void RegularCalcGivesLevelPaymentsMonthlyDatesAndTotals()
		{
			CSchedule s = Loan(new CRegular_Amortization()).Calc();

			Assert.Equal(12, s.Payments);
			Assert.Equal(888.49m, s.m_Result[0].Payment);
			Assert.Equal(100.00m, s.m_Result[0].Interest);
			// Monthly dates from the 31st keep to month ends: 28 February, then 31 December for
			// the twelfth payment.
			Assert.Equal(new DateTime(2027, 2, 28), s.m_Result[1].Date);
			Assert.Equal(new DateTime(2027, 12, 31), s.m_Result[11].Date);
			Assert.Equal(0m, s.m_Result[11].RemainPrincipal);
			Assert.Equal(s.m_Result[11].Payment, s.FinalPayment);
			Assert.InRange(s.FinanceCharge, 661.8m, 661.9m);
			// With no prepaid interest or loan charges, total of payments is the principal plus
			// the finance charge.
			Assert.Equal(10000m + s.FinanceCharge, s.TotalofPayment);
		}

		[Fact]
		public void EveryKindRefusesALoanWithNoPayments()
		{
			CRegular_Amortization[] loans =
			{
				new CRegular_Amortization(), new CBiWeekly_Amortization(), new CBalloon_Amortization { BalloonPayments = 1 }
			};
			foreach (CRegular_Amortization a in loans)
			{
				// A term of 0 years means no payments for each kind, and each kind shows the same
				// message.
				Loan(a).NumYearofLoan = 0;
				CSchedule s = null;
				Assert.Equal(new[] { "Number of Payments must bigger than 0" }, Boxes.Close(() => s = a.Calc()));
				Assert.Null(s);
			}

			// A term in months is counted with the payments a year, so 24 months at 0 a year also
			// comes to no payments.
			CBalloon_Amortization m = Loan(new CBalloon_Amortization { DurationType = 1, BalloonPayments = 1 });
			m.NumYearofLoan = 24;
			m.NumPaymentperYear = 0;
			Assert.Equal(new[] { "Number of Payments must bigger than 0" }, Boxes.Close(() => Assert.Null(m.Calc())));
		}

		[Fact]
		public void AZeroRateSharesThePrincipalOutEvenly()
		{
			CRegular_Amortization a = Loan(new CRegular_Amortization());
			a.AnnualInterestRate = 0m;
			CSchedule s = a.Calc();
			// At a zero rate the payment is 10000/12 = 833.33.
			Assert.Equal(833.33m, s.m_Result[0].Payment);
			Assert.Equal(0m, s.FinanceCharge);
			Assert.Equal(0m, s.m_Result[11].RemainPrincipal);

			s = Loan(new CRegular_Amortization()).Calc();
			// ReCalculate from row 6 at a zero rate spreads that row's opening principal over the
			// six rows 6 to 11.
			s.m_Result[6].InterestRate = 0m;
			s.ReCalculate(6, true, false);
			Assert.Equal(decimal.Round(s.m_Result[6].Principal / 6, 2), s.m_Result[6].Payment);
			Assert.Equal(0m, s.m_Result[6].Interest);

			s.m_Result[9].InterestRate = 0m;
			// ReCalculate1 from row 9 divides by 3, for rows 9 to 11, and still clears the balance
			// at row 11.
			s.ReCalculate1(9, true, false);
			Assert.Equal(decimal.Round(s.m_Result[9].Principal / 3, 2), s.m_Result[9].Payment);
			Assert.Equal(0m, s.m_Result[11].RemainPrincipal);

			CBalloon_Amortization b = Loan(new CBalloon_Amortization { BalloonPayments = 12 });
			b.AnnualInterestRate = 0m;
			Assert.Equal(833.33m, b.Calc().RegularPayment);
		}

		[Fact]
		public void BiWeeklyPaysHalfTheMonthlyPaymentEveryTwoWeeksAndSavesInterest()
		{
			// 444.25 is half of 888.49 rounded, and DaysperYear 1 picks a 365-day year. Paying
			// every two weeks clears the loan early, so the count lands between 20 and 25.
			// InterestSave is then 888.49*12 less the biweekly total.
			CBiWeekly_Amortization a = Loan(new CBiWeekly_Amortization { DaysperYear = 1, MonthlyPay = 888.49m, Regular_Payment = 444.25m });
			CSchedule s = a.Calc();

			Assert.InRange(s.Payments, 20, 25);
			Assert.Equal(s.Payments, a.NumofPayments);
			Assert.Equal(a.DateFirstPayment.AddDays(14), s.m_Result[1].Date);
			Assert.Equal(0m, s.m_Result[s.Payments - 1].RemainPrincipal);
			Assert.Equal(888.49m * 12 - s.TotalofPayment, a.InterestSave);
			Assert.True(a.InterestSave > 0);

			// On a 360-day year a period's interest is about 10000*0.12/360*14 = 46.67. A payment
			// of 100 leaves a balance after 26 payments, so every row runs and the last payment is
			// a full 100.
			a = Loan(new CBiWeekly_Amortization { Regular_Payment = 100m });
			s = a.Calc();
			Assert.Equal(26, s.Payments);
			Assert.Equal(26, a.NumofPayments);
			Assert.Equal(100m, s.FinalPayment);
		}

		[Fact]
		public void BiWeeklyRefusesAPaymentBelowTheInterest()
		{
			// The first period's interest of about 46.67 is above the payment of 10, so Calc
			// refuses it.
			CBiWeekly_Amortization a = Loan(new CBiWeekly_Amortization { Regular_Payment = 10m });
			CSchedule s = null;
			Assert.Equal(new[] { "Payment too small." }, Boxes.Close(() => s = a.Calc()));
			Assert.Null(s);
		}

		[Fact]
		public void BalloonWorksOutThePaymentAndPutsTheBalanceOnTheBalloonRow()
		{
			// The payment is worked out over the five-year term as 222.44. BalloonPayments 12 ends
			// the schedule at row 11, which carries the whole balance plus its interest.
			CBalloon_Amortization a = Loan(new CBalloon_Amortization { BalloonPayments = 12 });
			a.NumYearofLoan = 5;
			CSchedule s = a.Calc();

			Assert.Equal(12, s.Payments);
			Assert.Equal(222.44m, s.RegularPayment);
			Assert.Equal(222.44m, s.m_Result[10].Payment);
			Assert.Equal(s.m_Result[11].Principal + s.m_Result[11].Interest, s.FinalPayment);
			Assert.Equal(s.FinalPayment, a.BalloonPayment);
			Assert.Equal(0m, s.m_Result[11].RemainPrincipal);

			// With BalloonPayments left unset the schedule runs all 12 payments of the one-year
			// loan.
			s = Loan(new CBalloon_Amortization()).Calc();
			Assert.Equal(12, s.Payments);
			Assert.Equal(888.49m, s.RegularPayment);
			Assert.Equal(0m, s.m_Result[11].RemainPrincipal);
		}

		[Fact]
		public void BalloonTakesAKnownPaymentOverATermInMonthsOrWeeks()
		{
			// KnowType 1 takes AmountofPayment as the payment. 24 months of monthly payments count
			// as 24 payments, and the balloon row carries more than 300.
			CBalloon_Amortization a = Loan(new CBalloon_Amortization { DurationType = 1, KnowType = 1, AmountofPayment = 300m, BalloonPayments = 12 });
			a.NumYearofLoan = 24;
			a.DateFirstPayment = new DateTime(2027, 1, 15);
			Assert.Equal(24, a.GetPayments());
			CSchedule s = a.Calc();

			Assert.Equal(12, s.Payments);
			Assert.Equal(300m, s.m_Result[0].Payment);
			Assert.True(s.FinalPayment > 300m);

			// DurationType 2 reads NumYearofLoan as a count of payments, whatever the payments a
			// year.
			a.DurationType = 2;
			a.NumYearofLoan = 10;
			a.NumPaymentperYear = 52;
			Assert.Equal(10, a.GetPayments());
		}

		[Fact]
		public void BalloonCountsATermInMonthsFromAMonthEndFirstPaymentWithoutDrift()
		{
			CBalloon_Amortization a = Loan(new CBalloon_Amortization { DurationType = 1, BalloonPayments = 12 });
			// Twelve months from 31 January count as 12 payments, the same as one year, giving the
			// same 888.49 payment.
			a.NumYearofLoan = 12;

			Assert.Equal(12, a.GetPayments());
			Assert.Equal(888.49m, a.Calc().RegularPayment);
		}

		[Fact]
		public void ReCalculateFromARowWithANewRateOrANewPayment()
		{
			CSchedule s = Loan(new CRegular_Amortization()).Calc();
			// With the first flag set, a higher rate from row 6 leaves rows before it alone. It
			// sets a new level payment from row 6 on that still clears the balance at row 11.
			s.m_Result[6].InterestRate = 0.24m;
			s.ReCalculate(6, true, false);

			Assert.Equal(888.49m, s.m_Result[5].Payment);
			Assert.True(s.m_Result[6].Payment > 888.49m);
			Assert.Equal(s.m_Result[6].Payment, s.m_Result[10].Payment);
			Assert.Equal(12, s.Payments);
			Assert.Equal(0m, s.m_Result[11].RemainPrincipal);

			s.m_Result[3].Payment = 2000m;
			// With the third argument set, the 2000 payment from row 3 carries to later rows, so
			// the loan ends at row 6 and Payments drops to 7.
			s.ReCalculate(3, false, true);

			Assert.Equal(2000m, s.m_Result[4].Payment);
			Assert.Equal(7, s.Payments);
			Assert.Equal(0m, s.m_Result[6].RemainPrincipal);
		}

		[Fact]
		public void ReCalculate1ChangesOneRowAndReCalculateInterestKeepsThePrincipalToTheEnd()
		{
			CSchedule s = Loan(new CRegular_Amortization()).Calc();
			s.m_Result[2].Payment = 3000m;
			// ReCalculate1 applies 3000 to row 2 only; row 3 goes back to 888.49 and the loan ends
			// early.
			s.ReCalculate1(2, false, false);

			Assert.Equal(888.49m, s.m_Result[3].Payment);
			Assert.True(s.Payments < 12);
			Assert.Equal(0m, s.m_Result[s.Payments - 1].RemainPrincipal);

			// Over 12 rows from row 0, each payment is interest only, 10000*0.01 = 100.00, and the
			// last pays the principal too: 10100.00, with 12*100 = 1200.00 in finance charge.
			s.ReCalculateInterest(0, true, false, 12);

			Assert.Equal(100.00m, s.m_Result[0].Payment);
			Assert.Equal(10000m, s.m_Result[10].RemainPrincipal);
			Assert.Equal(10100.00m, s.m_Result[11].Payment);
			Assert.Equal(1200.00m, s.FinanceCharge);

			s.m_Result[6].InterestRate = 0.24m;
			// A doubled rate from row 6 doubles those six rows' interest to 200.00: 6*100 + 6*200
			// = 1800.00.
			s.ReCalculateInterest(6, true, false, 12);

			Assert.Equal(100.00m, s.m_Result[5].Payment);
			Assert.Equal(200.00m, s.m_Result[6].Payment);
			Assert.Equal(1800.00m, s.FinanceCharge);
		}
	}
}
