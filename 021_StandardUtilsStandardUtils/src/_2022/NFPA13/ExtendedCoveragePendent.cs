/*
 * Decides how far a pendent extended-coverage sprinkler must stand from an obstruction under 2022
 * NFPA 13. For wide beams and beam-and-decking, NFPARule goes straight to the beam rule table. For
 * other obstruction types it tries three steps in turn: ignore the obstruction if it is narrow
 * enough, then apply the (D − 8) + B or (D − 200) + B formula for a middle width band, then fall
 * back to the table. Every step reads StandardData.Unit to pick inches or millimetres. Each step
 * builds its own NFPAResult.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class ExtendedCoveragePendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();

            // These two types skip the width checks entirely, so even a narrow wide beam is sized
            // from the table.
            if (obstruction.Type == ObstructionType.WideBeam || obstruction.Type == ObstructionType.BeamAndDecking)
            {
                return GrabBeamRuleResult(bValue);
            }
            else
            {
                // The ignore check must run first; the formula check has its own lower width
                // bound, so the order only decides which reference text is returned.
                if (CanIgnore(obstruction, bValue, out result))
                {
                    return result;
                }

                if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                {
                    return result;
                }
                return GrabBeamRuleResult(bValue);
            }

        }
        /// <summary>
        /// Sets A = 0 and the ignore reference on the result before testing. The bool alone tells
        /// the caller whether to use it. B is not part of the test; only the obstruction width is
        /// compared.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                NFPA_Section = "Fig 11.2.5.1.2(c)",
                A = 0,
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.US_Customary)
            {
                result.NFPA_Section += "\nD ≤ 24 in";
                // The limit is inclusive, so a width of exactly 24 in is ignored.
                return obstruction.Width <= 24;
            }
            result.NFPA_Section += "\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }
        /// <summary>
        /// Applies only when the width lies in the band just above the ignore limit. Below or above
        /// that band it returns false, and the caller moves on to the table.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {

            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            if (StandardData.Unit == Unit.US_Customary)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // A is rounded to two places. For example, D = 28 in and B = 4 in give A = 28
                    // − 8 + 4 = 24 in.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    // Builds a readable derivation that shows the inputs and the formula. Its last
                    // line prints the unrounded sum.
                    result.NFPA_Section = $"Fig 11.2.5.1.2(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    // The same formula with a 200 mm offset. For example, D = 700 mm and B = 100
                    // mm give A = 600 mm.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section = $"Fig 11.2.5.1.2(b) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// Looks up A from B in the extended-coverage pendent tables. Band edges are exclusive at
        /// the bottom and inclusive at the top.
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
                // above 525 mm falls through to PendentRequired.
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
                else if (b > 475 && b <= 525)
                {
                    result.A = 2900;
                }
                else
                {
                    // RuleType, not this A, marks the case where no table distance applies.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "Table 11.2.5.1.2(b)";
            }
            else
            {
                if (b > 0 && b <= 1)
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
                else if (b > 19 && b <= 21)
                {
                    result.A = 9.5;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Runs for every inch band, including the out-of-range one, and converts the
                // table's feet to inches. For example, B = 4 in lands in the 3–5 band, so A = 4 ×
                // 12 = 48 in.
                result.A *= 12.0;
                result.NFPA_Section = "Table 11.2.5.1.2(a)";
            }
            return result;
        }
    }
}
