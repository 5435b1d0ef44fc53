/*
 * Computes the minimum distance A for an obstruction next to a residential sidewall sprinkler
 * under NFPA 13. It returns an NFPAResult that carries A, the rule type reached and a text showing
 * the section and the arithmetic. NFPARule runs three checks in a fixed order. First a width test
 * lets the obstruction be ignored. Next, wider obstructions get the formula A ≥ (D − offset) + B.
 * Last comes a table lookup keyed on B. Each check reads the unit setting from StandardData, so
 * that setting must be set before the call.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class ResidentialSidewallAdjacent
    {
        /// <summary>
        /// Width alone decides the first two steps, and bValue only feeds the formula and the
        /// table. Example in inches: width 20 is ignored with A = 0. Width 28 with B = 3 gives A =
        /// 28 − 8 + 3 = 23. Width 40 with B = 3 gives the table value 3 × 12 = 36.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // The order matters because any width of 24 in or less is also 30 in or less. If the
            // formula ran first, it would give a nonzero A where the ignore rule gives 0.
            if (CanIgnore(obstruction, out result)) return result;
            if (CanMitigate(obstruction, bValue, out result)) return result;

            return BeamRuleForAdjacentSoffit(bValue);
        }

        private static bool CanIgnore(IObstruction obstruction, out NFPAResult resutl)
        {
            // The section text is set before the width test, so the result carries it even when
            // false is returned. NFPARule only uses the result when the method returns true.
            resutl = new() { A = 0, NFPA_Section = "12.1.11.1.4(c)", RuleType = RuleType.CanIgnore };

            if (StandardData.Unit == Unit.Metric)
            {
                resutl.NFPA_Section += $"\nD ≤ 600 mm";
                return obstruction.Width <= 600;
            }

            resutl.NFPA_Section += $"\nD ≤ 24 in";
            return obstruction.Width <= 24;
        }

        private static bool CanMitigate(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new() { RuleType = RuleType.CanMitigate };

            // Through NFPARule, only widths that CanIgnore rejected reach here, so in practice
            // this covers 600 < D ≤ 750 mm or 24 < D ≤ 30 in.
            if (StandardData.Unit == Unit.Metric && obstruction.Width <= 750)
            {
                // A is rounded to two decimals, while the text below shows the unrounded sum. For
                // example, D = 700 and B = 50 give 550 mm.
                result.A = Math.Round(obstruction.Width - 200 + b, 2);
                result.NFPA_Section =
                    $"Fig 12.1.11.1.4(b) and A ≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {b} mm\n" +
                    $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                    $"A ≥ {obstruction.Width - 200 + b} mm";

                return true;
            }
            else if (StandardData.Unit == Unit.English && obstruction.Width <= 30)
            {
                result.A = Math.Round(obstruction.Width - 8 + b, 2);
                result.NFPA_Section =
                    $"Fig 12.1.11.1.4(b) and A ≥ (D-8) + B\n" +
                    $"D = {obstruction.Width} in\n" +
                    $"B = {b} in\n" +
                    $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                    $"A ≥ {obstruction.Width - 8 + b} in";

                return true;
            }

            // This is also reached when the unit is neither Metric nor English, because both
            // branches above compare against a specific unit.
            return false;
        }

        private static NFPAResult BeamRuleForAdjacentSoffit(double b)
        {
            var result = new NFPAResult() { RuleType = RuleType.BeamRuleTable };

            // Each band's lower bound is exclusive and its upper bound inclusive, except that the
            // first band includes 0. So B = 1 gets 1.5 and B = 1.01 gets 3.
            if (StandardData.Unit == Unit.English)
            {
                // A negative B matches no band and falls to the pendent-required branch.
                if (b >= 0 && b <= 1) result.A = 1.5;
                else if (b > 1 && b <= 3) result.A = 3;
                else if (b > 3 && b <= 5) result.A = 4;
                else if (b > 5 && b <= 7) result.A = 4.5;
                else if (b > 7 && b <= 9) result.A = 6;
                else if (b > 9 && b <= 11) result.A = 6.5;
                else if (b > 11 && b <= 14) result.A = 7;
                else
                {
                    // A B past the last band sets a very large A and marks the result
                    // PendentRequired. The value stays finite after the ×12 below, since MaxValue
                    // / 13 × 12 is still below MaxValue.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Every English table value is scaled by 12, so 4 becomes 48. The metric values
                // below are used as listed.
                result.A *= 12;
                result.NFPA_Section = "12.1.11.1.4(a)";
            }
            else
            {
                // The metric bands follow the same pattern: B = 25 gives 450, B = 26 gives 900,
                // and any B above 350 gives PendentRequired.
                if (b >= 0 && b <= 25) result.A = 450;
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

                result.NFPA_Section = "Table 12.1.11.1.4(b)";
            }

            return result;
        }
    }
}
