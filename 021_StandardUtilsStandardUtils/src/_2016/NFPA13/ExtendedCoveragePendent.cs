/*
 * Decides how an extended coverage pendent sprinkler deals with an obstruction, trying three
 * outcomes in order. Soffits go straight to the beam rule table. Any other obstruction is first
 * checked for being ignorable, then for the D-and-B formula, and only then falls to the table.
 * Each check fills its own NFPAResult through an out parameter, and each helper reads the shared
 * StandardData.Unit to pick inch or millimetre limits, so the unit must be set before NFPARule is
 * called.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class ExtendedCoveragePendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // Both soffit types skip the ignore and formula checks, which depend on the
            // obstruction width D.
            if (obstruction.Type is ObstructionType.Soffit or ObstructionType.AdjacentSoffit)
            {
                return GrabBeamRuleResult(bValue);
            }

            // Ignore is tested first because the formula's second case also covers D ≤ 24 in.
            // Together the two checks answer for every D up to 30 in (750 mm), so only wider
            // non-soffit obstructions reach the table below.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }

            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }

            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// Returns true when D ≤ 24 in and B ≥ 18 in (600 mm and 450 mm in metric). The result,
        /// with A = 0 and the limits appended to the section text, is built before the test, so it
        /// is handed back even when the test fails.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult output)
        {
            output = new NFPAResult
            {
                RuleType = RuleType.CanIgnore,
                A = 0,
                NFPA_Section = $"Fig 8.8.5.1.2(c)"
            };

            if (StandardData.Unit == Unit.Inch)
            {
                output.NFPA_Section += $"\nD ≤ 24 in and B ≥ 18 in";
                return (obstruction.Width <= 24) && (b >= 18);
            }
            else
            {
                output.NFPA_Section += $"\nD ≤ 600 mm and B ≥ 450 mm";
                return (obstruction.Width <= 600) && (b >= 450);
            }
        }

        /// <summary>
        /// Returns true in two cases: D over 24 and up to 30 in, or D up to 24 in with B under 18
        /// in (600, 750 and 450 mm in metric). When true, A = D − 8 + B in inches or D − 200 + B in
        /// millimetres.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult { RuleType = RuleType.CanMitigate };
            bool mitigated = false;

            if (StandardData.Unit == Unit.Inch)
            {
                mitigated = ((obstruction.Width > 24) && (obstruction.Width <= 30)) ||
                            ((obstruction.Width <= 24) && (bValue < 18));

                if (mitigated)
                {
                    // A is rounded to two decimals, while the text below shows the unrounded sum.
                    // For example, D = 26 and B = 4 give A = 26 − 8 + 4 = 22.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section = $"Fig 8.8.5.1.2(b) and A≥ (D-8) + B"
                                          + $"\nD = {obstruction.Width} in"
                                          + $"\nB = {bValue} in"
                                          + $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in"
                                          + $"\nA ≥ {obstruction.Width - 8 + bValue} in";
                }
            }
            else
            {
                mitigated = ((obstruction.Width > 600) && (obstruction.Width <= 750)) ||
                            ((obstruction.Width <= 600) && (bValue < 450));

                if (mitigated)
                {
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section = $"Fig 8.8.5.1.2(b) and A≥ (D-200) + B"
                                          + $"\nD = {obstruction.Width} mm"
                                          + $"\nB = {bValue} mm"
                                          + $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm"
                                          + $"\nA ≥ {obstruction.Width - 200 + bValue} mm";
                }
            }

            // On false, the result carries only RuleType CanMitigate; A and the section text are
            // not assigned here.
            return mitigated;
        }

        private static NFPAResult GrabBeamRuleResult(double bValue)
        {
            NFPAResult result = new NFPAResult
            {
                RuleType = RuleType.BeamRuleTable,
                NFPA_Section = "Table 8.8.5.1.2"
            };

            if (StandardData.Unit == Unit.Inch)
            {
                // Every band, including the first, is open at its lower end, so a B of 0 or less
                // matches nothing and reaches the PendentRequired branch.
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
                else if ((bValue > 14) && (bValue <= 15))
                {
                    result.A = 8;
                }
                else if ((bValue > 15) && (bValue <= 17))
                {
                    result.A = 8.5;
                }
                else if ((bValue > 17) && (bValue <= 19))
                {
                    result.A = 9;
                }
                else if ((bValue > 19) && (bValue <= 21))
                {
                    result.A = 9.5;
                }
                else
                {
                    // Covers B above 21 in: RuleType turns to PendentRequired and A takes a fixed
                    // constant.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Converts feet to inches for the whole inch branch. For example, B = 8 sits in
                // (7, 9] and returns 6 × 12 = 72.
                result.A *= 12;
            }
            else
            {
                // Millimetre bands use the same open lower end. For example, B = 300 sits in (275,
                // 350] and returns 2100 unscaled, and B above 525 is PendentRequired.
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
                else if ((bValue > 350) && (bValue <= 375))
                {
                    result.A = 2400;
                }
                else if ((bValue > 375) && (bValue <= 425))
                {
                    result.A = 2600;
                }
                else if ((bValue > 425) && (bValue <= 475))
                {
                    result.A = 2700;
                }
                else if ((bValue > 475) && (bValue <= 525))
                {
                    result.A = 2900;
                }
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
