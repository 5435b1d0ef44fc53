/*
 * Decides what clearance a sidewall spray head needs from an obstruction next to its soffit. It
 * takes obstruction width D and distance B, and returns an NFPAResult holding the required
 * distance A, a RuleType and a section text that shows the working. NFPARule tries three steps in
 * a fixed order. Small obstructions are ignored, a middle width band uses the formula A ≥ (D −
 * offset) + B, and anything left falls to a table indexed by B. Every step branches on the shared
 * StandardData.Unit, so that unit must be set before the call.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    class StandardSpraySidewallAdjacent
    {
        /// <summary>
        /// 10.3.6.1.4
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();

            // Ignore is tested before the formula, so a width that passes both tests is reported
            // as CanIgnore and not as CanMitigate.
            if (CanIgnore(obstruction, out result))
                return result;
            // Code past the ignore test handles widths above 24 in or 600 mm. The formula accepts
            // widths only up to 30 in or 800 mm, and wider obstructions drop to the table.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;
            // Only B selects the table row. The obstruction is passed in but the table does not
            // read it.
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Calculates out the compliant distance
        /// based on sect. 11.3.6.1.4
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            if (StandardData.Unit == Unit.English)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // Example: D = 28 in and B = 3 in give A = (28 − 8) + 3 = 23 in. A is rounded
                    // to two decimals, but the text on the next lines prints the unrounded sum.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 10.3.6.1.4(b) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {bValue} in" +
                        $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in" +
                        $"\nA ≥ {obstruction.Width - 8 + bValue} in";


                    return true;
                }
            }
            else
            {
                if ((obstruction.Width > 600 && obstruction.Width <= 800) ||
                    (obstruction.Width <= 600 && bValue < 450))
                {
                    // Example: D = 700 mm and B = 100 mm give A = (700 − 200) + 100 = 600 mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 10.3.6.1.4(b) and A≥ (D-200) + B" +
                         $"\nD = {obstruction.Width} mm" +
                         $"\nB = {bValue} mm" +
                         $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                         $"\nA ≥ {obstruction.Width - 200 + bValue} mm";

                    return true;
                }
            }
            // On false, result holds only the CanMitigate type with no A or text, and NFPARule
            // discards it.
            return false;
        }

        /// <summary>
        /// Checks to see if it can be ignore based
        /// on sect. 11.3.6.1.4
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, out NFPAResult result)
        {
            // A is 0 because an ignorable obstruction needs no clearance distance.
            result = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "Fig 10.3.6.1.4(c)",
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.English)
            {
                // In English units the criterion text is appended whether the test passes or not.
                // In metric it is appended only on success.
                result.NFPA_Section += $"\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }
            else
            {
                if (obstruction.Width <= 600)
                {
                    result.NFPA_Section += $"\nD ≤ 600 mm";
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// gets the Beam rule table result for 
        /// sect. 11.3.6.1.4 and sidewall spray
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
            };

            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // Each row is a half-open interval (lower, upper]. B of 0 or less matches no
                    // row, and neither does B above 350 mm. Both cases reach the PendentRequired
                    // branch.
                    if (b > 0 && b <= 25)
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
                        // A is set to a value far above every table row, and the type becomes
                        // PendentRequired, so A on its own cannot be read as a usable distance.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    result.NFPA_Section = $"Table 11.3.6.1.4(a)";
                    break;
                case Unit.English:
                    // The English rows follow the same (lower, upper] pattern up to 14, and B of 0
                    // or less again ends in PendentRequired.
                    if (b > 0 && b <= 1)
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
                    result.NFPA_Section = $"Table 11.3.6.1.4(b)";
                    // Multiplying by 12 puts the table value on the same inch scale as the formula
                    // result; for example, the 4.5 row becomes 54. It also runs on the
                    // PendentRequired value, which stays below double's maximum after the
                    // multiplication.
                    result.A *= 12;
                    break;
                // Any other Unit value returns a BeamRuleTable result with A and the section text
                // left at their defaults.
                default:
                    break;
            }

            return result;
        }
    }
}
