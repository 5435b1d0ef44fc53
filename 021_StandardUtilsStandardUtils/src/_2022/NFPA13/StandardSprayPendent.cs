/*
 * Computes the minimum distance A between a standard spray pendent sprinkler and an obstruction
 * under NFPA 13. NFPARule sends two-by-four obstructions straight to the table lookup. All other
 * obstructions go through an ignore test on width, then the formula A ≥ (D − offset) + B for a
 * narrow band of widths, and finally the table keyed on B. The unit setting in StandardData picks
 * inch or millimetre limits at every step. The result carries a text citing the section and
 * showing the arithmetic.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class StandardSprayPendent
    {
        /// <summary>
        /// Example in inches: a 28 in obstruction that is not a two-by-four, with B = 4, gives A =
        /// 24 from the formula. A width-40 obstruction, or a two-by-four of any width, with B = 4
        /// gets the table value 2 × 12 = 24.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // The type check runs before any width test, so a two-by-four obstruction is never
            // ignored and never gets the formula result, whatever its width.
            if (obstruction.Type == ObstructionType.TwoByFourVertical ||
                obstruction.Type == ObstructionType.TwoByFourHorizontal)
                return GrabBeamRuleResult(bValue);

            if (CanIgnore(obstruction, bValue, out result)) return result;
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result)) return result;
            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// Returns true for a width of at most 24 in or 600 mm. The section text is filled in
        /// whether or not the test passes.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new() { A = 0, RuleType = RuleType.CanIgnore, NFPA_Section = $"Fig 10.2.7.2(c)" };

            if (StandardData.Unit == Unit.English)
            {
                result.NFPA_Section += $"\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }

            result.NFPA_Section += $"\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new() { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.English)
            {
                // The lower bound is checked here explicitly, so the formula applies only for 24 <
                // D ≤ 30 in, even if this method is called on its own.
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // For example, D = 30 and B = 2.5 give 24.5.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);

                    result.NFPA_Section = $"Fig 10.2.7.2(b) and A≥ (D-8) + B" +
                    $"\nD = {obstruction.Width} in" +
                    $"\nB = {bValue} in" +
                    $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in" +
                    $"\nA ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }

                // Returning false inside the English branch keeps the metric test below from
                // running on inch values.
                return false;
            }

            // This is the metric counterpart, 600 < D ≤ 750 mm. For example, D = 750 and B = 100
            // give 650.
            if (obstruction.Width > 600 && obstruction.Width <= 750)
            {
                result.A = Math.Round(obstruction.Width - 200 + bValue, 2);

                result.NFPA_Section = $"Fig 10.2.7.2(b) and A≥ (D-200) + B" +
                    $"\nD = {obstruction.Width} mm" + 
                    $"\nB = {bValue} mm" + 
                    $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                    $"\nA ≥ {obstruction.Width - 200 + bValue} mm";

                return true;
            }

            return false;
        }

        private static NFPAResult GrabBeamRuleResult(double b)
        {
            var result = new NFPAResult() { RuleType = RuleType.BeamRuleTable };

            if (StandardData.Unit == Unit.English)
            {
                // The first band starts above zero, so B of 0 or below gives PendentRequired.
                // Upper bounds are inclusive, so B = 2.5 gives 1 and B = 2.6 gives 1.5.
                if (b > 0 && b <= 2.5) result.A = 1;
                else if (b > 2.5 && b <= 3.5) result.A = 1.5;
                else if (b > 3.5 && b <= 5.5) result.A = 2;
                else if (b > 5.5 && b <= 7.5) result.A = 2.5;
                else if (b > 7.5 && b <= 9.5) result.A = 3;
                else if (b > 9.5 && b <= 12) result.A = 3.5;
                else if (b > 12 && b <= 14) result.A = 4;
                else if (b > 14 && b <= 16.5) result.A = 4.5;
                else if (b > 16.5 && b <= 18) result.A = 5;
                else if (b > 18 && b <= 20) result.A = 5.5;
                else if (b > 20 && b <= 24) result.A = 6;
                else if (b > 24 && b <= 30) result.A = 6.5;
                else if (b > 30 && b <= 35) result.A = 7;
                else
                {
                    // Past 35 in, A is set to a very large value that stays finite through the
                    // ×12, and the rule type becomes PendentRequired.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                // For example, the 7 from the last band becomes 84.
                result.A *= 12;
                result.NFPA_Section = "Table 10.2.7.2(a)";
            }
            else
            {
                // The metric table has 13 bands up to 875 mm. For example, B = 700 gives 2000, and
                // B of 0 or below gives PendentRequired.
                if (b > 0 && b <= 65) result.A = 300;
                else if (b > 65 && b <= 90) result.A = 450;
                else if (b > 90 && b <= 140) result.A = 600;
                else if (b > 140 && b <= 190) result.A = 750;
                else if (b > 190 && b <= 240) result.A = 900;
                else if (b > 240 && b <= 300) result.A = 1100;
                else if (b > 300 && b <= 350) result.A = 1200;
                else if (b > 350 && b <= 420) result.A = 1400;
                else if (b > 420 && b <= 450) result.A = 1500;
                else if (b > 450 && b <= 510) result.A = 1700;
                else if (b > 510 && b <= 600) result.A = 1800;
                else if (b > 600 && b <= 750) result.A = 2000;
                else if (b > 750 && b <= 875) result.A = 2100;
                else
                {
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.NFPA_Section = "Table 10.2.7.2(b)";
            }

            return result;
        }
    }
}
