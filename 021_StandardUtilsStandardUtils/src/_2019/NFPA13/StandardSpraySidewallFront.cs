/*
 * Works out a distance A between a standard spray sidewall sprinkler and an obstruction in front
 * of it. NFPARule returns A = 0 when CanIgnore finds both Width and Depth within 24 in (600 mm);
 * otherwise it reads A from a banded table keyed on B. Both steps branch on the global
 * StandardData.Unit. This table's distances are roughly half of those for the residential and
 * extended coverage front variants in this document.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class StandardSpraySidewallFront
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // CanIgnore assigns result whether it passes or not; on false that value is dropped
            // for the table result.
            if(CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }
        #endregion

        #region Can Ignore
        /// <summary>
        /// Fig A.10.3.6.1.6
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <returns></returns>
        static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // Set before the test so that the out parameter is assigned on both outcomes.
            result = new NFPAResult()
            {
                NFPA_Section = "Fig A.10.3.6.1.6",
                A = 0,
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in and obstruction depth ≤ 24 in";
                // Both dimensions must be within the limit; exceeding either one sends the call to
                // the table.
                return (obstruction.Width <= 24 && obstruction.Depth <= 24);
            }
            result.NFPA_Section += "\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
            return (obstruction.Width <= 600 && obstruction.Depth <= 600);
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 10.3.6.1.3"
            };
            // Only Metric and Imperial set A; for any other unit value A keeps its default.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // Metric results are millimetres, unscaled; e.g. b = 120 mm falls in (100,
                    // 150] and gives 2000.
                    if (b >= 0 && b <= (25))
                    {
                        result.A = 1200;
                    }
                    else if (b > 25 && b <= (50))
                    {
                        result.A = 1500;
                    }
                    else if (b > 50 && b <= (75))
                    {
                        result.A = 1700;
                    }
                    else if (b > 75 && b <= (100))
                    {
                        result.A = 1800;
                    }
                    else if (b > 100 && b <= 150)
                    {
                        result.A = 2000;
                    }
                    else if (b > 150 && b <= 175)
                    {
                        result.A = 2100;
                    }
                    else if (b > 175 && b <= 225)
                    {
                        result.A = 2300;
                    }
                    else if (b > 225 && b <= 275)
                    {
                        result.A = 2400;
                    }
                    else if (b > 275 && b <= 350)
                    {
                        result.A = 2600;
                    }
                    else
                    {
                        // A b above 350 mm, or below 0, gets RuleType PendentRequired and the
                        // fixed large A.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Imperial:
                    // Imperial values are feet; a b of exactly 2 is caught by the (1, 2] band
                    // above it before the next test runs.
                    if (b >= 0 && b <= (1))
                    {
                        result.A = 4;
                    }
                    else if (b > 1 && b <= (2))
                    {
                        result.A = 5;
                    }
                    else if (b >= 2 && b <= (3))
                    {
                        result.A = 5.5;
                    }
                    else if (b > 3 && b <= (4))
                    {
                        result.A = 6;
                    }
                    else if (b > 4 && b <= (6))
                    {
                        result.A = 6.5;
                    }
                    else if (b > 6 && b <= (7))
                    {
                        result.A = 7;
                    }
                    else if (b > 7 && b <= (9))
                    {
                        result.A = 7.5;
                    }
                    else if (b > 9 && b <= (11))
                    {
                        result.A = 8;
                    }
                    else if (b > 11 && b <= (14))
                    {
                        result.A = 8.5;
                    }
                    else
                    {
                        // A b above 14 in gets RuleType PendentRequired.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // Converts feet to inches; e.g. b = 5 in falls in (4, 6], giving 6.5 ft, so A
                    // = 78.
                    result.A *= 12;
                    break;
            }
            return result;
        }
        #endregion
    }
}
