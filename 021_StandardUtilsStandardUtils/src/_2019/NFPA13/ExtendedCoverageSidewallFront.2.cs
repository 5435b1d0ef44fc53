/*
 * Works out a distance A between a sidewall sprinkler and an obstruction in front of it, from the
 * obstruction and a value B. NFPARule first calls CanIgnore, which passes only when both the
 * obstruction's Width and Depth are within 24 in (600 mm in metric), giving A = 0. Otherwise
 * GrabBeamRuleResultForFrontSoffit looks B up in a banded table. Both steps read the global
 * StandardData.Unit to pick limits and table columns. The returned NFPAResult carries A, a
 * RuleType naming the path that produced it, and NFPA_Section text for display.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class ExtendedCoverageSidewallFront
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // CanIgnore fills result on every call; it is returned only on true, and on false the
            // table result is built fresh and returned instead.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }
        #endregion

        #region Can Ignore
        /// <summary>
        /// Fig A.11.3.6.1.6
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <param name="reuslt"></param>
        /// <returns></returns>
        static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult reuslt)
        {
            // The result is built before the test so that the out parameter is assigned on both
            // outcomes; A = 0 and RuleType CanIgnore only mean something when the method returns
            // true.
            reuslt = new NFPAResult()
            {
                A = 0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "Fig A.11.3.6.1.6"
            };
            // Only Unit.Imperial takes the inch limits; every other unit value falls through to
            // the millimetre check.
            if(StandardData.Unit == Unit.Imperial)
            {
                reuslt.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
                // Both Width and Depth must be within the limit; a wide but shallow obstruction,
                // or the reverse, is not ignored.
                return (obstruction.Width <= 24 && obstruction.Depth <= 24);
            }
            reuslt.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return (obstruction.Width <= 600 && obstruction.Depth <= 600);
        }
        #endregion


        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult()
            {
                NFPA_Section = "Table 11.3.6.1.3",
                RuleType = RuleType.BeamRuleTable
            };
            // Metric results are in millimetres and are not scaled; e.g. B = 60 mm falls in (50,
            // 75] and gives A = 3400.
            if (StandardData.Unit == Unit.Metric)
            {
                // Each band is open on the left and closed on the right, so a B exactly on a
                // boundary such as 25 takes the lower band.
                if (bValue >= 0 && bValue <= 25)
                {
                    result.A = 2400;
                }
                else if (bValue > 25 && bValue <= 50)
                {
                    result.A = 3000;
                }
                else if (bValue > 50 && bValue <= 75)
                {
                    result.A = 3400;
                }
                else if (bValue > 75 && bValue <= 100)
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
                    // A B above 350 mm, or below 0, gets this fixed large A and RuleType
                    // PendentRequired, so callers should check RuleType before using A.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                // The imperial column holds feet and is used for any unit that is not Metric.
                if (bValue >= 0 && bValue <= 1)
                {
                    result.A = 8;
                }
                else if (bValue > 1 && bValue <= 2)
                {
                    result.A = 10;
                }
                else if (bValue > 2 && bValue <= 3)
                {
                    result.A = 11;
                }
                else if (bValue > 3 && bValue <= 4)
                {
                    result.A = 12;
                }
                else if (bValue > 4 && bValue <= 6)
                {
                    result.A = 13;
                }
                else if (bValue > 6 && bValue <= 7)
                {
                    result.A = 14;
                }
                else if (bValue > 7 && bValue <= 9)
                {
                    result.A = 15;
                }
                else if (bValue > 9 && bValue <= 11)
                {
                    result.A = 16;
                }
                else if (bValue > 11 && bValue <= 14)
                {
                    result.A = 17;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Converts feet to inches for every imperial outcome, the fallback included; e.g.
                // B = 2.5 in lands in (2, 3], giving 11 ft and A = 132. The fallback value times
                // 12 is still below double's maximum, so A stays finite.
                result.A *= 12;
            }
            return result;

        }
        #endregion
    }
}
