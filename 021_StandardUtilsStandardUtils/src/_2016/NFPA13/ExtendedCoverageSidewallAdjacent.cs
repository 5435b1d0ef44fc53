/*
 * Works out how an extended coverage sidewall sprinkler treats an obstruction, testing three
 * outcomes in turn. NFPARule tries ignoring the obstruction, then the D-and-B formula, then the
 * beam rule table, and returns the first result that applies. The first two checks use width D
 * alone to decide, and B only enters the formula value and the table. Each helper reads the shared
 * StandardData.Unit for its limits.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class ExtendedCoverageSidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // Ignore depends on D alone here: any obstruction no wider than 24 in (600 mm) returns
            // A = 0, whatever B is.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }

            // Reached only when D is above 24 in, so the formula covers D up to 30 in (750 mm) and
            // anything wider falls through to the table.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }

            result = GrabBeamRuleResultForAdjSoffit(obstruction, bValue);

            return result;
        }

        private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult
            {
                A = 0,
                NFPA_Section = "Fig 8.9.5.1.4(c)",
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.Inch)
            {
                result.NFPA_Section += $"\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }
            else
            {
                result.NFPA_Section += $"\nD ≤ 600 mm";
                return obstruction.Width <= 600;
            }
        }

        /// <summary>
        /// True only for D in (24, 30] in or (600, 750] mm. Then A = D − 8 + B or D − 200 + B,
        /// rounded to two decimals for A but shown unrounded in the section text.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult{ RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.Inch)
            {
                if ((obstruction.Width > 24) && (obstruction.Width <= 30))
                {
                    // For example, D = 28 and B = 6 give A = 28 − 8 + 6 = 26 in.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section = $"Fig 8.9.5.1.4(b) and A ≥ (D-8) + B\n"
                                          + $"D = {obstruction.Width} in\n"
                                          + $"B = {bValue} in\n"
                                          + $"A ≥ ({obstruction.Width}- 8) + {bValue} in\n"
                                          + $"A ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else if ((obstruction.Width > 600) && (obstruction.Width <= 750))
            {
                result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                result.NFPA_Section = $"Fig 8.9.5.1.4(b) and A ≥ (D-200) + B\n"
                                      + $"D = {obstruction.Width} mm\n"
                                      + $"B = {bValue} mm\n"
                                      + $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n"
                                      + $"A ≥ {obstruction.Width - 200 + bValue} mm";
                return true;
            }

            // On false, the out result has only RuleType set; the caller replaces it with the
            // table result.
            return false;
        }

        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult 
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 8.9.5.1.4"
            };

            // This lookup tests for Millimeter first, so any unit other than Millimeter uses the
            // inch bands.
            if (StandardData.Unit == Unit.Millimeter)
            {
                // Bands are open at the lower end, so B = 0 is not in the first band and ends as
                // PendentRequired, as does B over 350 mm.
                if ((bValue > 0) && (bValue <= 25))
                {
                    result.A = 450;
                }
                else if ((bValue > 25) && (bValue <= 75))
                {
                    result.A = 900;
                }
                else if ((bValue > 75) && (bValue <= 125))
                {
                    result.A = 1200;
                }
                else if ((bValue > 125) && (bValue <= 175))
                {
                    result.A = 1400;
                }
                else if ((bValue > 175) && (bValue <= 225))
                {
                    result.A = 1800;
                }
                else if ((bValue > 225) && (bValue <= 275))
                {
                    result.A = 2000;
                }
                else if ((bValue > 275) && (bValue <= 350))
                {
                    result.A = 2100;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                if ((bValue > 0) && (bValue <= 1))
                {
                    result.A = 1.5;
                }
                else if ((bValue > 1) && (bValue <= 3))
                {
                    result.A = 3;
                }
                else if ((bValue > 3) && (bValue <= 5))
                {
                    result.A = 4;
                }
                else if ((bValue > 5) && (bValue <= 7))
                {
                    result.A = 4.5;
                }
                else if ((bValue > 7) && (bValue <= 9))
                {
                    result.A = 6;
                }
                else if ((bValue > 9) && (bValue <= 11))
                {
                    result.A = 6.5;
                }
                else if ((bValue > 11) && (bValue <= 14))
                {
                    result.A = 7;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Inch values are feet scaled to inches. For example, B = 10 sits in (9, 11] and
                // returns 6.5 × 12 = 78; B over 14 in is PendentRequired.
                result.A *= 12;
            }

            return result;
        }
    }
}
