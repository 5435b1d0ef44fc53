/*
 * Computes the minimum distance A for an obstruction in front of a residential sidewall sprinkler
 * under NFPA 13R. NFPARule returns A = 0 when the width and depth are both within the ignore
 * limit. Otherwise it looks A up in a table keyed on B. The limits here are 30 in or 760 mm, and
 * the unit setting in StandardData chooses the limits and the table.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13R
{
    internal class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // Example in inches: width 30 with depth 30 is ignored. Width 31 with depth 10 and B =
            // 3 gives 11 × 12 = 132.
            if (CanIgnore(obstruction, bValue, out result)) return result;
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new() { A = 0, NFPA_Section = "Fig 6.4.6.3.7.2(c)", RuleType = RuleType.CanIgnore };

            if (StandardData.Unit == Unit.English)
            {
                result.NFPA_Section +=$"\nD ≤ 30 in and obstruction depth ≤ 30 in";
                // Both dimensions count, so a 31 in deep obstruction is not ignored even if it is
                // narrow.
                return obstruction.Width <= 30 && obstruction.Depth <= 30;
            }

            result.NFPA_Section += $"\nD ≤ 760 mm and obstruction depth ≤ 760 mm";
            // The metric ignore limit is 760 mm on each dimension.
            return obstruction.Width <= 760 && obstruction.Depth <= 760;
        }

        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult() { NFPA_Section = "Table 6.4.6.3.7.2(a)" ,  RuleType = RuleType.BeamRuleTable };

            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // The lowest band excludes zero, so B ≤ 0 yields PendentRequired, as does B >
                    // 350. For example, B = 200 gives 4600.
                    if (b > 0 && b <= 25) result.A = 2400;
                    else if (b > 25 && b <= 50) result.A = 3000;
                    else if (b > 50 && b <= 75) result.A = 3400;
                    else if (b > 75 && b <= 100) result.A = 3700;
                    else if (b > 100 && b <= 150) result.A = 4000;
                    else if (b > 150 && b <= 175) result.A = 4300;
                    else if (b > 175 && b <= 225) result.A = 4600;
                    else if (b > 225 && b <= 275) result.A = 4900;
                    else if (b > 275 && b <= 350) result.A = 5200;
                    else
                    {
                        // This sets a very large A with PendentRequired. No scaling follows in the
                        // metric case.
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    break;
                case Unit.English:
                    // B = 2 lands in the band with value 10, because that band is tested first.
                    if (b > 0 && b <= 1) result.A = 8;
                    else if (b > 1 && b <= 2) result.A = 10;
                    else if (b >= 2 && b <= 3) result.A = 11;
                    else if (b > 3 && b <= 4) result.A = 12;
                    else if (b > 4 && b <= 6) result.A = 13;
                    else if (b > 6 && b <= 7) result.A = 14;
                    else if (b > 7 && b <= 9) result.A = 15;
                    else if (b > 9 && b <= 11) result.A = 16;
                    else if (b > 11 && b <= 14) result.A = 17;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    // This scales by 12, so for B = 14 the value 17 becomes 204.
                    result.A *= 12;
                    break;
            }

            return result;
        }
    }
}
