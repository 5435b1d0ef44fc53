/*
 * Applies the NFPA 13R residential sidewall table for adjacent obstructions, mapping B to a
 * minimum distance A. A is in millimetres for Metric and in inches otherwise. The obstruction
 * argument is not read. There are seven bands, up to 350 mm or 14 in; beyond them the result is
 * PendentRequired.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2016.NFPA13R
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

            result.NFPA_Section = "Table 6.4.6.3.7.2(b)";
            result.RuleType = RuleType.BeamRuleTable;

            if (StandardData.Unit == Enums.Unit.Metric)
            {
                // For example, b = 100 falls in 75 to 125, so A = 1200 mm.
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
            }
            else
            {
                // Imperial values are in feet and scaled by 12 below. For example, b = 4 falls in
                // 3 to 5, giving 4, which becomes 48 in.
                if (b >= 0 && b <= 1) result.A = 1.5;
                else if (b > 1 && b <= 3) result.A = 3;
                else if (b > 3 && b <= 5) result.A = 4;
                else if (b > 5 && b <= 7) result.A = 4.5;
                else if (b > 7 && b <= 9) result.A = 6;
                else if (b > 9 && b <= 11) result.A = 6.5;
                else if (b > 11 && b <= 14) result.A = 7;
                else
                {
                    // Sentinel divided by 13 so the ×12 step cannot overflow.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.A *= 12.0;
            }
            return result;
        }
    }
}
