/*
 * Works out the required distance A between a sidewall sprinkler and an obstruction in front of
 * it, in the unit system held in StandardData.Unit. NFPARule first asks CanIgnore whether the
 * obstruction's width and depth are small enough to disregard. If so, that result, with A of 0, is
 * returned; otherwise A is looked up from clearance B in a banded table. Both helpers build a
 * fresh NFPAResult whose NFPA_Section text records the clause applied.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    /// <summary>
    /// For Extended Coverage Sidewall
    /// </summary>
    internal class ExtendedCoverageSidewallFront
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
        /// Imperial compares width and depth in inches against 24, and metric compares them in
        /// millimetres against 600; both must hold. bValue plays no part in the decision.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult output)
        {
            output = new NFPAResult()
                 { NFPA_Section = "Fig A.8.9.5.1.6", RuleType = RuleType.CanIgnore, A = 0 };

            if (StandardData.Unit == Unit.Imperial)
            {
                output.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 18 in";
                return (obstruction.Width <= 24 && obstruction.Depth <= 24);
            }
            output.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return (obstruction.Width <= 600 && obstruction.Depth <= 600);
        }
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult() 
            { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.9.5.1.3" };

            // Each band covers B above the previous limit up to its own limit, so metric B = 60
            // lands in the 50–75 band and gives A = 3300. B above the last band, or a negative B,
            // takes the final branch and is marked PendentRequired.
            if (StandardData.Unit == Unit.Metric)
            {
                if (bValue >= 0 && bValue <= 25)
                    result.A = 2400;
                else if (bValue > 25 && bValue <= 50)
                    result.A = 3000;
                else if (bValue > 50 && bValue <= 75)
                    result.A = 3300;
                else if (bValue > 75 && bValue <= 100)
                    result.A = 3700;
                else if (bValue > 100 && bValue <= 150)
                    result.A = 4000;
                else if (bValue > 150 && bValue <= 175)
                    result.A = 4300;
                else if (bValue > 175 && bValue <= 225)
                    result.A = 4600;
                else if (bValue > 225 && bValue <= 275)
                    result.A = 4900;
                else if (bValue > 275 && bValue <= 350)
                    result.A = 5200;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                } 
            }
            else
            {
                // Imperial B is matched in inches, and the table value is scaled by 12 below; for
                // example B = 5 falls in 4–6, giving 13, then 156.
                if (bValue >= 0 && bValue <= 1)
                    result.A = 8;
                else if (bValue > 1 && bValue <= 2)
                    result.A = 10;
                else if (bValue > 2 && bValue <= 3)
                    result.A = 11;
                else if (bValue > 3 && bValue <= 4)
                    result.A = 12;
                else if (bValue > 4 && bValue <= 6)
                    result.A = 13;
                else if (bValue > 6 && bValue <= 7)
                    result.A = 14;
                else if (bValue > 7 && bValue <= 9)
                    result.A = 15;
                else if (bValue > 9 && bValue <= 11)
                    result.A = 16;
                else if (bValue > 11 && bValue <= 14)
                    result.A = 17;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Scaling also applies to the PendentRequired value, and the product 1.38e307 × 12
                // stays within double range.
                result.A *= 12;
            }

            return result; 
        }
    }
}
