/*
 * Maps the clearance B to a minimum distance A through two banded tables, one for imperial and one
 * for metric units. NFPARule passes B to the lookup, and the result carries the table label that
 * appears in the message built by Standard.GetObstructionRule.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
	class CMSA
	{
		public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
		{
			return GrabBeamRuleResult(bValue);

		}

		/// <summary>
		/// Looks up the minimum clearance A for a given B. B = 0 takes the first band; every other
		/// band's lower bound is exclusive.
		/// </summary>
		private static NFPAResult GrabBeamRuleResult(double bValue)
		{
			NFPAResult nfpaResult = new NFPAResult { RuleType = RuleType.BeamRuleTable };

			if (StandardData.Unit == Unit.Imperial)
			{
				// Imperial B is in inches, and A is in feet until the multiplication below.
				// Example: B = 4 falls in (3, 5.5], so A = 2, which is stored as 24 inches.
				if (bValue >= 0 && bValue <= 1.5)
				{
					nfpaResult.A = 1;
				}
				else if (bValue > 1.5 && bValue <= 3)
				{
					nfpaResult.A = 1.5;
				}
				else if (bValue > 3 && bValue <= 5.5)
				{
					nfpaResult.A = 2;
				}
				else if (bValue > 5.5 && bValue <= 8)
				{
					nfpaResult.A = 2.5;
				}
				else if (bValue > 8 && bValue <= 10)
				{
					nfpaResult.A = 3;
				}
				else if (bValue > 10 && bValue <= 12)
				{
					nfpaResult.A = 3.5;
				}
				else if (bValue > 12 && bValue <= 15)
				{
					nfpaResult.A = 4;
				}
				else if (bValue > 15 && bValue <= 18)
				{
					nfpaResult.A = 4.5;
				}
				else if (bValue > 18 && bValue <= 22)
				{
					nfpaResult.A = 5;
				}
				else if (bValue > 22 && bValue <= 26)
				{
					nfpaResult.A = 5.5;
				}
				else if (bValue > 26 && bValue <= 31)
				{
					nfpaResult.A = 6;
				}
				else
				{
					// A B above 31, or a negative B, switches the result to PendentRequired; this
					// A stays finite after the multiplication by 12.
					nfpaResult.A = double.MaxValue / 13;
					nfpaResult.RuleType = RuleType.PendentRequired;
				}
				nfpaResult.A = nfpaResult.A * 12;
				nfpaResult.NFPA_Section = "Table 14.2.10.2.1(a)";
			}
			else
			{
				// Metric values are in millimetres and are stored without conversion. Example: B =
				// 100 falls in (75, 140], giving A = 600, while a B above 775 gives
				// PendentRequired.
				if (bValue >= 0 && bValue <= 40)
				{
					nfpaResult.A = 300;
				}
				else if (bValue > 40 && bValue <= 75)
				{
					nfpaResult.A = 450;
				}
				else if (bValue > 75 && bValue <= 140)
				{
					nfpaResult.A = 600;
				}
				else if (bValue > 140 && bValue <= 200)
				{
					nfpaResult.A = 750;
				}
				else if (bValue > 200 && bValue <= 250)
				{
					nfpaResult.A = 900;
				}
				else if (bValue > 250 && bValue <= 300)
				{
					nfpaResult.A = 1100;
				}
				else if (bValue > 300 && bValue <= 375)
				{
					nfpaResult.A = 1200;
				}
				else if (bValue > 375 && bValue <= 450)
				{
					nfpaResult.A = 1400;
				}
				else if (bValue > 450 && bValue <= 550)
				{
					nfpaResult.A = 1500;
				}
				else if (bValue > 550 && bValue <= 650)
				{
					nfpaResult.A = 1700;
				}
				else if (bValue > 650 && bValue <= 775)
				{
					nfpaResult.A = 1800;
				}
				else
				{
					nfpaResult.A = double.MaxValue / 13;
					nfpaResult.RuleType = RuleType.PendentRequired;
				}
				nfpaResult.NFPA_Section = "Table 14.2.10.2.1(b)";

			}

			return nfpaResult;
		}

	}
}
