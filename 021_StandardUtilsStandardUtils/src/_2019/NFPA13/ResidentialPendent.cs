/*
 * Works out a distance A between a residential pendent sprinkler and an obstruction, trying rules
 * in a fixed order where the first one that applies wins. Solid steel joists and truss joists go
 * straight to the banded table. Anything else first tries CanIgnore, where a Width up to 24 in or
 * 600 mm gives A = 0. It then tries the formula A = (D − 8) + B for widths just above that limit,
 * and otherwise falls back to the table. Every step reads the global StandardData.Unit to choose
 * imperial or metric limits.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13
{
    internal class ResidentialPendent
    {
        #region Calculate Max Spacing
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();

            //7.2.3.2.4 bottom chord of truss or solid joist
            if (obstruction.Type == ObstructionType.SolidSteelJoist || obstruction.Type == ObstructionType.TrussJoist)
            {
                return GrabBeamRuleResult(bValue);
            }
            // CanIgnore and CanMitigateBasedOnFormula each assign result on every call, so each
            // call overwrites the previous value, and only a true return passes it on.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }
            if(CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResult(bValue);
        }
        #endregion

        #region Can Ignore
        /// <summary>
        /// Fig 12.1.10.1.2(c)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="b"></param>
        /// <returns></returns>
        static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            // The b argument is not read; only the obstruction width decides.
            result = new NFPAResult()
            {
                A = 0,
                NFPA_Section = "Fig 12.1.10.1.2(c)",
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
        /// Fig 12.1.10.1.2(b)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <returns></returns>
        static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // NFPA_Section stays unset unless a width band below matches.
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };
            if (StandardData.Unit == Unit.Imperial)
            {
                // The lower bound equals CanIgnore's limit, so from NFPARule only widths in (24,
                // 30] in reach this formula, and wider obstructions fall to the table.
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // D is the obstruction width; e.g. D = 28 in and B = 3 in gives A = 23 in. A
                    // is rounded to two decimals, while the text below shows the unrounded sum.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 12.1.10.1.2(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                // The metric band is (600, 750] mm and subtracts 200; e.g. D = 700 mm and B = 50
                // mm gives A = 550 mm.
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 12.1.10.1.2(b) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }
            // Reached when the width is outside the band for the current unit, so NFPARule moves
            // on to the table.
            return false;
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 12.1.10.1.2",
            };
            // Only Unit.Imperial takes this branch; any other unit uses the metric column.
            if (StandardData.Unit == Unit.Imperial)
            {
                // The first band takes B = 0, like the sidewall front tables; a negative B lands in
                // PendentRequired.
                if (b >= 0 && b <= (1))
                {
                    // Imperial values are feet and are converted to inches after the chain; e.g. b
                    // = 4 in lands in (3, 5], giving 4 ft, so A = 48.
                    result.A = 1.5;
                }
                else if (b > 1 && b <= (3))
                {
                    result.A = 3;
                }
                else if (b > 3 && b <= (5))
                {
                    result.A = 4;
                }
                else if (b > 5 && b <= (7))
                {
                    result.A = 4.5;
                }
                else if (b > 7 && b <= (9))
                {
                    result.A = 6;
                }
                else if (b > 9 && b <= (11))
                {
                    result.A = 6.5;
                }
                else if (b > 11 && b <= (14))
                {
                    result.A = 7;
                }
                else
                {
                    // A b above 14 in gets this fixed large A and RuleType PendentRequired, so
                    // callers should test RuleType rather than A.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Applied to every imperial outcome, the fallback included, so imperial A is
                // always in inches.
                result.A *= 12;
            }
            else
            {
                // Metric distances are millimetres and are left unscaled; e.g. b = 100 mm falls in
                // (75, 125] and gives A = 1200.
                if (b >= 0 && b <= (25))
                {
                    result.A = 450;
                }
                else if (b > 25 && b <= (75))
                {
                    result.A = 900;
                }
                else if (b > 75 && b <= (125))
                {
                    result.A = 1200;
                }
                else if (b > 125 && b <= (175))
                {
                    result.A = 1400;
                }
                else if (b > 175 && b <= (225))
                {
                    result.A = 1800;
                }
                else if (b > 225 && b <= (275))
                {
                    result.A = 2000;
                }
                else if (b > 275 && b <= (350))
                {
                    result.A = 2100;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            return result;
        }
        #endregion
    }
}
