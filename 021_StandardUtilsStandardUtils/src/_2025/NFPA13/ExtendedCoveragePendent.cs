/*
 * Decides how an obstruction near an extended-coverage pendent sprinkler is handled and returns an
 * NFPAResult holding a rule type, a required distance A and the section text it rests on. NFPARule
 * sends cable trays, horizontal or vertical, straight to the beam-rule table. Every other
 * obstruction first goes through CanIgnore, then the (D − offset) + B formula in
 * CanMitigateBasedOnFormula, and reaches the table only if both decline. Every helper reads the
 * shared StandardData.Unit setting to pick SI or imperial limits, and each one reads the
 * obstruction's Width as D.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    internal class ExtendedCoveragePendent
    {
        /// <summary>
        /// bValue is B, used both as the table key and in the formula. The first helper that
        /// succeeds wins, so the ignore check must stay ahead of the formula. For example, a width
        /// of 20 in returns CanIgnore with A = 0 and never reaches the table.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            // Cable trays skip the width tests entirely, so even a narrow tray gets a table
            // distance rather than CanIgnore.
            if (obstruction.Type == Enums.ObstructionType.CABLE_TRAY ||
                obstruction.Type == Enums.ObstructionType.CABLE_TRAY_VERTICAL)
            {
                return GrabBeamRuleResult(bValue);
            }

            if (CanIgnore(obstruction, bValue, out NFPAResult result))
            {
                return result;
            }

            if (CanMitigateBasedOnFormula(
                    obstruction,
                    bValue,
                    out result))
            {
                return result;
            }

            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// Fills result before testing, so the out value always holds the CanIgnore record and the
        /// applied limit; the bool alone tells the caller whether to use it. Any unit other than
        /// Imperial uses the 600 mm limit.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                A = 0.0,
                NFPA_Section = "Fig 11.2.5.1.2(c)",
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in";
                // The limit is inclusive: a width of exactly 24 in is ignored.
                return obstruction.Width <= 24;
            }

            result.NFPA_Section += "\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }

        /// <summary>
        /// Applies A ≥ (D − offset) + B only to widths just above the ignore limit: over 24 up to
        /// 30 in, or over 600 up to 750 mm. Outside that band it returns false and the caller
        /// discards result.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(
            IObstruction obstruction,
            double bValue,
            out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // Example: D = 28 in and B = 4 in give A = (28 − 8) + 4 = 24 in. A is rounded
                    // to two places, while the last line of the section text prints the unrounded
                    // sum.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 11.2.5.1.2(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {(obstruction.Width - 8) + bValue} in";
                    return true;
                }

            }
            else
            {
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    // Example: D = 700 mm and B = 50 mm give A = (700 − 200) + 50 = 550 mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 11.2.5.1.2(b) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm    \n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                        $"A ≥ {(obstruction.Width - 200) + bValue} mm";
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Maps B to a minimum distance A by banded lookup. Each band is open below and closed
        /// above, so B = 25 mm falls in the first SI band and B = 25.1 mm in the second. Any B
        /// outside the listed bands, including zero, negatives and NaN, fails every comparison and
        /// lands in the final else.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            double output;
            NFPAResult result = new NFPAResult
            {
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Enums.Unit.SI)
            {
                if (b > 0 && b <= 25)
                {
                    output = 450;
                }
                else if (b > 25 && b <= 75)
                {
                    output = 900;
                }
                else if (b > 75 && b <= 125)
                {
                    output = 1200;
                }
                else if (b > 125 && b <= 175)
                {
                    output = 1400;
                }
                else if (b > 175 && b <= 225)
                {
                    output = 1800;
                }
                else if (b > 225 && b <= 275)
                {
                    output = 2000;
                }
                else if (b > 275 && b <= 350)
                {
                    output = 2100;
                }
                else if (b > 350 && b <= 375)
                {
                    output = 2400;
                }
                else if (b > 375 && b <= 425)
                {
                    output = 2600;
                }
                else if (b > 425 && b <= 475)
                {
                    output = 2700;
                }
                else if (b > 475 && b <= 525)
                {
                    output = 2900;
                }
                else
                {
                    // This large but finite value is set together with PendentRequired, and it
                    // stays finite even when the imperial branch multiplies it by 12.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "Table 11.2.5.1.2(b)";
            }
            else
            {
                if (b > 0 && b <= 1)
                {
                    output = 1.5;
                }
                else if (b > 1 && b <= 3)
                {
                    output = 3;
                }
                else if (b > 3 && b <= 5)
                {
                    output = 4;
                }
                else if (b > 5 && b <= 7)
                {
                    output = 4.5;
                }
                else if (b > 7 && b <= 9)
                {
                    output = 6;
                }
                else if (b > 9 && b <= 11)
                {
                    output = 6.5;
                }
                else if (b > 11 && b <= 14)
                {
                    output = 7;
                }
                else if (b > 14 && b <= 15)
                {
                    output = 8;
                }
                else if (b > 15 && b <= 17)
                {
                    output = 8.5;
                }
                else if (b > 17 && b <= 19)
                {
                    output = 9;
                }
                else if (b > 19 && b <= 21)
                {
                    output = 9.5;
                }
                else
                {
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Scales the imperial table value by 12 into inches, the unit of B. For example, B
                // = 4 in falls in the 3–5 band, so A = 4 × 12 = 48 in.
                output *= 12;
                result.NFPA_Section = "Table 11.2.5.1.2(a)";
            }

            // A is written once here for every branch, including the PendentRequired case.
            result.A = output;
            return result;
        }
    }
}
