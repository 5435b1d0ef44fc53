/*
 * Looks up a distance A for a standard spray sidewall sprinkler and an adjacent obstruction from
 * the value B alone. NFPARule goes straight to the banded table, with no ignore or formula step,
 * and the obstruction argument is passed along but never read. The global StandardData.Unit picks
 * a millimetre column or a feet column that is converted to inches.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class StandardSpraySidewallAdjacent
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            // No width test runs first, so even a narrow obstruction gets a table distance.
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 11.3.6.1.4"
            };
            // Only Metric and Imperial set A; for any other unit value A keeps its default with
            // RuleType BeamRuleTable.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // Each band is open on the left and closed on the right; e.g. b = 100 mm falls
                    // in (75, 125] and gives A = 1200.
                    if (b > 0 && b <= (25))
                    {
                        result.A = 450;
                    }
                    else if (b > 25 && b <= (75))
                    {
                        result.A = 900;
                    }
                    else if (b > 75 && b <= (125))
                    {
                        result.A = 1200;
                    }
                    else if (b > 125 && b <= (175))
                    {
                        result.A = 1400;
                    }
                    else if (b > 175 && b <= (225))
                    {
                        result.A = 1800;
                    }
                    else if (b > 225 && b <= (275))
                    {
                        result.A = 2000;
                    }
                    else if (b > 275 && b <= (350))
                    {
                        result.A = 2100;
                    }
                    else
                    {
                        // A b above 350 mm, or outside the first band from below, gets RuleType
                        // PendentRequired and the fixed large A.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Imperial:
                    // The imperial column holds feet, converted to inches after the chain.
                    if (b > 0 && b <= (1))
                    {
                        result.A = 1.5;
                    }
                    else if (b > 1 && b <= (3))
                    {
                        result.A = 3;
                    }
                    else if (b > 3 && b <= (5))
                    {
                        result.A = 4;
                    }
                    else if (b > 5 && b <= (7))
                    {
                        result.A = 4.5;
                    }
                    else if (b > 7 && b <= (9))
                    {
                        result.A = 6;
                    }
                    else if (b > 9 && b <= (11))
                    {
                        result.A = 6.5;
                    }
                    else if (b > 11 && b <= (14))
                    {
                        result.A = 7;
                    }
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // e.g. b = 6 in falls in (5, 7], giving 4.5 ft, so A = 54.
                    result.A *= 12;
                    break;
            }
            return result;
        }
        #endregion
    }
}
