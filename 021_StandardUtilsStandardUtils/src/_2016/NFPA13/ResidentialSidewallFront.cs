/*
 * Gives the distance A between a residential sidewall sprinkler and an obstruction facing it, in
 * the unit system of StandardData.Unit. When the obstruction is within the width and depth limits,
 * NFPARule returns the ignore result with A = 0; otherwise it looks A up from clearance B in a
 * banded table. There is no formula step, so an obstruction just over either limit goes straight
 * to the table.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            if (CanIgnore(obstruction, bValue, out result))
                return result;
            else
                return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Width and depth are both checked against 24 in, or against 600 mm in metric; b is not
        /// used.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult output)
        {
            output = new NFPAResult()
            {
                A = 0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "Fig A.8.10.7.1.6"
            };

            if (StandardData.Unit == Unit.Imperial)
            {
                output.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
                return (obstruction.Width <= 24 && obstruction.Depth <= 24);
            }
            output.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return (obstruction.Width <= 600 && obstruction.Depth <= 600);
        }
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.10.7.1.3" };

            // Only the two Unit cases set A; b decides the band, and the obstruction is not read.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // Metric b = 120 falls in the 100–150 band and gives A = 4000. A b above 350
                    // or below 0 reaches the last branch and is marked PendentRequired.
                    if (b >= 0 && b <= 25)
                        result.A = 2400;
                    else if (b > 25 && b <= 50)
                        result.A = 3000;
                    else if (b > 50 && b <= 75)
                        result.A = 3300;
                    else if (b > 75 && b <= 100)
                        result.A = 3700;
                    else if (b > 100 && b <= 150)
                        result.A = 4000;
                    else if (b > 150 && b <= 175)
                        result.A = 4300;
                    else if (b > 175 && b <= 225)
                        result.A = 4600;
                    else if (b > 225 && b <= 275)
                        result.A = 4900;
                    else if (b > 275 && b <= 350)
                        result.A = 5200;
                    else 
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Imperial:
                    // Imperial b = 2 is caught by the second band and gives 10, which is scaled to
                    // 120 below.
                    if (b >= 0 && b <= 1)
                        result.A = 8;
                    else if (b > 1 && b <= 2)
                        result.A = 10;
                    else if (b >= 2 && b <= 3)
                        result.A = 11;
                    else if (b > 3 && b <= 4)
                        result.A = 12;
                    else if (b > 4 && b <= 6)
                        result.A = 13;
                    else if (b > 6 && b <= 7)
                        result.A = 14;
                    else if (b > 7 && b <= 9)
                        result.A = 15;
                    else if (b > 9 && b <= 11)
                        result.A = 16;
                    else if (b > 11 && b <= 14)
                        result.A = 17;
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // Scaling applies after the band is chosen, to the PendentRequired value as
                    // well.
                    result.A *= 12;
                    break;
            }

            return result;
        }
    }
}
