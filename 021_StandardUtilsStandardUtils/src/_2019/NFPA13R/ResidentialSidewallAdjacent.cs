/*
 * Looks up a distance A for a residential sidewall sprinkler and an adjacent obstruction under the
 * 13R rules, from the value B alone. NFPARule goes straight to the banded table, with no ignore or
 * formula step, and the obstruction argument is never read. The global StandardData.Unit selects a
 * millimetre column or a feet column that is converted to inches.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13R
{
    internal class ResidentialSidewallAdjacent
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            // Even a narrow obstruction gets a table distance here, since no width test runs
            // first.
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 6.4.6.3.7.2(b)"
            };

            // Only Metric and Imperial set A; for any other unit value A keeps its default with
            // RuleType BeamRuleTable.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // A negative B gives PendentRequired.
                    if (bValue >= 0 && bValue <= (25))
                    {
                        // Metric results are millimetres, unscaled; e.g. bValue = 200 mm falls in
                        // (175, 225] and gives 1800.
                        result.A = 450;
                    }
                    else if (bValue > 25 && bValue <= (75))
                    {
                        result.A = 900;
                    }
                    else if (bValue > 75 && bValue <= (125))
                    {
                        result.A = 1200;
                    }
                    else if (bValue > 125 && bValue <= (175))
                    {
                        result.A = 1350;
                    }
                    else if (bValue > 175 && bValue <= (225))
                    {
                        result.A = 1800;
                    }
                    else if (bValue > 225 && bValue <= (275))
                    {
                        result.A = 1950;
                    }
                    else if (bValue > 275 && bValue <= (350))
                    {
                        result.A = 2100;
                    }
                    else
                    {
                        // A bValue above 350 mm also ends here.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Imperial:
                    // Imperial values are feet, open on the left and closed on the right, so
                    // bValue = 1 gives 1.5 ft.
                    if (bValue >= 0 && bValue <= (1))
                    {
                        result.A = 1.5;
                    }
                    else if (bValue > 1 && bValue <= (3))
                    {
                        result.A = 3;
                    }
                    else if (bValue > 3 && bValue <= (5))
                    {
                        result.A = 4;
                    }
                    else if (bValue > 5 && bValue <= (7))
                    {
                        result.A = 4.5;
                    }
                    else if (bValue > 7 && bValue <= (9))
                    {
                        result.A = 6;
                    }
                    else if (bValue > 9 && bValue <= (11))
                    {
                        result.A = 6.5;
                    }
                    else if (bValue > 11 && bValue <= (14))
                    {
                        result.A = 7;
                    }
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // Converts feet to inches; e.g. bValue = 10 in falls in (9, 11], giving 6.5
                    // ft, so A = 78.
                    result.A *= 12;
                    break;
            }
            return result;

        }
        #endregion
    }
}
