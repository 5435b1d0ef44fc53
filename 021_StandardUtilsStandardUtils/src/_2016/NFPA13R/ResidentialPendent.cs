/*
 * Gives the minimum distance A from a residential pendent sprinkler to an obstruction, in the unit
 * system of StandardData.Unit. Runner and runner-tee obstructions go straight to the banded table.
 * Other obstructions have no ignore step: any width up to the limit goes through the (D − offset)
 * + B formula, and only wider ones reach the table. Each helper creates the NFPAResult it returns,
 * and its RuleType tells callers which path applied.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13R
{
    /// <summary>
    /// For Residential Pendent only
    /// </summary>
    internal class ResidentialPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // Runners bypass the formula even when they are narrow.
            if (obstruction.Type == ObstructionType.Runner || obstruction.Type == ObstructionType.RunnerTee)
                return GrabBeamRuleResult(bValue);

            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;
            
            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// Width alone decides: D ≤ 30 in, or D ≤ 750 mm, is accepted with any B. A narrow
        /// obstruction with a large B therefore still gets a positive A rather than zero, and a
        /// zero or negative width also passes.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };
            if (StandardData.Unit == Unit.Imperial)
            {
                if (obstruction.Width <= 30)
                {
                    // D = 18 and B = 12 give A = 22 in, rounded to two decimals.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section =
                        $"Fig 6.4.6.3.6.3(a) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in \n" +
                        $"B = {bValue} in \n" +
                        $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                // The metric limit is 750 mm, as in the 2016 NFPA13 residential pendent rule.
                if (obstruction.Width <= 750)
                {
                    // D = 500 and B = 200 give A = 500.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section =
                        $"Fig 6.4.6.3.6.3(a) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {bValue} mm\n" +
                        $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Only bValue is consulted. A negative B, or a B above 14 in or 350 mm, is marked
        /// PendentRequired.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double bValue)
        {
            NFPAResult result = new NFPAResult() 
                    {NFPA_Section = "Table 6.4.6.3.6.2", RuleType = RuleType.BeamRuleTable };

            if (StandardData.Unit == Unit.Imperial)//imperial
            {
                // Imperial B = 10 falls in the 9–11 band, giving 6.5, which is scaled to 78 below.
                if (bValue >= 0 && bValue <= 1)
                    result.A = 1.5;
                else if (bValue > 1 && bValue <= 3)
                    result.A = 3;
                else if (bValue > 3 && bValue <= 5)
                    result.A = 4;
                else if (bValue > 5 && bValue <= 7)
                    result.A = 4.5;
                else if (bValue > 7 && bValue <= 9)
                    result.A = 6;
                else if (bValue > 9 && bValue <= 11)
                    result.A = 6.5;
                else if (bValue > 11 && bValue <= 14)
                    result.A = 7;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.A *= 12; // convert to inches
            }
            else //Metric standard takes mm for 'B' clear distance
            {
                // Metric B = 150 falls in the 125–175 band and gives 1350; the values here are not
                // scaled.
                if (bValue >= 0 && bValue <= 25)
                    result.A = 450;
                else if (bValue > 25 && bValue <= 75)
                    result.A = 900;
                else if (bValue > 75 && bValue <= 125)
                    result.A = 1200;
                else if (bValue > 125 && bValue <= 175)
                    result.A = 1350;
                else if (bValue > 175 && bValue <= 225)
                    result.A = 1800;
                else if (bValue > 225 && bValue <= 275)
                    result.A = 1950;
                else if (bValue > 275 && bValue <= 350)
                    result.A = 2100;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }

            return result;
        }
    }
}
