/*
 * Computes the minimum distance A for an obstruction in front of a standard spray sidewall
 * sprinkler under NFPA 13. NFPARule first checks whether the width and depth are both within the
 * ignore limit, and returns A = 0 if so. Otherwise it looks A up in a table keyed on B, chosen by
 * the unit setting in StandardData.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class StandardSpraySidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // Example in mm: width 500 with depth 700 is not ignored because of its depth. B = 60
            // then gives 1700.
            if (CanIgnore(obstruction, bValue, out result)) return result;
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // The section text is built before the test, so it is present on a false return too.
            // NFPARule discards the result in that case.
            result = new() { NFPA_Section = $"Fig 10.3.6.1.6", A = 0, RuleType = RuleType.CanIgnore };

            if (StandardData.Unit == Unit.English)
            {
                result.NFPA_Section += $"\nD ≤ 24 in and obstruction depth ≤ 24 in";
                // Both limits must hold for the obstruction to be ignored.
                return obstruction.Width <= 24 && obstruction.Depth <= 24;
            }

            result.NFPA_Section += $"\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return obstruction.Width <= 600 && obstruction.Depth <= 600;
        }

        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult() { RuleType = RuleType.BeamRuleTable };

            // Any other unit value falls through the switch and returns a BeamRuleTable result
            // with no A or section text set here.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // The bottom band excludes zero, so B ≤ 0 yields PendentRequired, as does B >
                    // 350.
                    if (b > 0 && b <= 25) result.A = 1200;
                    else if (b > 25 && b <= 50) result.A = 1500;
                    else if (b > 50 && b <= 75) result.A = 1700;
                    else if (b > 75 && b <= 100) result.A = 1800;
                    else if (b > 100 && b <= 150) result.A = 2000;
                    else if (b > 150 && b <= 175) result.A = 2100;
                    else if (b > 175 && b <= 225) result.A = 2300;
                    else if (b > 225 && b <= 275) result.A = 2400;
                    else if (b > 275 && b <= 350) result.A = 2600;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    result.NFPA_Section = "Table 11.3.6.1.3(a)";
                    break;
                case Unit.English:
                    if (b > 0 && b <= 1) result.A = 4;
                    else if (b > 1 && b <= 2) result.A = 5;
                    else if (b >= 2 && b <= 3) result.A = 5.5;
                    else if (b > 3 && b <= 4) result.A = 6;
                    else if (b > 4 && b <= 6) result.A = 6.5;
                    else if (b > 6 && b <= 7) result.A = 7;
                    else if (b > 7 && b <= 9) result.A = 7.5;
                    else if (b > 9 && b <= 11) result.A = 8;
                    else if (b > 11 && b <= 14) result.A = 8.5;
                    else
                    {
                        // This very large A stays finite after the ×12 below.
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    // For example, B = 8 gives 7.5 × 12 = 90.
                    result.A *= 12;
                    result.NFPA_Section = "Table 11.3.6.1.3(b)";
                    break;
            }

            return result;
        }
    }
}
