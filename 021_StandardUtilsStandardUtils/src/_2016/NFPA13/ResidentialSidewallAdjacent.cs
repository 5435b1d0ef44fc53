/*
 * Gives the minimum distance A between a residential sidewall sprinkler and an obstruction beside
 * it, from its width D and clearance B, in the unit system of StandardData.Unit. NFPARule runs
 * three steps in a fixed order: CanIgnore, then the (D − offset) + B formula, then a banded table.
 * Unlike the pendent rules, ignoring depends on width alone, and the formula applies only to the
 * band of widths just above the ignore limit. Each step supplies its own NFPAResult, so the
 * RuleType of the returned value names the step that decided.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class ResidentialSidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // When CanIgnore fails, its result is replaced once the second test runs, because
            // every call writes its out parameter.
            if (CanIgnore(obstruction, bValue, out result))
                return result;
            else if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;
            else
                return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Accepts only widths above 24 in up to 30 in, or above 600 mm up to 750 mm. B is not
        /// tested, so any B, including a negative one, feeds the sum. Narrower widths have already
        /// been ignored, and wider ones reach the table.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            { RuleType = RuleType.CanMitigate };
            if (StandardData.Unit == Unit.Imperial)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // For example, D = 28 and B = 6 give A = 26 in, rounded to two decimals.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section = 
                        $"Fig 8.10.7.1.4(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" + 
                        $"B = {bValue} in\n" + 
                        $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                // The metric upper limit is 750 mm, matching the 30 in imperial limit.
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    // For example, D = 700 and B = 50 give A = 550.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section = 
                        $"Fig 8.10.7.1.4(b) and A≥ (D-200) + B\n" +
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
        /// Returns true for any width at or under the limit, whatever b is, so a narrow obstruction
        /// always yields A = 0 here.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
            { RuleType = RuleType.CanIgnore, A = 0, NFPA_Section = "Fig 8.10.7.1.4(c)" };

            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in";
                return (obstruction.Width <= 24);
            }
            result.NFPA_Section += "\nD ≤ 600 mm";
            return (obstruction.Width <= 600);
        }
        /// <summary>
        /// Looks up A from b alone and never reads the obstruction. StandardData.Unit picks the
        /// case, and a unit matching neither case leaves A unset by this method while RuleType
        /// stays BeamRuleTable.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult() 
            { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.10.7.1.4" };
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // B = 0, the deflector level with the bottom, takes the first band; a negative
                    // B falls to the pendent-required branch.
                    if (b >= 0 && b <= 25)
                        result.A = 450;
                    else if (b > 25 && b <= 75)
                        result.A = 900;
                    else if (b > 75 && b <= 125)
                        result.A = 1200;
                    else if (b > 125 && b <= 175)
                        result.A = 1400;
                    else if (b > 175 && b <= 225)
                        result.A = 1800;
                    else if (b > 225 && b <= 275)
                        result.A = 2000;
                    else if (b > 275 && b <= 350)
                        result.A = 2100;
                    else 
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Imperial:
                    // Imperial b = 8 falls in the 7–9 band, giving 6, which is scaled to 72 below.
                    if (b >= 0 && b <= 1)
                        result.A = 1.5;
                    else if (b > 1 && b <= 3)
                        result.A = 3;
                    else if (b > 3 && b <= 5)
                        result.A = 4;
                    else if (b > 5 && b <= 7)
                        result.A = 4.5;
                    else if (b > 7 && b <= 9)
                        result.A = 6;
                    else if (b > 9 && b <= 11)
                        result.A = 6.5;
                    else if (b > 11 && b <= 14)
                        result.A = 7;
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // Scaling by 12 runs after every band, including the PendentRequired value.
                    result.A *= 12;
                    break;
            }

            return result;
        }
    }
}
