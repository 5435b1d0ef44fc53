/*
 * Decides what clearance a residential pendent head needs from an obstruction, from its width D
 * and distance B. A Beam goes straight to a B-indexed table. Other obstructions are ignored at 24
 * in or 600 mm wide or less. In the band above that, up to 30 in or 750 mm, they use the formula A
 * ≥ (D − offset) + B, and anything wider falls back to the table. Each step reads the shared
 * StandardData.Unit.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13R
{
    class ResidentialPendent
    {
        /// <summary>
        /// 6.4.6.3.6.1
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();

            // Only Beam bypasses the width checks here. Every other type, including wall-mounted
            // items, goes through ignore and formula first.
            if (obstruction.Type == ObstructionType.Beam)//Joist
            {
                return GrabBeamRuleResult(bValue);
            }

            if (CanIgnore(obstruction, bValue, out result))
                return result;
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;

            return GrabBeamRuleResult(bValue);
        }

        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            // A is 0 and the type is CanIgnore. The criterion text is appended in both units
            // before the comparison.
            result = new NFPAResult()
            {
                NFPA_Section = "Fig 6.4.6.3.6.3(c)",
                A = 0,
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.English)
            {
                result.NFPA_Section += $"\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }
            result.NFPA_Section += $"\nD ≤ 600 mm";
            return obstruction.Width <= 600;


        }

        /// <summary>
        /// Calculates out the compliant distance
        /// based on sect. 6.4.6.3.6.3
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult
            {
                RuleType = RuleType.CanMitigate,
            };

            if (StandardData.Unit == Unit.English)
            {
                // Both bounds are written out, so this check agrees with CanIgnore even when
                // called on its own. Example: D = 26 in and B = 2 in give A = 18 + 2 = 20 in.
                if (obstruction.Width <= 30 && obstruction.Width > 24)
                {
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.6.3(a)  and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }
            }
            else
            {
                if (obstruction.Width <= 750 && obstruction.Width > 600)
                {
                    // Example: D = 700 mm and B = 50 mm give A = 500 + 50 = 550 mm. Widths of 600
                    // mm or less are rejected here and left to CanIgnore.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.6.3(a) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + bValue} mm";


                    return true;
                }
            }
            // Widths above 30 in or 750 mm return false, and NFPARule then uses the table.
            return false;
        }

        /// <summary>
        /// gets the Beam rule table result for sect. 6.4.6.3.6.2
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult result = new NFPAResult
            {
                NFPA_Section = "Table 6.4.6.3.6.2",
                RuleType = RuleType.BeamRuleTable
            };

            if (StandardData.Unit == Unit.English)
            {
                // The English rows run from 0 inclusive up to 19. Negative B or B above 19 reaches
                // PendentRequired.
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
                else if (b > 14 && b <= 15)
                    result.A = 8;
                else if (b > 15 && b <= 17)
                    result.A = 8.5;
                else if (b > 17 && b <= 19)
                    result.A = 9;
                else
                {
                    // The type and A are set independently here, so the order of these two
                    // assignments does not change the result.
                    result.RuleType = RuleType.PendentRequired;

                    result.A = 1.382840872971012e+307;
                }
                // The factor of 12 runs on every English branch; for example, the 19 row gives
                // 108, and the PendentRequired value stays finite.
                result.A *= 12;
            }
            else
            {

                // The metric rows extend to 475 mm. Anything above that, or a negative B, gives
                // PendentRequired.
                if (b >= 0 && b <= 25)
                {
                    // B = 0 falls in this first row because the lower bound is inclusive.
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
                else if (b > 350 && b <= 375)
                {
                    result.A = 2400;
                }
                else if (b > 375 && b <= 425)
                {
                    result.A = 2600;
                }
                else if (b > 425 && b <= 475)
                {
                    result.A = 2700;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }

            return result;
        }
    }
}
