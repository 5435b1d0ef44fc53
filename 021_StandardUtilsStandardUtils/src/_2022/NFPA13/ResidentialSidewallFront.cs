/*
 * Computes the minimum distance A for an obstruction in front of a residential sidewall sprinkler
 * under NFPA 13. NFPARule first tests whether the obstruction's width and depth are both small
 * enough to ignore it. Otherwise it looks A up in a table keyed on B. There is no formula step, so
 * any obstruction past the size limits goes straight to the table.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class ResidentialSidewallFront
    {
        /// <summary>
        /// Example in inches: width 20 with depth 30 fails the ignore test because the depth
        /// exceeds 24. B = 5 then gives 13 × 12 = 156.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            if (CanIgnore(obstruction, out result)) return result;

            return BeamRuleForFrontSoffit(bValue);
        }

        private static bool CanIgnore(IObstruction obstruction, out NFPAResult resutl)
        {
            resutl = new() { A = 0, NFPA_Section = "12.1.11.1.6", RuleType = RuleType.CanIgnore };

            if (StandardData.Unit == Unit.English)
            {
                resutl.NFPA_Section += $"\nD ≤ 24 in and obstruciton depth ≤ 24 in";
                // Both dimensions must be within the limit, so a narrow but deep obstruction is
                // not ignored.
                return obstruction.Width <= 24 && obstruction.Depth <= 24;
            }

            resutl.NFPA_Section += $"\nD ≤ 600 mm and obstruciton depth ≤ 600 mm";
            return obstruction.Width <= 600 && obstruction.Depth <= 600;
        }
        private static NFPAResult BeamRuleForFrontSoffit(double b)
        {
            var result = new NFPAResult() { RuleType = RuleType.BeamRuleTable };

            if (StandardData.Unit == Unit.Metric)
            {
                // The lowest band excludes zero, so B of 0 or below falls to PendentRequired. The
                // adjacent-soffit tables in this document instead start at B ≥ 0.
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
                    // A very large but finite A together with PendentRequired marks a B beyond 350
                    // mm.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.NFPA_Section = "Table 12.1.11.1.3(b)";
            }
            else
            {
                // B = 2 is taken by the second band (value 10) because that band is tested first.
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

                result.NFPA_Section = "12.1.11.1.3(a)";
                // This scaling runs after the section text is set. For example, B = 14 gives 17 ×
                // 12 = 204.
                result.A *= 12;
            }

            return result;
        }
    }
}
