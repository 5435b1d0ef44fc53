/*
 * Decides what clearance a residential sidewall head needs from an obstruction beside its soffit,
 * using width D and distance B. NFPARule first tries the formula A ≥ (D − offset) + B, which
 * accepts any width up to 30 in or 750 mm. Wider obstructions get a distance from a table selected
 * by B and StandardData.Unit. No ignore step exists, so even narrow obstructions produce a
 * CanMitigate result.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13R
{
    class ResidentialSidewallAdjacent
    {
        /// <summary>
        /// 6.4.6.3.7.1
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // Because no ignore check comes first, the formula alone decides whether a result is
            // CanMitigate or comes from the table.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Calculates out the compliant distance
        /// based on sect. 6.4.6.3.7.2
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult
            {
                RuleType = RuleType.CanMitigate,
            };

            if (StandardData.Unit == Unit.English)
            {
                if (obstruction.Width <= 30)
                {
                    // Example: D = 12 in and B = 3 in give A = 4 + 3 = 7 in, rounded to two
                    // decimals.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.7.2(d) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {bValue} in" +
                        $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in" +
                        $"\nA ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                if (obstruction.Width <= 750)
                {
                    // Example: D = 750 mm, the largest accepted width, with B = 100 mm gives A =
                    // 550 + 100 = 650 mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 6.4.6.3.7.2(d) and A≥ (D-200) + B" +
                      $"\nD = {obstruction.Width} mm" +
                      $"\nB = {bValue} mm" +
                      $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                      $"\nA ≥ {obstruction.Width - 200 + bValue} mm";

                    return true;
                }
            }
            // False means the width exceeds the limit for the current unit, and the caller turns
            // to the table.
            return false;
        }

        /// <summary>
        /// gets the Beam rule table result for 
        /// sect. 6.4.6.3.7.2 (c) and (d)
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double bValue)
        {
            // The section text is set once for both units, and only B is read from here on.
            NFPAResult result = new NFPAResult
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 6.4.6.3.7.2(b)"
            };

            // The switch has no default, so a unit other than Metric or English returns A at its
            // initial value.
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // B = 0 is included in the first row. Negative B, or B above 350 mm, reaches
                    // PendentRequired.
                    if (bValue >= 0 && bValue <= 25)
                    {
                        result.A = 450;
                    }
                    else if (bValue > 25 && bValue <= 75)
                    {
                        result.A = 900;
                    }
                    else if (bValue > 75 && bValue <= 125)
                    {
                        result.A = 1200;
                    }
                    else if (bValue > 125 && bValue <= 175)
                    {
                        result.A = 1400;
                    }
                    else if (bValue > 175 && bValue <= 225)
                    {
                        result.A = 1800;
                    }
                    else if (bValue > 225 && bValue <= 275)
                    {
                        result.A = 2000;
                    }
                    else if (bValue > 275 && bValue <= 350)
                    {
                        // Here the top metric row is 2100 mm, matching the 7 ft English row.
                        result.A = 2100;
                    }
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.English:
                    // The English rows run from 0 inclusive to 14. Values above 14 are marked
                    // PendentRequired.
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
                    else if (bValue > 14)
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // The 12 factor applies after every branch; for example, the 6.5 row becomes
                    // 78.
                    result.A *= 12;
                    break;
            }

            return result;
        }
    }
}
