/*
 * Works out the required distance A between an extended coverage sidewall sprinkler and an
 * obstruction in front of it, given the obstruction and a distance b. NFPARule first asks
 * CanIgnore whether the obstruction's width and depth are both small enough to need no distance,
 * and returns that zero-distance result if so. Otherwise it looks b up in a banded table. Both
 * steps read the shared StandardData.Unit to choose inch or millimetre limits and text, so the
 * unit must be set before the call. Every result carries a RuleType and a section string that
 * spells out the values used.
 */
using PelnoFen.Enums;
namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class ExtendedCoverageSidewalFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {

            NFPAResult NFPA_Result;
            bool CanIgnore1;
            // CanIgnore always fills NFPA_Result, even when it returns false; in that case the
            // result is dropped and the table lookup decides instead.
            CanIgnore1 = CanIgnore(obstruction, b, out NFPA_Result);

            if (CanIgnore1) { return NFPA_Result; }

            return GrabBeamRuleResultForFrontSoffit(obstruction, b);
        }
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult nfpaResult)
        {
            nfpaResult = new NFPAResult()
            {
                RuleType = RuleType.CanIgnore,
                A = 0.0,
                NFPA_Section = "Fig A.8.9.5.1.6",
            };

            bool return_val = false;
            if (StandardData.Unit == Unit.English)
            {
               

                return_val = (obstruction.Width <= 24 && obstruction.Depth <= 24);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} in" +
                                            "\nObstruction height = " + $"{obstruction.Depth} in" +
                                            "\nSoffit width ≤ 24 in and Soffit Height ≤ 24 in");
            }
            else
            {
               

                // 609.6 mm equals 24 in, so the metric test gives the same answer as the inch test
                // for the same obstruction.
                return_val = (obstruction.Width <= 609.6 && obstruction.Depth <= 609.6);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} mm" +
                                            "\nObstruction height = " + $"{obstruction.Depth} mm" +
                                            "\nSoffit width ≤ 609.6 mm and Soffit Height ≤ 609.6 mm");
            }

            return return_val;

        }
        /// <summary>
        /// Looks b up in bands whose upper bounds are inclusive. With SI units, b = 60 falls in the
        /// band above 50.8 up to 76.2 and gives A = 3352.8 mm. Any b beyond the last band gives
        /// RuleType.PendentRequired instead of a usable distance.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            NFPAResult nfpaResult;
            // This method tests for SI first, so any unit other than SI takes the English branch.
            // CanIgnore does the opposite and treats anything other than English as metric.
            if (StandardData.Unit == Unit.SI)
            {
                nfpaResult = new NFPAResult()
                {
                    NFPA_Section = "Table 8.9.5.1.3",
                    RuleType = RuleType.BeamRuleTable
                };

                if (b > 0 && b <= 25.4)
                {
                    nfpaResult.A = 2438.4;
                }
                else if (b > 25.4 && b <= 50.8)
                {
                    nfpaResult.A = 3048;
                }
                else if (b > 50.8 && b <= 76.2)
                {
                    nfpaResult.A = 3352.8;
                }
                else if (b > 76.2 && b <= 101.6)
                {
                    nfpaResult.A = 3657.6;
                }
                else if (b > 101.6 && b <= 152.4)
                {
                    nfpaResult.A = 3962.4;
                }
                else if (b > 152.4 && b <= 177.8)
                {
                    nfpaResult.A = 4267.2;
                }
                else if (b > 177.8 && b <= 228.6)
                {
                    nfpaResult.A = 4572;
                }
                else if (b > 228.6 && b <= 279.4)
                {
                    nfpaResult.A = 4876.8;
                }
                else if (b > 279.4 && b <= 355.6)
                {
                    nfpaResult.A = 5181.6;
                }
                else
                {
                    nfpaResult.A = double.MaxValue;
                    nfpaResult.RuleType = RuleType.PendentRequired;

                }
            }
            else
            {
                nfpaResult = new NFPAResult()
                {
                    NFPA_Section = "Table 8.9.5.1.3",
                    RuleType = RuleType.BeamRuleTable
                };

                if (b >= 0 && b <= 1)
                {
                    nfpaResult.A = 8.0;
                }
                else if (b > 1 && b <= 2)
                {
                    nfpaResult.A = 10.0;
                }
                else if (b > 2 && b <= 3)
                {
                    nfpaResult.A = 11.0;
                }
                else if (b > 3 && b <= 4)
                {
                    nfpaResult.A = 12.0;
                }
                else if (b > 4 && b <= 6)
                {
                    nfpaResult.A = 13.0;
                }
                else if (b > 6 && b <= 7)
                {
                    nfpaResult.A = 14.0;
                }
                else if (b > 7 && b <= 9)
                {
                    nfpaResult.A = 15.0;
                }
                else if (b > 9 && b <= 11)
                {
                    nfpaResult.A = 16.0;
                }
                else if (b > 11 && b <= 14)
                {
                    nfpaResult.A = 17.0;
                }
                else
                {
                    nfpaResult.A = 1.382840872971012e+307;
                    nfpaResult.RuleType = RuleType.PendentRequired;

                }

                // English distances are listed in feet and turned into inches here, on every
                // branch including the out-of-range one. For example, b = 2.5 in gives 11.0 ft, so
                // A = 132 in.
                nfpaResult.A *= 12.0;

            }
            return nfpaResult;

        }
    }
}
