/*
 * Computes the minimum distance A between a residential pendent sprinkler and an obstruction,
 * given a distance b. NFPARule sends columns and beams straight to the banded table. Other
 * obstructions go through three stages in order: CanIgnore returns a zero distance when the
 * obstruction is narrow and b is large enough, CanMitigateBasedOnFormula computes A from width and
 * b over a limited width range, and the table lookup runs only if both decline. Every stage reads
 * the shared StandardData.Unit and treats any value other than English as millimetres.
 */
using System;
using PelnoFen.Enums;
namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class ResidentialPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            NFPAResult NFPA_Result = new NFPAResult();

            // Columns and beams skip the ignore and formula checks entirely. Even a narrow column
            // with a large b therefore gets a table distance rather than zero.
            if (obstruction.Type == ObstructionType.Column || obstruction.Type == ObstructionType.Beam)
            {
                return GrabBeamRuleResult(b);
            }

            bool CanIgnore1 = CanIgnore(obstruction, b, out NFPA_Result);
            if (CanIgnore1) { return NFPA_Result; }

            // The formula stage runs after CanIgnore. Its narrow-width case only covers b below
            // the ignore threshold, so the two never both succeed. Widths above the formula range
            // fall through to the table.
            bool CanMitigate;
            CanMitigate = CanMitigateBasedOnFormula(obstruction, b, out NFPA_Result);
            if (CanMitigate) { return NFPA_Result; }

            return GrabBeamRuleResult(b);
        }

        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult nfpaResult)
        {
            nfpaResult = new NFPAResult()
            {
                RuleType = RuleType.CanIgnore,
                A = 0.0,
                NFPA_Section = "Fig 8.10.6.1.2(c)",

            };

            bool return_val = false;
            if (StandardData.Unit == Unit.English)
            {


                // For widths up to 24 in, this test and the formula's narrow case split on b: b =
                // 18 is ignored, while b = 17.9 goes to the formula.
                return_val = (obstruction.Width <= 24) && (b >= 18);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} in" +
                                            "\nB = " + $"{b} in" +
                                            "\nD ≤ 24 in and B ≥ 18 in");

            }
            else
            {

                // 609.6 mm and 457.2 mm equal 24 in and 18 in, matching the inch branch.
                return_val = (obstruction.Width <= 609.6) && (b >= 457.2);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} mm" +
                                            "\nB = " + $"{b} mm" +
                                            "\nD ≤ 609.6 mm and B ≥ 457.2 mm");

            }

            return return_val;
        }
        
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.English)
            {
                // && binds tighter than ||, so this reads as a width above 24 up to 30 for any b,
                // or a width up to 24 with b below 18. For example, width 26 in and b 10 in give A
                // = 26 − 8 + 10 = 28 in.
                if ((obstruction.Width > 24 && obstruction.Width <= 30) || (obstruction.Width <= 24) && b < 18)
                {
                    // A is rounded to two decimals, but the section text below prints the
                    // unrounded sum.
                    result.A = Math.Round(obstruction.Width - 8 + b, 2);
                    result.NFPA_Section = $"Fig 8.10.6.1.2(b) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {b} in" +
                        $"\nA ≥ ({obstruction.Width} - 8) + {b} in" +
                        $"\nA ≥ {obstruction.Width - 8 + b} in";
                    return true;
                }
            }
            else
            {
                // This is the same split as the inch branch, with 200 mm in place of 8 in. For
                // example, width 700 mm and b 100 mm give A = 700 − 200 + 100 = 600 mm.
                if ((obstruction.Width > 609.6 && obstruction.Width <= 800) || (obstruction.Width <= 609.6 && b < 457.2))
                {
                    result.A = Math.Round(obstruction.Width - 200 + b, 2);
                    result.NFPA_Section = $"Fig 8.10.6.1.2(b) and A≥ (D-200) + B" +
                        $"\nD = {obstruction.Width} mm" +
                        $"\nB = {b} mm" +
                        $"\nA ≥ ({obstruction.Width} - 200) + {b} mm" +
                        $"\nA ≥ {obstruction.Width - 200 + b} mm";
                    return true;
                }

            }
            // On false, result holds only RuleType.CanMitigate, and NFPARule does not use it.
            return false;
        }
        /// <summary>
        /// English bands are in feet and are scaled to inches at the end; SI bands are already in
        /// millimetres and are not scaled. For example, b = 4 in gives 4.0 ft, so A = 48 in, and b
        /// = 100 mm gives 1219.2 mm.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult nfpaResult;
            if (StandardData.Unit == Unit.English)
            {
                nfpaResult = new NFPAResult()
                {
                    NFPA_Section = "Table 8.10.6.1.2",
                    RuleType = RuleType.BeamRuleTable
                };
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
                    nfpaResult.A = double.MaxValue;
                    nfpaResult.RuleType = RuleType.PendentRequired;
                }
                nfpaResult.A *= 12;
            }
            else
            {
                nfpaResult = new NFPAResult()
                {
                    NFPA_Section = "Table 8.10.6.1.2",
                    RuleType = RuleType.BeamRuleTable
                };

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
