/*
 * Applies the extended-coverage sidewall table for an obstruction adjacent to the sprinkler,
 * mapping B to a minimum distance A in the unit chosen by StandardData.Unit. The obstruction
 * parameter is not read, so the result depends on B alone. There are seven bands, up to 355.6 mm
 * or 14 in; anything beyond them gives PendentRequired.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class ExtendedCoverageSidewalAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            return GrabBeamRuleResultForAdjSoffit(obstruction, b);
        }
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult();

            result.NFPA_Section = "Table 8.9.5.1.4";
            result.RuleType = RuleType.BeamRuleTable;
            // Unlike the other tables, metric is tested first here; any unit other than Metric
            // takes the imperial path.
            if (StandardData.Unit == Enums.Unit.Metric)
            {
                if (b > 0 && b <= 25.4) result.A = 457.2;
                else if (b > 25.4 && b <= 76.2) result.A = 914.4;
                else if (b > 76.2 && b <= 127) result.A = 1219.2;
                else if (b > 127 && b <= 177.8) result.A = 1371.6;
                else if (b > 177.8 && b <= 228.6) result.A = 1828.8;
                else if (b > 228.6 && b <= 279.4) result.A = 1981.2;
                else if (b > 279.4 && b <= 355.6) result.A = 2133.6;
                else
                {
                    result.A = double.MaxValue;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                // Imperial A is in feet and scaled by 12 below. For example, b = 10 falls in 9 to
                // 11, giving 6.5, which becomes 78 in.
                if (b > 0 && b <= 1) result.A = 1.5;
                else if (b > 1 && b <= 3) result.A = 3;
                else if (b > 3 && b <= 5) result.A = 4;
                else if (b > 5 && b <= 7) result.A = 4.5;
                else if (b > 7 && b <= 9) result.A = 6;
                else if (b > 9 && b <= 11) result.A = 6.5;
                else if (b > 11 && b <= 14) result.A = 7;
                else
                {
                    // Sentinel divided by 13 so the ×12 step keeps it finite.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.A *= 12.0;
            }

            return result;
        }
    }
}
