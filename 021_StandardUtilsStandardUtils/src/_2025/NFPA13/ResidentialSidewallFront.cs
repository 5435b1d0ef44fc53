/*
 * Rules on an obstruction in front of a residential sidewall sprinkler. CanIgnore accepts the
 * obstruction when both Width and Depth are within one limit; otherwise BeamRuleForFrontSoffit
 * turns B into a required distance. With no formula step, any obstruction that is not ignored gets
 * a table distance or PendentRequired. Both steps read the shared StandardData.Unit setting.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13 {
    internal class ResidentialSidewallFront
    {
        /// <summary>
        /// bValue only feeds the table; the ignore test uses the obstruction's dimensions alone.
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

            //Second fetch from table - 12.1.11.1.3(a)
            return BeamRuleForFrontSoffit(bValue);
        }



        /// <summary>
        /// Both dimensions must pass the inclusive limit; for example, a 500 × 650 mm obstruction
        /// fails on depth and goes to the table. Any unit other than Imperial uses the millimetre
        /// limits.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0.0,
                NFPA_Section = "12.1.11.1.6",
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                resutl.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
                return obstruction.Width <= 24 && obstruction.Depth <= 24;
            }
            resutl.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return obstruction.Width <= 600 && obstruction.Depth <= 600;
        }

        /// <summary>
        /// Bands exclude their lower edge, so B = 0 gives PendentRequired. The SI table ends at 350
        /// mm and the imperial one at 14 in.
        /// </summary>
        private static NFPAResult BeamRuleForFrontSoffit(double b)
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
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "Table 12.1.11.1.3(b)";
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
                else if (b >= 2 && b <= 3)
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
                    // This large finite value is set with PendentRequired and survives the ×12
                    // below without overflowing.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Imperial example: B = 3.5 in falls in the 3–4 band, giving A = 12 × 12 = 144 in.
                output *= 12;
                result.NFPA_Section = "12.1.11.1.3(a)";
            }

            result.A = output;
            return result;
        }


    }
}
