/*
 * Computes the minimum distance A for an obstruction adjacent to a standard spray sidewall
 * sprinkler under NFPA 13. It uses only a table keyed on B, with no ignore or formula step.
 * NFPARule passes straight through to the lookup, which picks the metric or English table from the
 * unit setting in StandardData.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class StandardSpraySidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }

        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult() { RuleType = RuleType.BeamRuleTable };

            // A unit other than Metric or English matches no case. The method then returns a
            // BeamRuleTable result whose A and section text are not set here.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // B of 0 or below matches no band and yields PendentRequired. For example, B =
                    // 100 gives 1200.
                    if (b > 0 && b <= 25) result.A = 450;
                    else if (b > 25 && b <= 75) result.A = 900;
                    else if (b > 75 && b <= 125) result.A = 1200;
                    else if (b > 125 && b <= 175) result.A = 1400;
                    else if (b > 175 && b <= 225) result.A = 1800;
                    else if (b > 225 && b <= 275) result.A = 2000;
                    else if (b > 275 && b <= 350) result.A = 2100;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    result.NFPA_Section = "Table 11.3.6.1.4(a)";
                    break;
                case Unit.English:
                    if (b > 0 && b <= 1) result.A = 1.5;
                    else if (b > 1 && b <= 3) result.A = 3;
                    else if (b > 3 && b <= 5) result.A = 4;
                    else if (b > 5 && b <= 7) result.A = 4.5;
                    else if (b > 7 && b <= 9) result.A = 6;
                    else if (b > 9 && b <= 11) result.A = 6.5;
                    else if (b > 11 && b <= 14) result.A = 7;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    result.NFPA_Section = "Table 11.3.6.1.4(b)";
                    // English values are scaled by 12. For example, B = 10 gives 6.5 × 12 = 78.
                    result.A *= 12;
                    break;
            }

            return result;
        }
    }
}
