/*
 * Decides what clearance a residential sidewall head needs from an obstruction beside its soffit.
 * It has no ignore step. NFPARule uses the formula A ≥ (D − offset) + B for any width up to 30 in
 * or 750 mm. Wider obstructions get a distance looked up by B. StandardData.Unit selects the
 * limits, the offsets and which table rows apply.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13D
{
    class ResidentialSidewallAdjacent
    {
        /// <summary>
        /// 8.2.5.4.2
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // Any width up to the limit takes the formula, however small. For example, D = 10 in
            // and B = 1 in give A = 3 in.
            if (CanMitigate(obstruction, bValue, out result))
                return result;
            // The table uses only B. Width no longer matters once the formula is rejected.
            return BeamRuleForAdjacentSoffit(bValue);
        }

        /// <summary>
        /// Checks to see if it can just run a beam rule
        /// based on sect. 8.2.5.4.2 (b) and (c)
        /// </summary>
        private static NFPAResult BeamRuleForAdjacentSoffit(double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 8.2.5.4.2(b)",
            };

            if (StandardData.Unit == Unit.Metric)
            {
                // Rows start at b >= 0, so B = 0 gets 450 mm. The metric table stops at 350 mm.
                if (b >= 0 && b <= 25)
                {
                    result.A = 450;
                }
                else if (b > 25 && b <= 75)
                {
                    result.A = 900;
                }
                else if (b > 75 && b <= 125)
                {
                    result.A = 1200;
                }
                else if (b > 125 && b <= 175)
                {
                    result.A = 1400;
                }
                else if (b > 175 && b <= 225)
                {
                    result.A = 1800;
                }
                else if (b > 225 && b <= 275)
                {
                    result.A = 2000;
                }
                else if (b > 275 && b <= 350)
                {
                    result.A = 2100;
                }
                else
                {
                    // Above 350 mm, or when B < 0, a pendent head is required. This table is
                    // shorter than the pendent table.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                // The English rows mirror the metric ones and stop at 14, with B = 0 included in
                // the first row.
                if (b >= 0 && b <= 1)
                    result.A = 1.5;
                else if (b > 1 && b <= 3)
                    result.A = 3;
                else if (b > 3 && b <= 5)
                    result.A = 4;
                else if (b > 5 && b <= 7)
                    result.A = 4.5;
                else if (b > 7 && b <= 9)
                    result.A = 6;
                else if (b > 9 && b <= 11)
                    result.A = 6.5;
                else if (b > 11 && b <= 14)
                    result.A = 7;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // The 12 factor applies to every branch; for example, the 7 row becomes 84.
                result.A *= 12;
            }
            return result;
        }

        /// <summary>
        /// Calculates out the compliant distance
        /// based on sect. 8.2.5.4.2 (d)
        /// </summary>
        private static bool CanMitigate(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            // The English branch is an explicit else-if, so any unit other than Metric or English
            // returns false and goes to the table.
            if (StandardData.Unit == Unit.Metric)
            {
                if (obstruction.Width <= 750)
                {
                    // Example: D = 700 mm and B = 80 mm give A = 500 + 80 = 580 mm.
                    result.A = Math.Round((obstruction.Width - 200) + b, 2);
                    result.NFPA_Section = $"Fig 8.2.5.4.2(d) and A ≥ (D-200) + B\n" +
                          $"D = {obstruction.Width} mm\n" +
                          $"B = {b} mm\n" +
                          $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                          $"A ≥ {obstruction.Width - 200 + b} mm";
                    return true;
                }
            }
            else if (StandardData.Unit == Unit.English)
            {
                if (obstruction.Width <= 30)
                {
                    // Example: D = 30 in, the largest accepted width, with B = 4 in gives A = 22 +
                    // 4 = 26 in.
                    result.A = Math.Round((obstruction.Width - 8) + b, 2);
                    result.NFPA_Section = $"Fig 8.2.5.4.2(d) and A ≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {b} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                        $"A ≥ {obstruction.Width - 8 + b} in";
                    return true;
                }
            }
            return false;
        }
    }
}
