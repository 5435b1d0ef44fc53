/*
 * Decides the clearance rule for a residential sidewall sprinkler facing a front obstruction under
 * the 2025 NFPA 13D rules. NFPARule tries, in order, ignoring an obstruction small in both width
 * and depth, then the (D − 8) + B or (D − 200) + B formula, then the front soffit beam table.
 * StandardData.Unit picks inches or millimetres in every helper. The first helper that accepts
 * supplies the result.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils.StandardUtils._2025.NFPA13D
{
    internal class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // The order matters. Mitigation accepts every width up to the same inch limit, so it
            // must only see obstructions whose depth made them fail this check.
            if (CanIgnore(obstruction, out result))
            {
                return result;
            }

            if (CanMitigate(obstruction, bValue, out result))
            {
                return result;
            }

            // Deep beams and obstructions wider than the formula limit end up here. Only B affects
            // the lookup.
            return BeamRuleForFrontSoffit(bValue);
        }
        private static NFPAResult BeamRuleForFrontSoffit(double b)
        {
            // The section is fixed at creation, so the table result, PendentRequired included,
            // always cites this table whatever the unit.
            NFPAResult result = new NFPAResult()
            {
                NFPA_Section = "Table 8.2.5.4.2(a)",
                RuleType = RuleType.BeamRuleTable
            };

            if (StandardData.Unit == Unit.Metric)
            {
                // For example, B = 120 mm lands in the 100–150 band and gives A = 3900 mm. A B
                // above 350 mm becomes PendentRequired.
                if (b > 0 && b <= 25)
                {
                    result.A = 2400;
                }
                else if (b > 25 && b <= 50)
                {
                    result.A = 3000;
                }
                else if (b > 50 && b <= 75)
                {
                    result.A = 3300;
                }
                else if (b > 75 && b <= 100)
                {
                    result.A = 3600;
                }
                else if (b > 100 && b <= 150)
                {
                    result.A = 3900;

                }
                else if (b > 150 && b <= 175)
                {
                    result.A = 4200;
                }
                else if (b > 175 && b <= 225)
                {
                    result.A = 4500;
                }
                else if (b > 225 && b <= 275)
                {
                    result.A = 4800;
                }
                else if (b > 275 && b <= 350)
                {
                    result.A = 5100;
                }
                else
                {
                    // RuleType, not A, marks that no table distance applies.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                if (b > 0 && b <= 1.0)
                {
                    result.A = 8;
                }
                else if (b > 1 && b <= 2.0)
                {
                    result.A = 10;
                }
                else if (b >= 2 && b <= 3)
                {
                    result.A = 11;
                }
                else if (b > 3.0 && b <= 4.0)
                {
                    result.A = 12;
                }
                else if (b > 4 && b <= 6.0)
                {
                    result.A = 13;
                }
                else if (b > 6 && b <= 7.0)
                {
                    result.A = 14;
                }
                else if (b > 7 && b <= 9)
                {
                    result.A = 15;
                }
                else if (b > 9 && b <= 11.0)
                {
                    result.A = 16;
                }
                else if (b > 11 && b <= 14)
                {
                    result.A = 17;
                }

                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Applies to every inch branch and converts feet to inches. For example, B = 3 in
                // lands in the 2–3 band, so A = 11 × 12 = 132 in.
                result.A *= 12.0;
            }
            return result;
        }
        /// <summary>
        /// Both width and depth must be within the inclusive limit. Any unit other than
        /// US_Customary uses the millimetre limits.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "8.2.5.4.2(c)"
            };
            if (StandardData.Unit == Unit.US_Customary)
            {
                resutl.NFPA_Section += "\nD ≤ 30 in and obstruction depth ≤ 30 in";
                return obstruction.Width <= 30 && obstruction.Depth <= 30;
            }
            resutl.NFPA_Section += "\nD ≤ 760 mm and obstruction depth ≤ 760 mm";
            return obstruction.Width <= 760 && obstruction.Depth <= 760;
        }

        /// <summary>
        /// Returns false for deep beams and for widths above the limit. It also returns false when
        /// the unit is neither Metric nor US_Customary, which sends those cases to the table.
        /// </summary>
        private static bool CanMitigate(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            // A deep beam is never sized by the formula, even when its width would qualify.
            if (obstruction.Type == ObstructionType.DeepBeam)
            {
                return false;
            }

            if (StandardData.Unit == Unit.Metric)
            {
                if (obstruction.Width <= 750)
                {
                    // A is rounded to two places. For example, D = 700 mm and B = 80 mm give A =
                    // 700 − 200 + 80 = 580 mm.
                    result.A = Math.Round(obstruction.Width - 200 + b, 2);
                    result.NFPA_Section = $"Fig 8.2.5.4.2(d) and A ≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {b} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + b} mm";
                    return true;
                }

            }
            else if (StandardData.Unit == Unit.US_Customary)
            {
                if(obstruction.Width <= 30)
                {
                    // For example, D = 28 in and B = 3 in give A = 28 − 8 + 3 = 23 in.
                    result.A = Math.Round(obstruction.Width - 8 + b, 2);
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
