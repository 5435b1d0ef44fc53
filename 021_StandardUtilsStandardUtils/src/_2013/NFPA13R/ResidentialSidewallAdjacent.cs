/*
 * Looks up the clearance A for a residential sidewall sprinkler beside an adjacent soffit, using
 * the same bands and values as the NFPA13D adjacent-soffit lookup but reporting a different table
 * section. A is picked by matching b against the chain for the shared StandardData.Unit. A b
 * outside every band, including a negative one, sets RuleType to PendentRequired with an A of
 * MaxValue size.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2013.NFPA13R
{
    internal class ResidentialSidewallAdjacent
    {
        #region Main Method

        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            var result = GrabBeamRuleResultForAdjSoffit(obstruction, b);

            return result;
        }
        #endregion

        #region Helper Methods

        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult
            {
                NFPA_Section = "Table 6.4.6.3.7.2(b)",
                RuleType = RuleType.BeamRuleTable
            };

            // Only Si and Us are matched; any other Unit value returns the initial result without
            // assigning A.
            switch (StandardData.Unit)
            {
                case Unit.Si:
                    if (b >= 0 && b <= 25.4)
                        result.A = 18 * 25.4;
                    else if (b > 25.4 && b <= 76.2)
                        result.A = 36 * 25.4;
                    else if (b > 76.2 && b <= 127)
                        result.A = 48 * 25.4;
                    else if (b > 127 && b <= 177.8)
                        result.A = 54 * 25.4;
                    else if (b > 177.8 && b <= 228.6)
                        result.A = 72 * 25.4;
                    else if (b > 228.6 && b <= 279.4)
                        result.A = 78 * 25.4;
                    else if (b > 279.4 && b <= 355.6)
                        result.A = 84 * 25.4;
                    else
                    {
                        // A negative b or one over 355.6 mm lands here, so callers must treat A
                        // = MaxValue as "no clearance works" and read RuleType.
                        result.A = double.MaxValue;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Us:
                    // US bands run (lower, upper] in inches with b = 0 included; b = 10 gives 6.5
                    // × 12 = 78 in, and the SI chain gives 78 × 25.4 = 1981.2 mm for b = 250 mm.
                    if (b >= 0 && b <= 1)
                        result.A = 1.5;
                    else if (b > 1 && b <= 3)
                        result.A = 3.0;
                    else if (b > 3 && b <= 5)
                        result.A = 4.0;
                    else if (b > 5 && b <= 7)
                        result.A = 4.5;
                    else if (b > 7 && b <= 9)
                        result.A = 6.0;
                    else if (b > 9 && b <= 11)
                        result.A = 6.5;
                    else if (b > 11 && b <= 14)
                        result.A = 7.0;
                    else
                    {
                        // MaxValue is divided by 13 so the following × 12 cannot overflow to
                        // infinity.
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    result.A = result.A * 12;
                    break;

            }

            return result;
        }

        #endregion
    }
}
