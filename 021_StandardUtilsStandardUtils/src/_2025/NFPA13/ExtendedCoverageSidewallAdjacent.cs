/*
 * Rules on an obstruction beside an extended-coverage sidewall sprinkler by trying three checks in
 * order and returning the first NFPAResult that applies. The order is CanIgnore, then the (D −
 * offset) + B formula in CanMitigate, then the lookup in GrabBeamRuleResultForAdjSoffit. Every
 * check branches on the shared StandardData.Unit setting and treats the obstruction's Width as D.
 * Cable trays get no separate path here.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    internal class ExtendedCoverageSidewallAdjacent
    {
        /// <summary>
        /// Order matters here. CanMitigate accepts any width up to its upper limit, including
        /// widths that CanIgnore already passes. If it ran first, a 500 mm obstruction would turn
        /// from CanIgnore (A = 0) into CanMitigate with A = 300 + B.
        /// </summary>
        public static NFPAResult NFPARule(
            IObstruction obstruction,
            double bValue)
        {
            //First try to Ignore
            if (CanIgnore(obstruction, bValue, out NFPAResult result))
            {
                return result;
            }

            //Second Try go formular - 11.3.6.1.4(b)
            if (CanMitigate(
                obstruction,
                bValue,
                out result))
            {
                return result;
            }

            //Third fetch from table - 11.3.6.1.4(a)
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }

        //A ≥ (D-200) + B - 11.3.6.1.4(b)
        private static bool CanMitigate(
            IObstruction obstruction,
            double b,
            out NFPAResult result)
        {
            // result is always replaced here; when this method returns false, NFPARule ignores it
            // and returns the table lookup instead.
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };
            // Only an upper width bound is checked; widths up to 600 mm were already ignored, so
            // those between 600 and 750 mm are the ones that get here. Example: D = 650 mm and B =
            // 100 mm give A = 450 + 100 = 550 mm.
            if (StandardData.Unit == Enums.Unit.SI && obstruction.Width <= 750)
            {
                result.A = Math.Round((obstruction.Width - 200) + b, 2);
                result.NFPA_Section = $"Fig 11.3.6.1.4(b) and A ≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {b} mm\n" +
                    $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                    $"A ≥ {(obstruction.Width - 200) + b} mm";
                return true;
            }
            else if (StandardData.Unit == Enums.Unit.Imperial && obstruction.Width <= 30)
            {
                result.A = Math.Round((obstruction.Width - 8) + b, 2);
                result.NFPA_Section = $"Fig 11.3.6.1.4(b) and A ≥ (D-8) + B\n" +
                    $"D = {obstruction.Width} in\n" +
                    $"B = {b} in\n" +
                    $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                    $"A ≥ {(obstruction.Width - 8) + b} in";
                return true;
            }
            return false;
        }

        /// <summary>
        /// Banded lookup from B to A in which each band excludes its lower edge, so B = 0 falls
        /// through to PendentRequired. The SI table stops at 350 mm and the imperial one at 14 in;
        /// any larger B requires a pendent.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(
            IObstruction obstruction,
            double b)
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
                else
                {
                    // This large finite value is set alongside PendentRequired, and the imperial
                    // ×12 below keeps it finite.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "11.3.6.1.4(b)";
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
                else
                {
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Scales the imperial value by 12 into inches. For example, B = 10 in lands in the
                // 9–11 band, giving 6.5 × 12 = 78 in.
                output *= 12;
                result.NFPA_Section = "11.3.6.1.4(a)";
            }

            result.A = output;
            return result;
        }

        /// <summary>
        /// Always fills resutl before the test and appends the limit that was applied. The limit is
        /// inclusive, and any unit other than SI uses the 24 in rule.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0.0,
                NFPA_Section = "11.3.6.1.4(c)",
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
    }
}
