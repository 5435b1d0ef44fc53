/*
 * Computes the minimum distance A between a residential pendent sprinkler and an obstruction under
 * NFPA 13R. Two-by-four obstructions go straight to the table keyed on B. Other obstructions are
 * ignored if narrow enough; otherwise they get the formula A ≥ (D − offset) + B up to a width
 * limit, and the table beyond it. Every step reads the unit setting in StandardData.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13R
{
    internal class ResidentialPendent
    {
        /// <summary>
        /// Example in inches: width 26 with B = 6 gives 24 from the formula. Width 36 with B = 6
        /// gives 4.5 × 12 = 54 from the table.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // This check comes first, so two-by-four obstructions skip both the ignore step and
            // the formula step.
            if (obstruction.Type == ObstructionType.TwoByFourVertical ||
                obstruction.Type == ObstructionType.TwoByFourHorizontal)
            {
                return GrabBeamRuleResult(bValue);
            }

            if (CanIgnore(obstruction, bValue, out result)) return result;
            // This is only reached for widths above the ignore limit, since CanIgnore has already
            // returned early for the rest.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result)) return result;
            return GrabBeamRuleResult(bValue);
        }

        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result =   new() { NFPA_Section = $"Fig 6.4.6.3.6.3(c)", RuleType = RuleType.CanIgnore, A = 0 };

            if (StandardData.Unit == Unit.English)
            {
                result.NFPA_Section += $"\nD ≤ 24 in";
                return  obstruction.Width <= 24;
            }

            result.NFPA_Section += $"\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }

        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new() { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.English)
            {
                // This test has no lower bound. It relies on NFPARule calling CanIgnore first, so
                // along that path it covers 24 < D ≤ 30 in.
                if (obstruction.Width <= 30)
                {
                    // For example, D = 30 and B = 10 give 32.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);

                    result.NFPA_Section =
                        $"Fig 6.4.6.3.6.3(a)  and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }

                return false;
            }

            // Through NFPARule this covers 600 < D ≤ 750 mm. For example, D = 700 and B = 100 give
            // 600.
            if (obstruction.Width <= 750)
            {
                result.A = Math.Round(obstruction.Width - 200 + bValue, 2);

                result.NFPA_Section =
                    $"Fig 6.4.6.3.6.3(a) and A≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {bValue} mm\n" +
                    $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                    $"A ≥ {obstruction.Width - 200 + bValue} mm";

                return true;
            }

            return false;
        }

        private static NFPAResult GrabBeamRuleResult(double b)
        {
            // The section text is set once and applies to both units and to every band, including
            // PendentRequired.
            var result = new NFPAResult() { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 6.4.6.3.6.2" };

            if (StandardData.Unit == Unit.English)
            {
                // The bands start at B = 0 inclusive and run to 19 in. For example, B = 18 gives 9
                // × 12 = 108.
                if (b >= 0 && b <= 1) result.A = 1.5;
                else if (b > 1 && b <= 3) result.A = 3;
                else if (b > 3 && b <= 5) result.A = 4;
                else if (b > 5 && b <= 7) result.A = 4.5;
                else if (b > 7 && b <= 9) result.A = 6;
                else if (b > 9 && b <= 11) result.A = 6.5;
                else if (b > 11 && b <= 14) result.A = 7;
                else if (b > 14 && b <= 15) result.A = 8;
                else if (b > 15 && b <= 17) result.A = 8.5;
                else if (b > 17 && b <= 19) result.A = 9;
                else
                {
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                // This scales the English value by 12. The very large PendentRequired value
                // remains finite after scaling.
                result.A *= 12;
            }
            else
            {
                // The metric bands run to 475 mm. B = 400 gives 2600, and anything over 475 gives
                // PendentRequired.
                if (b >= 0 && b <= 25) result.A = 450;
                else if (b > 25 && b <= 75) result.A = 900;
                else if (b > 75 && b <= 125) result.A = 1200;
                else if (b > 125 && b <= 175) result.A = 1400;
                else if (b > 175 && b <= 225) result.A = 1800;
                else if (b > 225 && b <= 275) result.A = 2000;
                else if (b > 275 && b <= 350) result.A = 2100;
                else if (b > 350 && b <= 375) result.A = 2400;
                else if (b > 375 && b <= 425) result.A = 2600;
                else if (b > 425 && b <= 475) result.A = 2700;
                else
                {
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
            }

            return result;
        }
    }
}
