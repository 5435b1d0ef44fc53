/*
 * Computes the distance A between a standard spray sidewall sprinkler and an obstruction facing
 * it, in the unit system of StandardData.Unit. When the obstruction's width and depth are both
 * within the limit, NFPARule returns the ignore result with A = 0; otherwise it looks A up from
 * clearance B in a banded table. Its structure matches the residential sidewall front rule, with
 * smaller table values.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class StandardSpraySidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult() ;
            if (CanIgnore(obstruction, bValue, out result))
                return result;
            else
                return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Width and depth must both be at most 24 in, or 600 mm in metric; bValue is not used.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "Fig A.8.7.5.1.6",
                RuleType = RuleType.CanIgnore,
            };

            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
                return (obstruction.Width <= 24 && obstruction.Depth <= 24);
            }
            result.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return (obstruction.Width <= 600 && obstruction.Depth <= 600);
        }
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.7.5.1.3" };

            if (StandardData.Unit == Unit.Metric)
            {
                // Metric b = 0 counts in the first band (A = 1200), and b = 200 falls in the
                // 175–225 band and gives 2300. A b above 350, or a negative b, is marked
                // PendentRequired.
                if (b >= 0 && b <= 25)
                    result.A = 1200;
                else if (b > 25 && b <= 50)
                    result.A = 1500;
                else if (b > 50 && b <= 75)
                    result.A = 1700;
                else if (b > 75 && b <= 100)
                    result.A = 1800;
                else if (b > 100 && b <= 150)
                    result.A = 2000;
                else if (b > 150 && b <= 175)
                    result.A = 2100;
                else if (b > 175 && b <= 225)
                    result.A = 2300;
                else if (b > 225 && b <= 275)
                    result.A = 2400;
                else if (b > 275 && b <= 350)
                    result.A = 2600;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                // Imperial b = 2 takes the second band, giving 5, which is scaled to 60 below.
                if (b >= 0 && b <= 1)
                    result.A = 4;
                else if (b > 1 && b <= 2)
                    result.A = 5;
                else if (b >= 2 && b <= 3)
                    result.A = 5.5;
                else if (b > 3 && b <= 4)
                    result.A = 6;
                else if (b > 4 && b <= 6)
                    result.A = 6.5;
                else if (b > 6 && b <= 7)
                    result.A = 7;
                else if (b > 7 && b <= 9)
                    result.A = 7.5;
                else if (b > 9 && b <= 11)
                    result.A = 8;
                else if (b > 11 && b <= 14)
                    result.A = 8.5;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // The scaling by 12 applies to every imperial outcome, including the
                // PendentRequired value.
                result.A *= 12;
            }

            return result;
        }
    }
}
