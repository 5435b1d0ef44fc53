/*
 * Works out the required clearance A for a residential pendent sprinkler near an obstruction,
 * given the obstruction and the distance b. Round lighting types go straight to the beam table.
 * Other types first try the formula A ≥ (D − limit) + B, which applies only when the obstruction
 * width is small enough, and fall back to the table otherwise. Both paths read the unit from the
 * shared StandardData.Unit, and any unit other than Us is handled as SI.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2013.NFPA13D
{
    internal class ResidentialPendent
    {
        #region Main Method
        /// <summary>
        /// Returns one result; the formula result is used only when CanMitigateBasedOnFormula
        /// reports true, otherwise its out value is discarded.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            var result = new NFPAResult();

            if (obstruction.Type == ObstructionType.RoundLoHiWattage ||
                obstruction.Type == ObstructionType.RoundHiWattage)
            {
                return GrabBeamRuleResult(b);
            }

            if (CanMitigateBasedOnFormula(obstruction, b, out result))
            {
                return result;
            }

            return GrabBeamRuleResult(b);
            
        }
        #endregion

        #region Helper Methods
        /// <summary>
        /// Example, US: width 20 in and b 3 in give A = 20 − 8 + 3 = 15; SI: width 600 mm and b 50
        /// mm give 600 − 200 + 50 = 450. Widths over 30 in or 800 mm return false.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            if (StandardData.Unit == Unit.Us)
            {
                if (obstruction.Width <= 30)
                {//A ≥ (D - 8) + B
                    // A is rounded to two decimals, but the section text below prints the
                    // unrounded sum.
                    result.A = Math.Round(obstruction.Width - 8 + b, 2);

                    result.NFPA_Section = $"Fig 8.2.5.4.3 and A≥ (D-8) + B\n" +
                                          $"D = {obstruction.Width} in\n" +
                                          $"B = {b} in\n" +
                                          $"A ≥ ({obstruction.Width} - 8) + {b} in\n" +
                                          $"A ≥ {obstruction.Width - 8 + b} in";

                    return true;
                }

                return false;
            }

            if (obstruction.Width <= 800)
            {
                //A ≥ (D - 200) + B
                result.A = Math.Round(obstruction.Width - 200 + b, 2);

                result.NFPA_Section = $"Fig 8.2.5.4.3 and A≥ (D-200) + B\n" +
                                      $"D = {obstruction.Width} mm\n" +
                                      $"B = {b} mm\n" +
                                      $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                                      $"A ≥ {obstruction.Width - 200 + b} mm";

                return true;
            }

            return false;
        }

        /// <summary>
        /// Each band is closed at the top and open at the bottom, except the first, which includes
        /// 0; so b = 1 in lands in the first band.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            var result = new NFPAResult()
            {
                NFPA_Section = "Table 8.2.5.4.2",
                RuleType = RuleType.BeamRuleTable
            };

            if (StandardData.Unit == Unit.Us)
            {
                if (b >= 0 && b <= 1)
                    result.A = 1.5;
                else if (b > 1 && b <= 3)
                    result.A = 3.0;
                else if (b > 3 && b <= 5)
                    result.A = 4.0;
                else if (b > 5 && b <= 7)
                    result.A = 4.5;
                else if (b > 7 && b <= 9)
                    result.A = 6.0;
                else if (b > 9 && b <= 11)
                    result.A = 6.5;
                else if (b > 11 && b <= 14)
                    result.A = 7.0;
                else
                {
                    // MaxValue is divided by 13 first so the later × 12 stays finite instead of
                    // overflowing to infinity; b above 14 in or below 0 lands here.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Scales the US band value by 12; for example b = 2 in gives 3.0 × 12 = 36 in.
                result.A = result.A * 12;
                return result;
            }

            // SI band limits are the US inch limits times 25.4, and A is the same value in mm: b =
            // 50 mm gives 36 × 25.4 = 914.4.
            if (b >= 0 && b <= 25.4)
                result.A = 18 * 25.4;
            else if (b > 25.4 && b <= 76.2)
                result.A = 36 * 25.4;
            else if (b > 76.2 && b <= 127)
                result.A = 48 * 25.4;
            else if (b > 127 && b <= 177.8)
                result.A = 54 * 25.4;
            else if (b > 177.8 && b <= 228.6)
                result.A = 72 * 25.4;
            else if (b > 228.6 && b <= 279.4)
                result.A = 78 * 25.4;
            else if (b > 279.4 && b <= 355.6)
                result.A = 84 * 25.4;
            else
            {
                // A negative b also ends up here as pendent-required.
                result.A = double.MaxValue;
                result.RuleType = RuleType.PendentRequired;
            }

            return result;
        }
        #endregion
    }
}
