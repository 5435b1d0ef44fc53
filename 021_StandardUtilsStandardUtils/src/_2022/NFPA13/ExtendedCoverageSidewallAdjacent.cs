/*
 * Decides the clearance rule for an extended-coverage sidewall sprinkler next to an adjacent
 * soffit under 2022 NFPA 13. NFPARule tries, in order, ignoring a narrow obstruction, then the (D
 * − 8) + B or (D − 200) + B mitigation formula, then the soffit beam table. Each helper reads
 * StandardData.Unit and builds its own NFPAResult. The first helper that accepts the obstruction
 * supplies the result.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    public class ExtendedCoverageSidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // The order matters. The mitigation check has no lower width bound, so if it ran first
            // it would also catch the widths this check ignores.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }

            if (CanMitigate(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);

        }

        /// <summary>
        /// Tests only the obstruction width against the inclusive limit. Any unit other than Metric
        /// takes the inch limit.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "11.3.6.1.4(c)",
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.Metric)
            {
                resutl.NFPA_Section += "\nD ≤ 600 mm";
                return obstruction.Width <= 600;
            }
            resutl.NFPA_Section += "\nD ≤ 24 in ";
            return obstruction.Width <= 24;
        }

        /// <summary>
        /// Accepts any width up to the upper limit. Reaching it through NFPARule means the width is
        /// already above the ignore limit. If the unit is neither Metric nor US_Customary, it
        /// returns false.
        /// </summary>
        private static bool CanMitigate(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };
            if (StandardData.Unit == Unit.Metric)
            {
                if (obstruction.Width <= 750)
                {
                    // A is rounded to two places. For example, D = 700 mm and B = 50 mm give A =
                    // 700 − 200 + 50 = 550 mm.
                    result.A = Math.Round(obstruction.Width - 200 + b, 2);

                    result.NFPA_Section = $"Fig 11.3.6.1.4(b) and A ≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {b} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + b} mm";

                    return true;
                }
            }
            else if (StandardData.Unit == Unit.US_Customary)
            {
                if (obstruction.Width <= 30)
                {
                    // For example, D = 27 in and B = 2 in give A = 27 − 8 + 2 = 21 in.
                    result.A = Math.Round(obstruction.Width - 8 + b, 2);
                    result.NFPA_Section = $"Fig 11.3.6.1.4(b) and A ≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {b} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                        $"A ≥ {obstruction.Width - 8 + b} in";
                    return true;
                }
            }
            return false;
        }


        /// <summary>
        /// Gives the soffit beam table distance for B. The table is shorter than the pendent one:
        /// it ends at 350 mm or 14 in, and anything larger becomes PendentRequired. The obstruction
        /// parameter is not read.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {

            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Unit.Metric)
            {
                // For example, B = 200 mm lands in the 175–225 band and gives A = 1800 mm.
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
                    // RuleType marks this as having no table distance.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "11.3.6.1.4(b)";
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
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Converts the table's feet to inches for every branch. For example, B = 8 in
                // lands in the 7–9 band, so A = 6 × 12 = 72 in.
                result.A *= 12.0;
                result.NFPA_Section = "11.3.6.1.4(a)";
            }

            return result;
        }
    }
}
