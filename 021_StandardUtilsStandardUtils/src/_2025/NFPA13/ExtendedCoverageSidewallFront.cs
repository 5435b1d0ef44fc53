/*
 * Rules on an obstruction in front of an extended-coverage sidewall sprinkler in two steps.
 * CanIgnore tests both Width and Depth against one limit, and if that fails, the B value is looked
 * up in GrabBeamRuleResultForFrontSoffit. With no formula step, an obstruction that cannot be
 * ignored always gets a table distance or PendentRequired. Both steps read the shared
 * StandardData.Unit setting to pick SI or imperial limits.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13 {
    internal class ExtendedCoverageSidewallFront {
        /// <summary>
        /// bValue is used only by the table lookup; the ignore decision rests on the obstruction's
        /// size alone.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            //First try to Ignore
            if (CanIgnore(obstruction, bValue, out NFPAResult result))
            {
                return result;
            }

            //Second fetch from table - 11.3.6.1.3(a)
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Banded lookup, open at the bottom of each band and closed at the top. The SI table stops
        /// at 350 mm and the imperial one at 14 in. Zero, negative, NaN or larger B values end as
        /// PendentRequired.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(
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
                    output = 2400;
                }
                else if (b > 25 && b <= 50)
                {
                    output = 3000;
                }
                else if (b > 50 && b <= 75)
                {
                    output = 3400;
                }
                else if (b > 75 && b <= 100)
                {
                    output = 3700;
                }
                else if (b > 100 && b <= 150)
                {
                    output = 4000;
                }
                else if (b > 150 && b <= 175)
                {
                    output = 4300;
                }
                else if (b > 175 && b <= 225)
                {
                    output = 4600;
                }
                else if (b > 225 && b <= 275)
                {
                    output = 4900;
                }
                else if (b > 275 && b <= 350)
                {
                    output = 5200;
                }
                else
                {
                    // This large finite value is set together with PendentRequired and stays
                    // finite after the imperial ×12.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "11.3.6.1.3(b)";
            }
            else
            {
                if (b > 0 && b <= 1)
                {
                    output = 8;
                }
                else if (b > 1 && b <= 2)
                {
                    output = 10;
                }
                else if (b > 2 && b <= 3)
                {
                    output = 11;
                }
                else if (b > 3 && b <= 4)
                {
                    output = 12;
                }
                else if (b > 4 && b <= 6)
                {
                    output = 13;
                }
                else if (b > 6 && b <= 7)
                {
                    output = 14;
                }
                else if (b > 7 && b <= 9)
                {
                    output = 15;
                }
                else if (b > 9 && b <= 11)
                {
                    output = 16;
                }
                else if (b > 11 && b <= 14)
                {
                    output = 17;
                }
                else
                {
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Imperial example: B = 5 in is in the 4–6 band, so A = 13 × 12 = 156 in.
                output *= 12;
                result.NFPA_Section = "11.3.6.1.3(a)";
            }

            result.A = output;
            return result;
        }

        /// <summary>
        /// Both Width and Depth must be within the inclusive limit; for example, a 20 × 30 in
        /// obstruction fails on depth and goes to the table. Any unit other than SI uses the inch
        /// limits.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0.0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "11.3.6.1.6",
            };
            if (StandardData.Unit == Enums.Unit.SI)
            {
                resutl.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
                return obstruction.Width <= 600 && obstruction.Depth <= 600;
            }
            resutl.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
            return obstruction.Width <= 24 && obstruction.Depth <= 24;
        }
    }
}
