/*
 * Rules on an obstruction near a residential pendent sprinkler and returns an NFPAResult saying
 * whether it can be ignored, mitigated by the distance formula, or needs a table distance.
 * NFPARule sends cable trays straight to the table. Other obstructions go through CanIgnore, then
 * CanMitigate, then GrabBeamRuleResult, and the first success is returned. All three helpers
 * branch on the shared StandardData.Unit setting.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    internal class ResidentaiPendent
    {
        /// <summary>
        /// This sequence is what keeps small obstructions as CanIgnore: CanMitigate has only an
        /// upper width bound, so it would also accept them.
        /// </summary>
        public static NFPAResult NFPARule(
            IObstruction obstruction,
            double bValue)
        {
            // Cable trays bypass the size checks and always get the table result for B.
            if (obstruction.Type == Enums.ObstructionType.CABLE_TRAY ||
                obstruction.Type == Enums.ObstructionType.CABLE_TRAY_VERTICAL)
            {
                return GrabBeamRuleResult(bValue);
            }

            //First try to Ignore
            if (CanIgnore(obstruction, bValue, out NFPAResult result))
            {
                return result;
            }

            //Second Try go formular - 12.1.10.1.2(b)
            if (CanMitigate(
                obstruction,
                bValue,
                out result))
            {
                return result;
            }

            //Third fetch from table - 12.1.10.1.2(a)
            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// The first band here includes zero, so B = 0 yields 450 mm, or 1.5 × 12 = 18 in, instead
        /// of PendentRequired. B above 475 mm or 19 in, a negative B, or NaN reaches the final
        /// else.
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
                if (b >= 0 && b <= 25)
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
                else
                {
                    // This large finite value is set with PendentRequired and stays finite after
                    // the ×12 in the imperial branch.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "12.1.10.1.2(b)";
            }
            else
            {
                if (b >= 0 && b <= 1)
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
                else
                {
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Scales imperial values by 12 into inches. For example, B = 8 in gives 6 × 12 =
                // 72 in.
                output *= 12;
                result.NFPA_Section = "12.1.10.1.2(a)";
            }


            result.A = output;
            return result;
        }

        /// <summary>
        /// Computes A and the section text first and only then decides, so result is filled even
        /// when the method returns false; NFPARule discards it in that case. There is no lower
        /// width bound: widths up to the ignore limit never get here because CanIgnore runs first.
        /// </summary>
        private static bool CanMitigate(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };
            if (StandardData.Unit == Enums.Unit.SI)
            {
                // Example: D = 720 mm and B = 60 mm give A = 520 + 60 = 580 mm. D = 800 mm also
                // produces a value here, but the method returns false.
                result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                result.NFPA_Section = $"Fig 12.1.10.1.2(b) and A≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {bValue} mm\n" +
                    $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n" +
                    $"A ≥ {(obstruction.Width - 200) + bValue} mm";
                return obstruction.Width <= 750;
            }
            else
            {
                // Imperial counterpart: D = 28 in and B = 2 in give A = 20 + 2 = 22 in, which is
                // accepted because 28 ≤ 30.
                result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                result.NFPA_Section = $"Fig 12.1.10.1.2(b) and A≥ (D-8) + B\n" +
                    $"D = {obstruction.Width} in\n" +
                    $"B = {bValue} in\n" +
                    $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                    $"A ≥ {(obstruction.Width - 8) + bValue} in";
                return obstruction.Width <= 30;
            }
        }

        /// <summary>
        /// Fills resutl up front and appends the applied limit. The check is inclusive and on Width
        /// only, and any unit other than Imperial uses the millimetre limit.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult resutl)
        {

            resutl = new NFPAResult()
            {
                NFPA_Section = "Fig 12.1.10.1.2(c)",
                A = 0.0,
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                resutl.NFPA_Section += "\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }
            resutl.NFPA_Section += "\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }
    }
}
