/*
 * Works out a distance A between a standard spray pendent sprinkler and an obstruction, choosing
 * among three rules in a fixed order. Solid steel joists and truss joists go straight to the
 * banded table. Other obstructions first try CanIgnore, where a Width up to 24 in or 600 mm gives
 * A = 0. They then try the formula A = (D − 8) + B, or (D − 200) + B in metric, for widths up to
 * 30 in or 750 mm, and finally the table. Every step reads the global StandardData.Unit. This
 * table is longer and finer-grained than the residential ones, reaching 35 in or 875 mm of B.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class StandardSprayPendent
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();

            //7.2.3.2.4 bottom chord of truss or solid joist
            if(obstruction.Type == ObstructionType.TrussJoist || obstruction.Type == ObstructionType.SolidSteelJoist)
            {
                return GrabBeamRuleResult(bValue);
            }
            //section 10.2.7.1.2 multiple rules in this section
            if(CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }
            // Reached only when the width is over the ignore limit; result from CanIgnore is
            // overwritten here.
            if(CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResult(bValue);
        }
        #endregion

        #region Can Ignore
        /// <summary>
        /// Fig 10.2.7.1.2(c)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            // b is not read; only Width decides.
            result = new NFPAResult()
            {
                NFPA_Section = "Fig 10.2.7.1.2(c)",
                A = 0,
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in";
                return (obstruction.Width <= 24);
            }
            result.NFPA_Section += "\nD ≤ 600 mm";
            return (obstruction.Width <= 600);
        }
        #endregion

        #region Mitigate Based On Formula
        /// <summary>
        /// Fig 10.2.7.1.2(b)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <returns></returns>
        static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // NFPA_Section is filled only on a match, and on false NFPARule discards this result.
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };
            if(StandardData.Unit == Unit.Imperial)
            {
                // The band starts where CanIgnore's limit ends, so only widths in (24, 30] in use
                // the formula.
                if(obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // e.g. D = 26 in and B = 2 in gives A = 20 in, rounded to two decimals.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section = $"Fig 10.2.7.1.2(b) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {bValue} in" +
                        $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                // The metric band here reaches 750 mm, matching the 30 in imperial band.
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    // e.g. D = 750 mm, B = 100 mm gives A = 650 mm.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section = $"Fig 10.2.7.1.2(b) and A≥ (D-200) + B" +
                        $"\nD = {obstruction.Width} mm" +
                        $"\nB = {bValue} mm" +
                        $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                        $"\nA ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }
            // False sends NFPARule on to the table lookup.
            return false;
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 10.2.7.1.2"
            };
            // Only Unit.Imperial takes this branch; every other unit uses the metric column.
            if (StandardData.Unit == Unit.Imperial)
            {
                // Imperial values are feet in uneven bands; e.g. b = 10 in falls in (9.5, 12],
                // giving 3.5 ft, which is 42 in after the conversion below.
                if (b > 0 && b <= (2.5))
                {
                    result.A = 1;
                }
                else if (b > 2.5 && b <= (3.5))
                {
                    result.A = 1.5;
                }
                else if (b > 3.5 && b <= (5.5))
                {
                    result.A = 2;
                }
                else if (b > 5.5 && b <= (7.5))
                {
                    result.A = 2.5;
                }
                else if (b > 7.5 && b <= (9.5))
                {
                    result.A = 3;
                }
                else if (b > 9.5 && b <= (12))
                {
                    result.A = 3.5;
                }
                else if (b > 12 && b <= (14))
                {
                    result.A = 4;
                }
                else if (b > 14 && b <= (16.5))
                {
                    result.A = 4.5;
                }
                else if (b > 16.5 && b <= (18))
                {
                    result.A = 5;
                }
                else if (b > 18 && b <= (20))
                {
                    result.A = 5.5;
                }
                else if (b > 20 && b <= (24))
                {
                    result.A = 6;
                }
                else if (b > 24 && b <= (30))
                {
                    result.A = 6.5;
                }
                else if (b > 30 && b <= (35))
                {
                    result.A = 7;
                }
                else
                {
                    // A b above 35 in gets RuleType PendentRequired and this fixed large A.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Converts feet to inches for every imperial outcome, the fallback included.
                result.A *= 12;
            }
            else
            {
                // Metric values are millimetres and are left unscaled; e.g. b = 200 mm falls in
                // (190, 240] and gives 900.
                if (b > 0 && b <= (65))
                {
                    result.A = 300;
                }
                else if (b > 65 && b <= (90))
                {
                    result.A = 450;
                }
                else if (b > 90 && b <= (140))
                {
                    result.A = 600;
                }
                else if (b > 140 && b <= (190))
                {
                    result.A = 750;
                }
                else if (b > 190 && b <= (240))
                {
                    result.A = 900;
                }
                else if (b > 240 && b <= (300))
                {
                    result.A = 1100;
                }
                else if (b > 300 && b <= (350))
                {
                    result.A = 1200;
                }
                else if (b > 350 && b <= (415))
                {
                    result.A = 1400;
                }
                else if (b > 415 && b <= (450))
                {
                    result.A = 1500;
                }
                else if (b > 450 && b <= (500))
                {
                    result.A = 1700;
                }
                else if (b > 500 && b <= (600))
                {
                    result.A = 1800;
                }
                else if (b > 600 && b <= (750))
                {
                    result.A = 2000;
                }
                else if (b > 750 && b <= (875))
                {
                    result.A = 2100;
                }
                else
                {
                    // A b above 875 mm gets RuleType PendentRequired with the fixed large A.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            return result;
        }
        #endregion
    }
}
