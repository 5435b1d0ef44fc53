/*
 * Decides the clearance rule for an extended-coverage sidewall sprinkler facing an obstruction in
 * front of it under 2022 NFPA 13. NFPARule first checks whether the obstruction is small enough in
 * both width and depth to ignore. If it is not, NFPARule returns the front soffit beam table
 * result. There is no formula step. Both helpers read StandardData.Unit to choose inches or
 * millimetres.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    public class ExtendedCoverageSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // An obstruction too large to ignore always goes to the table. The obstruction itself
            // does not affect the table lookup, only B does.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }

            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }
        /// <summary>
        /// Both width and depth must be within the inclusive limit, so an obstruction 20 in wide
        /// but 30 in deep is not ignored.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "11.3.6.1.6",
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.Metric)
            {
                resutl.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
                return obstruction.Width <= 600 && obstruction.Depth <= 600;
            }
            resutl.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
            return obstruction.Width <= 24 && obstruction.Depth <= 24;
        }

        /// <summary>
        /// Front soffit distances are much larger than the adjacent ones. Bands are open at the
        /// bottom and closed at the top.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {

            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Unit.Metric)
            {
                // For example, B = 60 mm lands in the 50–75 band and gives A = 3400 mm. A B above
                // 350 mm becomes PendentRequired.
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
                    result.A = 3400;
                }
                else if (b > 75 && b <= 100)
                {
                    result.A = 3700;
                }
                else if (b > 100 && b <= 150)
                {
                    result.A = 4000;

                }
                else if (b > 150 && b <= 175)
                {
                    result.A = 4300;
                }
                else if (b > 175 && b <= 225)
                {
                    result.A = 4600;
                }
                else if (b > 225 && b <= 275)
                {
                    result.A = 4900;
                }
                else if (b > 275 && b <= 350)
                {
                    result.A = 5200;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.NFPA_Section = "11.3.6.1.3(b)";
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
                else if (b > 2 && b <= 3)
                {
                    result.A = 11;
                }
                else if (b > 3 && b <= 4.0)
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
                    // RuleType, not A, flags that no table distance applies.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Runs for every inch branch and converts feet to inches. For example, B = 5 in
                // lands in the 4–6 band, so A = 13 × 12 = 156 in.
                result.A *= 12.0;
                result.NFPA_Section = "11.3.6.1.3(a)";
            }
            return result;
        }
    }
}
