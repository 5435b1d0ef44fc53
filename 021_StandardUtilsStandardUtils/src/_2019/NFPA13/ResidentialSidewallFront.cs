/*
 * Works out a distance A between a residential sidewall sprinkler and an obstruction in front of
 * it. NFPARule returns A = 0 when CanIgnore finds both the obstruction's Width and Depth within 24
 * in (600 mm); otherwise it looks B up in a banded table. Both steps branch on the global
 * StandardData.Unit, and the returned NFPAResult's RuleType tells which path produced A.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class ResidentialSidewallFront
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // result is always assigned by CanIgnore; on false it is dropped and the table result
            // is returned in its place.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }
        #endregion

        #region Can Ignore
        /// <summary>
        /// Fig A.12.1.11.1.6
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <param name="result"></param>
        /// <returns></returns>
        static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // Built before the test so that the out parameter is set on both outcomes; A = 0 only
            // means something when the method returns true.
            result = new NFPAResult()
            {
                A = 0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "Fig A.12.1.11.1.6"
            };
            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
                // Both dimensions must be within the limit for the obstruction to be ignored.
                return (obstruction.Width <= 24 && obstruction.Depth <= 24);
            }
            result.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return (obstruction.Width <= 600 && obstruction.Depth <= 600);
        }
        #endregion

        #region Grab Beam Rule Result
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 12.1.11.1.3"
            };
            // Only the Metric and Imperial cases set A; for any other unit value A keeps its
            // default.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // Metric results are millimetres, unscaled; e.g. bValue = 60 mm falls in (50,
                    // 75] and gives 3300, where the extended coverage table in this document gives
                    // 3400 for the same band.
                    if (bValue >= 0 && bValue <= (25))
                    {
                        result.A = 2400;
                    }
                    else if (bValue > 25 && bValue <= (50))
                    {
                        result.A = 3000;
                    }
                    else if (bValue > 50 && bValue <= (75))
                    {
                        result.A = 3300;
                    }
                    else if (bValue > 75 && bValue <= (100))
                    {
                        result.A = 3700;
                    }
                    else if (bValue > 100 && bValue <= 150)
                    {
                        result.A = 4000;
                    }
                    else if (bValue > 150 && bValue <= 175)
                    {
                        result.A = 4300;
                    }
                    else if (bValue > 175 && bValue <= 225)
                    {
                        result.A = 4600;
                    }
                    else if (bValue > 225 && bValue <= 275)
                    {
                        result.A = 4900;
                    }
                    else if (bValue > 275 && bValue <= 350)
                    {
                        result.A = 5200;
                    }
                    else
                    {
                        // A bValue above 350 mm, or below 0, gets RuleType PendentRequired and
                        // this fixed large A, so callers should check RuleType before A.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Imperial:
                    // Imperial values are feet and every bound is inclusive on the right, so
                    // bValue = 4 gives 12 ft rather than 13.
                    if (bValue >= 0 && bValue <= ((1)))
                    {
                        result.A = 8;
                    }
                    else if (bValue > 1 && bValue <= ((2)))
                    {
                        result.A = 10;
                    }
                    else if (bValue > 2 && bValue <= ((3)))
                    {
                        result.A = 11;
                    }
                    else if (bValue > 3 && bValue <= ((4)))
                    {
                        result.A = 12;
                    }
                    else if (bValue > 4 && bValue <= ((6)))
                    {
                        result.A = 13;
                    }
                    else if (bValue > 6 && bValue <= ((7)))
                    {
                        result.A = 14;
                    }
                    else if (bValue > 7 && bValue <= ((9)))
                    {
                        result.A = 15;
                    }
                    else if (bValue > 9 && bValue <= ((11)))
                    {
                        result.A = 16;
                    }
                    else if (bValue > 11 && bValue <= ((14)))
                    {
                        result.A = 17;
                    }
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // Converts feet to inches for every imperial outcome; e.g. bValue = 5 in gives
                    // 13 ft, so A = 156.
                    result.A *= 12;
                    break;
            }
            return result;
        }
        #endregion
    }
}
