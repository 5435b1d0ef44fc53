/*
 * Applies the NFPA 13D residential sidewall table for obstructions adjacent to the sprinkler,
 * turning B into a minimum distance A. A is in millimetres or inches according to
 * StandardData.Unit. The obstruction is not read, so only B decides the result. There are seven
 * bands, ending at 350 mm or 14 in; anything larger gives PendentRequired.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2016.NFPA13D
{
    class ResidentialSidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult();

            result.NFPA_Section = "Table 8.2.5.4.2(b)";
            result.RuleType = RuleType.BeamRuleTable;

            // Only Metric and Imperial are handled. Any other unit value leaves A unset, with the
            // rule type still BeamRuleTable.
            switch (StandardData.Unit)
            {
                case Enums.Unit.Metric:
                {
                    // For example, b = 200 falls in 175 to 225, so A = 1800 mm.
                    if (b >= 0 && b <= 25) result.A = 450;
                    else if (b > 25 && b <= 75) result.A = 900;
                    else if (b > 75 && b <= 125) result.A = 1200;
                    else if (b > 125 && b <= 175) result.A = 1350;
                    else if (b > 175 && b <= 225) result.A = 1800;
                    else if (b > 225 && b <= 275) result.A = 1950;
                    else if (b > 275 && b <= 350) result.A = 2100;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                }
                case Enums.Unit.Imperial:
                {
                    // Imperial values are in feet and scaled by 12 below. For example, b = 12
                    // falls in 11 to 14, giving 7, which becomes 84 in.
                    if (b >= 0 && b <= 1) result.A = 1.5;
                    else if (b > 1 && b <= 3) result.A = 3;
                    else if (b > 3 && b <= 5) result.A = 4;
                    else if (b > 5 && b <= 7) result.A = 4.5;
                    else if (b > 7 && b <= 9) result.A = 6;
                    else if (b > 9 && b <= 11) result.A = 6.5;
                    else if (b > 11 && b <= 14) result.A = 7;
                    else
                    {
                        // Sentinel divided by 13 so the ×12 cannot overflow it.
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    result.A *= 12.0;
                    break;
                }
            }

            return result;
        }
    }
}
