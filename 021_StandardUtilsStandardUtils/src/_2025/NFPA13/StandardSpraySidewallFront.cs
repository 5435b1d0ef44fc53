/*
 * Decides what clearance a sidewall spray head needs from an obstruction in front of it, from
 * obstruction width D, obstruction depth and distance B. NFPARule returns the first of three
 * outcomes that applies. The obstruction is ignored when both width and depth are small enough,
 * the formula A ≥ (D − offset) + B is used inside a width band, and otherwise a B-indexed table of
 * distances is used. All thresholds, formula offsets and table rows switch on the shared
 * StandardData.Unit.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    class StandardSpraySidewallFront
    {
        /// <summary>
        /// 10.3.6.1.3
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // Ignoring here needs both width and depth within the limit, so a narrow but deep
            // obstruction continues to the formula check.
            if (CanIgnore(obstruction, bValue, out result))
                return result;
            // In metric units, an obstruction no more than 600 mm wide but deeper than 600 mm
            // fails CanIgnore. It is still accepted by the formula when B < 450 mm.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
                return result;
            // The table is the fallback for widths beyond the formula band, and for narrow metric
            // obstructions whose B is 450 mm or more.
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Calculates out the compliant distance
        /// based on sect. 11.3.6.1.3
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            {
                RuleType = RuleType.CanMitigate
            };

            if (StandardData.Unit == Unit.English)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // Example: D = 26 in and B = 2 in give A = 18 + 2 = 20 in, rounded to two
                    // decimals.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 10.3.6.1.4(b) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {bValue} in" +
                        $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in" +
                        $"\nA ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }
            }
            else
            {
                if ((obstruction.Width > 600 && obstruction.Width <= 800) ||
                    (obstruction.Width <= 600 && bValue < 450))
                {
                    // Example: D = 500 mm, depth 700 mm and B = 120 mm give A = 300 + 120 = 420
                    // mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 10.3.6.1.4(b) and A≥ (D-200) + B" +
                         $"\nD = {obstruction.Width} mm" +
                         $"\nB = {bValue} mm" +
                         $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                         $"\nA ≥ {obstruction.Width - 200 + bValue} mm";

                    return true;
                }
            }
            // On false, result carries only the CanMitigate type, and NFPARule falls through to
            // the table.
            return false;
        }

        /// <summary>
        /// Checks to see if it can be ignore based
        /// on sect. 11.3.6.1.3
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult resutl)
        {
            resutl = new NFPAResult()
            {
                NFPA_Section = "Fig 10.3.6.1.6",
                A = 0,
                RuleType = RuleType.CanIgnore
            };

            // The criterion text is appended before the test in both units, so it is present even
            // when the method returns false.
            if (StandardData.Unit == Unit.English)
            {
                resutl.NFPA_Section += $"\nD ≤ 24 in and obstruction depth ≤ 24 in";
                // Both limits must hold. For example, width 20 in with depth 26 in returns false.
                return obstruction.Width <= 24 && obstruction.Depth <= 24;
            }
            else
            {
                resutl.NFPA_Section += $"\nD ≤ 600 mm and obstruction depth ≤ 600 mm";
                return obstruction.Width <= 600 && obstruction.Depth <= 600;
            }
        }

        /// <summary>
        /// gets the Beam rule table result for 
        /// sect. 11.3.6.1.3 and sidewall spray
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable
            };
            switch (StandardData.Unit)
            {
                case Unit.Metric:
                    // Metric rows are (lower, upper] bands from 25 to 350 mm. B of 0 or less, or B
                    // above 350 mm, reaches PendentRequired.
                    if (b > 0 && b <= 25)
                    {
                        result.A = 1200;
                    }
                    else if (b > 25 && b <= 50)
                    {
                        result.A = 1500;
                    }
                    else if (b > 50 && b <= 75)
                    {
                        result.A = 1700;
                    }
                    else if (b > 75 && b <= 100)
                    {
                        result.A = 1800;
                    }
                    else if (b > 100 && b <= 150)
                    {
                        result.A = 2000;
                    }
                    else if (b > 150 && b <= 175)
                    {
                        result.A = 2100;
                    }
                    else if (b > 175 && b <= 225)
                    {
                        result.A = 2300;
                    }
                    else if (b > 225 && b <= 275)
                    {
                        result.A = 2400;
                    }
                    else if (b > 275 && b <= 350)
                    {
                        result.A = 2600;
                    }
                    else
                    {
                        // A is set far above any row and the type becomes PendentRequired, so A by
                        // itself is not a usable distance.
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    result.NFPA_Section = $"Table 10.3.6.1.3(a)";
                    break;
                case Unit.English:
                    // B of exactly 2 is taken by the (1, 2] row, so the following ">= 2" row in
                    // effect covers (2, 3].
                    if (b > 0 && b <= 1)
                        result.A = 4;
                    else if (b > 1 && b <= 2)
                        result.A = 5;
                    else if (b >= 2 && b <= 3)
                        result.A = 5.5;
                    else if (b > 3 && b <= 4)
                        result.A = 6;
                    else if (b > 4 && b <= 6)
                        result.A = 6.5;
                    else if (b > 6 && b <= 7)
                        result.A = 7;
                    else if (b > 7 && b <= 9)
                        result.A = 7.5;
                    else if (b > 9 && b <= 11)
                        result.A = 8;
                    else if (b > 11 && b <= 14)
                        result.A = 8.5;
                    else
                    {
                        result.A = 1.382840872971012e+307;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    // The multiplication by 12 runs after every branch. The 8.5 row becomes 102,
                    // and the PendentRequired value stays finite.
                    result.A *= 12;
                    result.NFPA_Section = $"Table 10.3.6.1.3(b)";
                    break;
                default:
                    break;
            }

            return result;
        }
    }
}
