/*
 * Works out a distance A between a residential pendent sprinkler and an obstruction under the 13R
 * rules. Solid steel joists and truss joists go straight to the banded table. Other obstructions
 * try the formula A = (D − 8) + B, or (D − 200) + B in metric, for any width up to 30 in or 750
 * mm, and wider ones fall to the table. There is no ignore step, so narrow obstructions are
 * handled by the formula rather than given A = 0. Every step reads the global StandardData.Unit.
 */
using StandardUtils.StandardUtils._2019.NFPA13;
using System;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13R
{
    /// <summary>
    /// Section 6.4.6.3.6
    /// 1.Spacing for residential sprinklers installed with the deflector parallel to and within 12 in. (300 mm) of the ceiling shall be one of the following:
    /// (a)   The maximum allowable spacing specified in Tables 6.4.6.3.6.2 and 6.4.6.3.6.3
    /// (b)   15 ft (4.6 m), with a maximum distance from walls of 7 ft 6 in.(2.3 m) and a minimum distance from walls of 8 in. (200 mm)
    /// </summary>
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
            // result is assigned inside the call whether or not it matches; only a true return
            // sends it back.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }
            return GrabBeamRuleResult(bValue);
        }
        #endregion

        #region Mitigate Based On Formula
        /// <summary>
        /// 13R Section 6.4.6.3.6.3(a)
        /// </summary>
        /// <param name="obstruction"></param>
        /// <param name="bValue"></param>
        /// <returns></returns>
        static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            // NFPA_Section is set only when the width band matches.
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };
            if (StandardData.Unit == Unit.Imperial)
            {
                // This band has no lower bound, so any width up to 30 in qualifies.
                if (obstruction.Width <= 30)
                {
                    // e.g. D = 20 in and B = 4 in gives A = 16 in, rounded to two decimals; the
                    // text line shows the unrounded sum.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.6.3(a)  and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                if (obstruction.Width <= 750)
                {
                    // e.g. D = 500 mm and B = 50 mm gives A = 350 mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.6.3(a) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }
            // Reached only for widths above 30 in or 750 mm, which then use the table.
            return false;
        }
        #endregion

        #region Grab Beam Rule Result
        static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 6.4.6.3.6.2",
            };
            // Only Unit.Imperial takes this branch; every other unit uses the metric column.
            if (StandardData.Unit == Unit.Imperial)
            {
                // Imperial values are feet; e.g. b = 6 in falls in (5, 7], giving 4.5 ft, which is
                // 54 in after the conversion below.
                if (b >= 0 && b <= (1))
                {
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
                    // A b above 14 in, or below 0, gets RuleType PendentRequired and the fixed
                    // large A.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Converts feet to inches for every imperial outcome.
                result.A *= 12;
            }
            else
            {
                // Metric values are millimetres and include 1350 and 1950, where the NFPA13
                // residential tables in this document use 1400 and 2000 for the same bands.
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
                    result.A = 1350;
                }
                else if (b > 175 && b <= (225))
                {
                    result.A = 1800;
                }
                else if (b > 225 && b <= (275))
                {
                    result.A = 1950;
                }
                else if (b > 275 && b <= (350))
                {
                    result.A = 2100;
                }
                else
                {
                    // A b above 350 mm, or below 0, gets RuleType PendentRequired.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            return result;
        }
        #endregion
    }
}
