/*
 * Rules on an obstruction beside a residential sidewall sprinkler in three ordered steps. First
 * comes CanIgnore by width, then the (D − offset) + B formula in CanMitigate, then the table in
 * BeamRuleForAdjacentSoffit. NFPARule returns the first NFPAResult that applies, with no special
 * path for cable trays. Each step branches on the shared StandardData.Unit setting and reads the
 * obstruction's Width as D.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    internal class ResidentialSidewallAdjacent
    {
        /// <summary>
        /// CanIgnore must stay first. CanMitigate checks only an upper width bound, so a 400 mm
        /// obstruction would otherwise get A = 200 + B instead of being ignored.
        /// </summary>
        public static NFPAResult NFPARule(
            IObstruction obstruction,
            double bValue)
        {
            //First try to Ignore
            if (CanIgnore(obstruction, out NFPAResult result))
            {
                return result;
            }

            //Second Try go formular - 12.1.11.1.4(b)
            if (CanMitigate(
                obstruction,
                bValue,
                out result))
            {
                return result;
            }

            //Third fetch from table - 12.1.11.1.4(a)
            return BeamRuleForAdjacentSoffit(bValue);
        }

        /// <summary>
        /// Takes no B value: the test is Width alone against an inclusive limit, and any unit other
        /// than SI uses the inch limit.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0.0,
                NFPA_Section = "12.1.11.1.4(c)",
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Enums.Unit.SI)
            {
                resutl.NFPA_Section += "\nD ≤ 600 mm";
                return obstruction.Width <= 600;
            }
            resutl.NFPA_Section += "\nD ≤ 24 in";
            return obstruction.Width <= 24;
        }

        //A ≥ (D-200) + B - 12.1.11.1.4(b)
        private static bool CanMitigate(
            IObstruction obstruction,
            double b,
            out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };
            // Example: D = 700 mm and B = 40 mm give A = 500 + 40 = 540 mm, rounded to two places;
            // the last text line shows the unrounded sum. A unit that matches neither branch
            // returns false.
            if (StandardData.Unit == Enums.Unit.SI && obstruction.Width <= 750)
            {
                result.A = Math.Round((obstruction.Width - 200) + b, 2);
                result.NFPA_Section = $"Fig 12.1.11.1.4(b) and A ≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {b} mm\n" +
                    $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                    $"A ≥ {(obstruction.Width - 200) + b} mm";
                return true;
            }
            else if (StandardData.Unit == Enums.Unit.Imperial && obstruction.Width <= 30)
            {
                result.A = Math.Round((obstruction.Width - 8) + b, 2);
                result.NFPA_Section = $"Fig 12.1.11.1.4(b) and A ≥ (D-8) + B\n" +
                    $"D = {obstruction.Width} in\n" +
                    $"B = {b} in\n" +
                    $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                    $"A ≥ {(obstruction.Width - 8) + b} in";
                return true;
            }
            return false;
        }

        /// <summary>
        /// Checks Imperial first, so any unit other than Imperial takes the SI table. The first
        /// band includes B = 0. B above 14 in or 350 mm, negatives and NaN end as PendentRequired.
        /// </summary>
        private static NFPAResult BeamRuleForAdjacentSoffit(double b)
        {
            double output;
            NFPAResult result = new NFPAResult
            {
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Enums.Unit.Imperial)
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
                else
                {
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Scales imperial values by 12 into inches. For example, B = 12 in falls in the
                // 11–14 band, so A = 7 × 12 = 84 in.
                output *= 12;
                result.NFPA_Section = "12.1.11.1.4(a)";
            }
            else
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
                else
                {
                    // This large finite value is set with PendentRequired, and the SI branch uses
                    // it unscaled.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "Table 12.1.11.1.4(b)";
            }

            result.A = output;
            return result;
        }
    }
}
