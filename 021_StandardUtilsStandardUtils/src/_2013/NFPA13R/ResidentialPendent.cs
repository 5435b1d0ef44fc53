/*
 * Computes the distance A for a residential pendent sprinkler and an obstruction under the 13R
 * rules. Columns and beams go directly to the banded table. Any other obstruction up to 30 in (800
 * mm) wide gets A from the formula (D − 8 in) + b or (D − 200 mm) + b, and wider ones fall back to
 * the table. No step here returns a zero distance, so a narrow non-column obstruction always gets
 * a formula distance.
 */
using System;
using PelnoFen.Enums;
namespace StandardUtils.StandardUtils._2013.NFPA13R
{
    class ResidentialPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            NFPAResult NFPA_Result = new NFPAResult();

            // Type is checked before width, so a 10 in column is handled by the table, not by the
            // formula.
            if (obstruction.Type == ObstructionType.Column || obstruction.Type == ObstructionType.Beam)
            {
                return GrabBeamRuleResult(b);
            }
                       
            bool CanMitigate;
            CanMitigate = CanMitigateBasedOnFormula(obstruction, b, out NFPA_Result);
            if (CanMitigate) { return NFPA_Result; }

            return GrabBeamRuleResult(b);
        }       
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.English)
            {
                // Any width up to 30 in qualifies, whatever b is. For example, width 12 in and b 4
                // in give A = 12 − 8 + 4 = 8 in, rounded to two decimals.
                if (obstruction.Width <= 30)
                {
                    result.A = Math.Round(obstruction.Width - 8 + b, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.6.3 and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {b} in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                        $"A ≥ {obstruction.Width - 8 + b} in";
                    return true;
                }
            }
            else
            {
                // Metric example: width 600 mm and b 50 mm give A = 600 − 200 + 50 = 450 mm.
                // Widths above 800 mm return false and go to the table.
                if (obstruction.Width <= 800)
                {
                    result.A = Math.Round(obstruction.Width - 200 + b, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.6.3 and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {b} mm\n" +
                        $"A ≥ ({obstruction.Width} - 200) + {b} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + b} mm";
                    return true;
                }

            }
            return false;
        }
        /// <summary>
        /// Builds a new result on each call. English bands are in feet and are scaled to inches; SI
        /// bands are in millimetres. For example, b = 6 in gives 4.5 ft, so A = 54 in, and b = 150
        /// mm gives 1371.6 mm.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult nfpaResult = new NFPAResult()
            {
                NFPA_Section = "Table 6.4.6.3.6.2",
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Unit.English)
            {
                if (b >= 0 && b <= 1)
                {
                    nfpaResult.A = 1.5;
                }
                else if (b > 1 && b <= 3)
                {
                    nfpaResult.A = 3.0;
                }
                else if (b > 3 && b <= 5)
                {
                    nfpaResult.A = 4.0;
                }
                else if (b > 5 && b <= 7)
                {
                    nfpaResult.A = 4.5;
                }
                else if (b > 7 && b <= 9)
                {
                    nfpaResult.A = 6.0;
                }
                else if (b > 9 && b <= 11)
                {
                    nfpaResult.A = 6.5;
                }
                else if (b > 11 && b <= 14)
                {
                    nfpaResult.A = 7.0;
                }
                else
                {
                    // A b above 14 in, or a negative b, switches the rule type to PendentRequired;
                    // the A assigned here is still multiplied by 12.
                    nfpaResult.A = 1.382840872971012e+307;
                    nfpaResult.RuleType = RuleType.PendentRequired;
                }
                nfpaResult.A *= 12;
            }
            else
            {
                if (b >= 0 && b <= 25.4)
                {
                    nfpaResult.A = 457.2;
                }
                else if (b > 25.4 && b <= 76.2)
                {
                    nfpaResult.A = 914.4;
                }
                else if (b > 76.2 && b <= 127.0)
                {
                    nfpaResult.A = 1219.2;
                }
                else if (b > 127.0 && b <= 177.8)
                {
                    nfpaResult.A = 1371.6;
                }
                else if (b > 177.8 && b <= 228.6)
                {
                    nfpaResult.A = 1828.8;
                }
                else if (b > 228.6 && b <= 279.4)
                {
                    nfpaResult.A = 1981.2;
                }
                else if (b > 279.4 && b <= 355.6)
                {
                    nfpaResult.A = 2133.6;
                }


                else
                {
                    nfpaResult.A = double.MaxValue;
                    nfpaResult.RuleType = RuleType.PendentRequired;
                }

            }
            return nfpaResult;
        }

    }
}
