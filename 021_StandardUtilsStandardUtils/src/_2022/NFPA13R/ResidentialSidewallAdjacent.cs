/*
 * Computes the minimum distance A for an obstruction adjacent to a residential sidewall sprinkler
 * under NFPA 13R. There is no ignore step. NFPARule first tries the formula A ≥ (D − offset) + B,
 * which accepts any width up to 30 in or 750 mm. Only wider obstructions reach the table keyed on
 * B. The unit setting in StandardData selects the inch or millimetre limits and tables.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13R
{
    internal class ResidentialSidewallAdjacent
    {
        /// <summary>
        /// The formula has no lower width bound, so a small obstruction still gets a formula A. For
        /// example, width 10 in with B = 2 gives 4.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            if (CanMitigateBasedOnFormula(obstruction, bValue, out result)) return result;
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }

        private static bool CanMitigateBasedOnFormula(IObstruction obstruction,
            double bValue, out NFPAResult result)
        {
            result = new() { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.English)
            {
                // This is the inch limit. Widths above 30 return false and go on to the table.
                if (obstruction.Width <= 30)
                {
                    // For example, D = 30 and B = 4 give 26.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);

                    result.NFPA_Section =
                        $"Fig 6.4.6.3.7.2(d) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width}  in\n" +
                        $"B = {bValue}  in\n" +
                        $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }

                return false;
            }

            // This is the metric limit of 750 mm. For example, D = 750 and B = 50 give 600.
            if (obstruction.Width <= 750)
            {
                result.A = Math.Round(obstruction.Width - 200 + bValue, 2);

                result.NFPA_Section =
                    $"Fig 6.4.6.3.7.2(d) and A≥ (D-200) + B\n" +
                    $"D = {obstruction.Width} mm\n" +
                    $"B = {bValue} mm\n" +
                    $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm\n" +
                    $"A ≥ {obstruction.Width - 200 + bValue} mm";

                return true;
            }

            return false;
        }

        private static NFPAResult GrabBeamRuleResultForAdjSoffit
            (IObstruction obstruction, double bValue)
        {
            // The section text is set once and kept whatever the unit or band.
            var result = new NFPAResult()
            { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 6.4.6.3.7.2(b)" };

            // A unit other than Metric or English leaves A unset here and keeps the BeamRuleTable
            // type.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // These bands include B = 0, and any B above 350 gives PendentRequired.
                    if (bValue >= 0 && bValue <= 25) result.A = 450;
                    else if (bValue > 25 && bValue <= 75) result.A = 900;
                    else if (bValue > 75 && bValue <= 125) result.A = 1200;
                    else if (bValue > 125 && bValue <= 175) result.A = 1400;
                    else if (bValue > 175 && bValue <= 225) result.A = 1800;
                    else if (bValue > 225 && bValue <= 275) result.A = 2000;
                    else if (bValue > 275 && bValue <= 350) result.A = 2100;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.English:
                    if (bValue >= 0 && bValue <= 1) result.A = 1.5;
                    else if (bValue > 1 && bValue <= 3) result.A = 3;
                    else if (bValue > 3 && bValue <= 5) result.A = 4;
                    else if (bValue > 5 && bValue <= 7) result.A = 4.5;
                    else if (bValue > 7 && bValue <= 9) result.A = 6;
                    else if (bValue > 9 && bValue <= 11) result.A = 6.5;
                    else if (bValue > 11 && bValue <= 14) result.A = 7;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    // For example, B = 12 gives 7 × 12 = 84. The large PendentRequired value stays
                    // finite after scaling.
                    result.A *= 12;
                    break;
            }

            return result;
        }
    }
}
