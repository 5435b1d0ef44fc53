/*
 * Decides the clearance rule for a residential pendent sprinkler under 2022 NFPA 13. Wide beams
 * and beam-and-decking go straight to the beam table. Other obstruction types try the ignore check
 * first, then the (D − 8) + B or (D − 200) + B formula, then the table. StandardData.Unit picks
 * inches or millimetres in every helper. Each helper returns a fresh NFPAResult.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class ResidentaiPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // These types bypass the width checks, so their A always comes from the table.
            if (obstruction.Type == ObstructionType.WideBeam || obstruction.Type == ObstructionType.BeamAndDecking)
            {
                return GrabBeamRuleResult(bValue);
            }
            else
            {
                // The ignore check must precede the formula check. The formula check accepts every
                // width up to its upper limit, so run first it would also claim the narrow
                // obstructions meant to be ignored.
                if (CanIgnore(obstruction, bValue, out result))
                {
                    return result;
                }

                if (CanMitigate(obstruction, bValue, out result))
                {
                    return result;
                }
                return GrabBeamRuleResult(bValue);
            }
        }

        /// <summary>
        /// Unlike the extended-coverage tables, both unit tables here include B = 0 in their first
        /// band. Upper edges are inclusive.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable
            };

            if (StandardData.Unit == Unit.Metric)
            {
                // For example, B = 100 mm lands in the 75–125 band and gives A = 1200 mm. A B
                // above 475 mm becomes PendentRequired.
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
                    // RuleType flags this case; A here is not a table distance.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "12.1.10.1.2(b)";
            }
            else
            {
                if (b >= 0 && b <= 1)
                {
                    result.A = 1.5;
                }
                else if (b > 1 && b <= 3)
                {
                    result.A = 3;
                }
                else if (b > 3 && b <= 5)
                {
                    result.A = 4;
                }
                else if (b > 5 && b <= 7)
                {
                    result.A = 4.5;
                }
                else if (b > 7 && b <= 9)
                {
                    result.A = 6;
                }
                else if (b > 9 && b <= 11)
                {
                    result.A = 6.5;
                }
                else if (b > 11 && b <= 14)
                {
                    result.A = 7;
                }
                else if (b > 14 && b <= 15)
                {
                    result.A = 8;
                }
                else if (b > 15 && b <= 17)
                {
                    result.A = 8.5;
                }
                else if (b > 17 && b <= 19)
                {
                    result.A = 9;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Applies to every inch branch and converts feet to inches. For example, B = 8 in
                // lands in the 7–9 band, so A = 6 × 12 = 72 in.
                result.A *= 12.0;
                result.NFPA_Section = "12.1.10.1.2(a)";
            }
            return result;
        }

        /// <summary>
        /// Always fills A and the derivation text, then signals through the return value whether
        /// the width is within the inclusive upper limit. When it returns false, NFPARule discards
        /// this result and uses the table.
        /// </summary>
        private static bool CanMitigate(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };
            if (StandardData.Unit == Unit.Metric)
            {
                // A is rounded to two places. For example, D = 700 mm and B = 50 mm give A = 550
                // mm.
                result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                result.NFPA_Section = $"Fig 12.1.10.1.2(b) and A≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {bValue} mm\n" +
                    $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n" +
                    $"A ≥ {obstruction.Width - 200 + bValue} mm";
                return obstruction.Width <= 750;
            }
            else
            {
                // For example, D = 26 in and B = 2 in give A = 26 − 8 + 2 = 20 in.
                result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                result.NFPA_Section = $"Fig 12.1.10.1.2(b) and A≥ (D-8) + B\n" +
                    $"D = {obstruction.Width} in\n" +
                    $"B = {bValue} in\n" +
                    $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                    $"A ≥ {obstruction.Width - 8 + bValue} in";
                return obstruction.Width <= 30;
            }
        }


        /// <summary>
        /// Checks only the width, with an inclusive limit. Any unit other than US_Customary uses
        /// the millimetre limit.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {

            result = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "Fig 12.1.10.1.2(c)",
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.US_Customary)
            {
                result.NFPA_Section += "\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }

            result.NFPA_Section += "\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }
    }
}
