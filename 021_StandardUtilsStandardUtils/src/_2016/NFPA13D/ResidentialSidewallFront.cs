/*
 * Applies the NFPA 13D residential sidewall table for obstructions in front of the sprinkler. B is
 * mapped to a minimum distance A, which is much larger than in the adjacent table. The obstruction
 * is not read, and the unit comes from StandardData.Unit. There are nine bands, up to 350 mm or 14
 * in; larger B values give PendentRequired with a very large A.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2016.NFPA13D
{
    class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult();

            result.RuleType = RuleType.BeamRuleTable;
            result.NFPA_Section = "Table 8.2.5.4.2(a)";

            // Any unit other than Metric takes the imperial branch.
            if (StandardData.Unit == Enums.Unit.Metric)
            {
                // For example, b = 60 falls in 50 to 75, so A = 3300 mm.
                if (b >= 0 && b <= 25) result.A = 2400;
                else if (b > 25 && b <= 50) result.A = 3000;
                else if (b > 50 && b <= 75) result.A = 3300;
                else if (b > 75 && b <= 100) result.A = 3600;
                else if (b > 100 && b <= 150) result.A = 3900;
                else if (b > 150 && b <= 175) result.A = 4200;
                else if (b > 175 && b <= 225) result.A = 4500;
                else if (b > 225 && b <= 275) result.A = 4800;
                else if (b > 275 && b <= 350) result.A = 5100;
                else
                {
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                // Imperial A is in feet and multiplied by 12 afterward. For example, b = 5 falls
                // in 4 to 6, giving 13, which becomes 156 in.
                if (b >= 0 && b <= 1) result.A = 8;
                else if (b > 1 && b <= 2) result.A = 10.0;
                else if (b >= 2 && b <= 3) result.A = 11.0;
                else if (b > 3 && b <= 4) result.A = 12.0;
                else if (b > 4 && b <= 6) result.A = 13.0;
                else if (b > 6 && b <= 7) result.A = 14.0;
                else if (b > 7 && b <= 9) result.A = 15.0;
                else if (b > 9 && b <= 11) result.A = 16.0;
                else if (b > 11 && b <= 14) result.A = 17.0;
                else
                {
                    // Sentinel divided by 13 so the ×12 below keeps it finite.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.A *= 12.0;
            }

            return result;
        }
    }
}
