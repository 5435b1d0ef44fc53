/*
 * Gives the ESFR beam-rule lookup: B is matched against banded limits to pick the minimum distance
 * A, in inches or millimetres according to StandardData.Unit. The obstruction parameter is
 * accepted for a uniform NFPARule signature but never read. B outside every band, including
 * negative B, turns the result into PendentRequired with a very large A.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class ESFR
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            return GrabBeamRuleResult(b);
        }
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            var result = new NFPAResult();

            result.RuleType = RuleType.BeamRuleTable;
            result.NFPA_Section = "Table 8.12.5.1.1";
            // The imperial table stores A in feet and multiplies by 12 at the end. For example, b
            // = 9 matches 8 to 10, giving 3.0 and then 36 in.
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (b >= 0 && b <= 1.5) result.A = 1;
                else if (b > 1.5 && b <= 3) result.A = 1.5;
                else if (b > 3 && b <= 5.5) result.A = 2.0;
                else if (b > 5.5 && b <= 8) result.A = 2.5;
                else if (b > 8 && b <= 10) result.A = 3.0;
                else if (b > 10 && b <= 12) result.A = 3.5;
                else if (b > 12 && b <= 15) result.A = 4.0;
                else if (b > 15 && b <= 18) result.A = 4.5;
                else if (b > 18 && b <= 22) result.A = 5.0;
                else if (b > 22 && b <= 26) result.A = 5.5;
                else if (b > 26 && b <= 31) result.A = 6.0;
                else
                {
                    result.RuleType = RuleType.PendentRequired;
                    // This sentinel is divided by 13 so the ×12 below cannot push it to infinity.
                    result.A = double.MaxValue / 13;
                }

                result.A *= 12.0;
            }
            else
            {
                // Metric limits are in millimetres and A needs no scaling. For example, b = 250
                // matches 203.2 to 254, so A = 914.4.
                if (b >= 0 && b <= 38.1) result.A = 304.8;
                else if (b > 38.1 && b <= 76.2) result.A = 457.2;
                else if (b > 76.2 && b <= 139.7) result.A = 609.6;
                else if (b > 139.7 && b <= 203.2) result.A = 762;
                else if (b > 203.2 && b <= 254) result.A = 914.4;
                else if (b > 254 && b <= 304.8) result.A = 1066.8;
                else if (b > 304.8 && b <= 381) result.A = 1219.2;
                else if (b > 381 && b <= 457.2) result.A = 1371.6;
                else if (b > 457.2 && b <= 558.8) result.A = 1524;
                else if (b > 558.8 && b <= 660.4) result.A = 1676.4;
                else if (b > 660.4 && b <= 787.4) result.A = 1828.8;
                else
                {
                    result.RuleType = RuleType.PendentRequired;
                    result.A = double.MaxValue;
                }
            }

            return result;
        }
    }
}
