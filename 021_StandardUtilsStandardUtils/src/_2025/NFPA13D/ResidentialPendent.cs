/*
 * Decides what clearance a residential pendent head needs from an obstruction, using width D and
 * distance B. Beams and wall-mounted items go straight to a B-indexed distance table. Any other
 * obstruction is ignored at 24 in or 600 mm wide or less, gets the formula A ≥ (D − offset) + B up
 * to 30 in or 750 mm, and otherwise also uses the table. The shared StandardData.Unit picks inch
 * or millimetre limits in each step.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13D
{
    public class ResidentialPendent
    {
        /// <summary>
        /// 8.2.5.3.2
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();

            // Beams and wall-mounted items skip the ignore and formula steps, so they get a table
            // result whatever their width.
            if (obstruction.Type == ObstructionType.Beam || obstruction.Type == ObstructionType.WallMountedItem)
                return GrabBeamRuleResult(bValue);

            if (CanIgnore(obstruction, bValue, out result))
                return result;
            if (CanMitigate(obstruction, bValue, out result))
                return result;
            return GrabBeamRuleResult(bValue);
        }

        private static NFPAResult GrabBeamRuleResult(double b)
        {
            // The section text is fixed at construction and is kept even when B falls outside
            // every row.
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 8.2.5.3.2",
            };

            if (StandardData.Unit == Unit.Metric)
            {
                // Unlike the sidewall tables, the first row starts at b >= 0, so B = 0 gets 450
                // mm. The metric table runs to 475 mm over ten rows. Negative B, or B above 475
                // mm, gives PendentRequired.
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
                    result.A = 1350;
                }
                else if (b > 175 && b <= 225)
                {
                    result.A = 1800;
                }
                else if (b > 225 && b <= 275)
                {
                    result.A = 1950;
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
            else
            {
                // The English rows reach 19. B = 0 takes the 1.5 row, and B = 19 takes the 9 row.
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
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // The 12 factor puts the row on the inch scale used by the formula; for example, 9
                // becomes 108.
                result.A *= 12;
            }

            return result;
        }

        /// <summary>
        /// Calculates out the compliant distance
        /// based on sect. 8.2.5.3.3
        /// </summary>
        private static bool CanMitigate(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            if (StandardData.Unit == Unit.Metric)
            {
                // A and the text are filled in before the width test, so on a false return result
                // still holds a formula answer, which NFPARule discards.
                result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {bValue} mm\n" +
                    $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n" +
                    $"A ≥ {obstruction.Width - 200 + bValue} mm";
                // Only an upper bound is tested here. Through NFPARule the width is already above
                // 600 mm, so the band actually used is (600, 750]. Example: D = 650 mm and B = 50
                // mm give A = 500 mm.
                return obstruction.Width <= 750;
            }
            else
            {
                result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-8) + B\n" +
                    $"D = {obstruction.Width} in\n" +
                    $"B = {bValue} in\n" +
                    $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                    $"A ≥ {obstruction.Width - 8 + bValue} in";
                // Example: D = 28 in and B = 2 in give A = 22 in, and the method returns true
                // because 28 ≤ 30.
                return obstruction.Width <= 30;
            }
        }

        /// <summary>
        /// Checks to see if it can be ignore based
        /// on sect. 8.2.5.3.3
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "Fig 8.2.5.3.3(c)",
                RuleType = RuleType.CanIgnore
            };

            // The criterion text is appended before the comparison, so it appears whether the
            // obstruction is ignored or not.
            if (StandardData.Unit == Unit.English)
            {
                result.NFPA_Section += "\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }
            result.NFPA_Section += "\nD ≤ 600 mm";
            return obstruction.Width <= 600;

        }
    }
}
