/*
 * Decides the minimum distance A from a residential pendent sprinkler to an obstruction, given
 * clearance B, in the unit system of StandardData.Unit. Runner and runner-tee obstructions go
 * straight to the banded table. Any other type tries the ignore test first, then the (D − offset)
 * + B formula, and only then the table. Each step writes a new NFPAResult through its out
 * parameter, so the result handed back is the one from the step that accepted the case, and its
 * RuleType tells callers which path applied.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class ResidentialPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // Runners skip both width tests, so even a narrow runner with a large B gets a table
            // value instead of A = 0.
            if (obstruction.Type == ObstructionType.Runner || obstruction.Type == ObstructionType.RunnerTee)
                return GrabBeamRuleResult(bValue);

            if (CanIgnore(obstruction, bValue, out result))
                return result;
            else if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;
            else
                return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// Ignoring needs a narrow obstruction and a large clearance together: imperial D ≤ 24 in
        /// with B ≥ 18 in, or metric D ≤ 600 mm with B ≥ 450 mm. A value exactly at either limit
        /// still qualifies.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
                        { A = 0, NFPA_Section = "Fig 8.10.6.1.2(c)", RuleType = RuleType.CanIgnore };

            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in and B ≥ 18 in";
                return (obstruction.Width <= 24 && b >= 18);
            }

            result.NFPA_Section += "\nD ≤ 600 mm and B ≥ 450 mm";
            return (obstruction.Width <= 600 && b >= 450);
        }

        /// <summary>
        /// Covers the cases CanIgnore rejects, up to a width limit: either an obstruction wider
        /// than 24 in but no more than 30 in (600–750 mm), or a narrow one whose B is under 18 in
        /// (450 mm). Widths above the limit return false and fall through to the table.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.Imperial)
            {
                if ((obstruction.Width > 24 && obstruction.Width <= 30) || (obstruction.Width <= 24 && bValue < 18))
                {
                    // A = D − 8 + B, rounded to two decimals, so D = 20 and B = 10 give 22 in; the
                    // text below repeats the sum unrounded.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section = 
                        $"Fig 8.10.6.1.2(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in \n" +
                        $"B = {bValue} in \n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }
            }
            else
            {
                if ((obstruction.Width > 600 && obstruction.Width <= 750) || (obstruction.Width <= 600 && bValue < 450))
                {
                    // Metric uses a 200 mm offset, so D = 700 and B = 100 give A = 600.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section =
                        $"Fig 8.10.6.1.2(b) and A≥ (D-200) + B\n" +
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
        /// Only B decides the band; the obstruction itself is not consulted, which lets runner
        /// types share this path.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double bValue)
        {
            NFPAResult result = new NFPAResult()
                { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.10.6.1.2" };

            // Imperial B = 4 falls in the 3–5 band, giving 4, which is scaled to 48 below.
            if (StandardData.Unit == Unit.Imperial)//imperial
            {
                // The lowest band takes B = 0; a negative B is reported as pendent-required.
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
                // Metric values are returned as stored, without scaling; B = 100 falls in the
                // 75–125 band and gives 1200.
                if (bValue >= 0 && bValue <= 25)
                    result.A = 450;
                else if (bValue > 25 && bValue <= 75)
                    result.A = 900;
                else if (bValue > 75 && bValue <= 125)
                    result.A = 1200;
                else if (bValue > 125 && bValue <= 175)
                    result.A = 1400;
                else if (bValue > 175 && bValue <= 225)
                    result.A = 1800;
                else if (bValue > 225 && bValue <= 275)
                    result.A = 2000;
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
