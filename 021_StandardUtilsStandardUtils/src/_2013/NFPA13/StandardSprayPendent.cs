/*
 * Finds the required distance A between a standard spray pendent sprinkler and an obstruction.
 * Columns and beams go straight to the banded table. Other obstructions are first offered to
 * CanIgnore, which returns a zero distance for narrow obstructions with a large enough b. They are
 * then offered to CanMitigateBasedOnFormula, which computes A = (D − 8 in) + b or (D − 200 mm) + b
 * over a limited width range. The table is used only after both decline. Each step rereads
 * StandardData.Unit and treats anything other than English as millimetres.
 */
using PelnoFen.Enums;
using System;

namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class StandardSprayPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction , double b)
        {
            NFPAResult NFPA_Result = new NFPAResult();

            // The type check comes first, so columns and beams never get the zero-distance or
            // formula result, whatever their width.
            if (obstruction.Type == ObstructionType.Column || obstruction.Type == ObstructionType.Beam)
            { 
                return GrabBeamRuleResult(b);
            }

            // Order matters here. CanIgnore handles widths up to 24 in with b ≥ 18 in, and the
            // formula handles widths up to 24 in with b < 18 in, so together they cover every
            // narrow obstruction. Widths above 30 in (800 mm in metric) reach the table.
            bool CanIgnore1 = CanIgnore(obstruction, b, out NFPA_Result);
            if (CanIgnore1) { return NFPA_Result; }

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
                NFPA_Section = "Fig 8.6.5.1.2(c)",

            };

            bool return_val = false;
            if(StandardData.Unit == Unit.English) 
            {


                // The section text records D and B whether the test passes or not; it is only seen
                // when true is returned.
                return_val = (obstruction.Width <= 24) && (b >= 18);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} in" +
                                            "\nB = " + $"{b} in" +
                                            "\nD ≤ 24 in and B ≥ 18 in");

            }
            else
            {
               
                return_val = (obstruction.Width <= 609.6) && (b >= 457.2);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} mm" +
                                            "\nB = " + $"{b} mm" +
                                            "\nD ≤ 609.6 mm and B ≥ 457.2 mm");

            }

            return return_val;
        }


        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate};

            if (StandardData.Unit == Unit.English)
            {
                // Because && binds tighter than ||, this means a width above 24 up to 30 for any
                // b, or a width up to 24 with b below 18. For example, width 20 in and b 6 in give
                // A = 20 − 8 + 6 = 18 in.
                if ((obstruction.Width > 24 && obstruction.Width <= 30) || (obstruction.Width <= 24) && b < 18) 
                {
                    result.A = Math.Round(obstruction.Width - 8 + b , 2);
                    result.NFPA_Section = $"Fig 8.6.5.1.2(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {b} in\n" +
                        $"A ≥ ({obstruction.Width} - 8) + {b} in\n" +
                        $"A ≥ {obstruction.Width - 8 + b} in" ;
                    return true;
                }
            }
            else
            {
                if((obstruction.Width > 609.6 && obstruction.Width <= 800) || (obstruction.Width <= 609.6 && b < 457.2))
                {
                    // For example, width 500 mm and b 150 mm give A = 500 − 200 + 150 = 450 mm.
                    // The section text shows the sum before rounding.
                    result.A = Math.Round(obstruction.Width - 200 + b , 2);
                    result.NFPA_Section = $"Fig 8.6.5.1.2(b) and A≥ (D-200) + B\n" +
                        $"D = {obstruction.Width} mm\n" +
                        $"B = {b} mm\n" +
                        $"A ≥ ({obstruction.Width} - 200) + {b} mm\n" +
                        $"A ≥ {obstruction.Width - 200 + b} mm";
                    return true;
                }

            }
            return false;
        }
        /// <summary>
        /// Both unit branches start their first band at b &gt; 0, so b = 0 or a negative b falls to
        /// the PendentRequired branch.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b) 
        {
            NFPAResult nfpaResult = new NFPAResult()
            {
                NFPA_Section = "Table 8.6.5.1.2",
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Unit.English)
            {
                // English example: b = 10 in lies in the band above 9.5 up to 12, giving 3.5 ft,
                // which the multiplication below turns into 42 in.
                if (b > 0 && b <= 2.5)
                {
                    nfpaResult.A = 1.0;
                }
                else if (b > 2.5 && b <= 3.5)
                {
                    nfpaResult.A = 1.5;
                }
                else if (b > 3.5 && b <= 5.5)
                {
                    nfpaResult.A = 2.0;
                }
                else if (b > 5.5 && b <= 7.5)
                {
                    nfpaResult.A = 2.5;
                }
                else if (b > 7.5 && b <= 9.5)
                {
                    nfpaResult.A = 3.0;
                }
                else if (b > 9.5 && b <= 12)
                {
                    nfpaResult.A = 3.5;
                }
                else if (b > 12 && b <= 14)
                {
                    nfpaResult.A = 4.0;
                }
                else if (b > 14 && b <= 16.5)
                {
                    nfpaResult.A = 4.5;
                }
                else if (b > 16.5 && b <= 18)
                {
                    nfpaResult.A = 5.0;
                }
                else if (b > 18 && b <= 20)
                {
                    nfpaResult.A = 5.5;
                }
                else if (b > 20 && b <= 24)
                {
                    nfpaResult.A = 6.0;
                }
                else if (b > 24 && b <= 30)
                {
                    nfpaResult.A = 6.5;
                }
                else if (b > 30 && b <= 35)
                {
                    nfpaResult.A = 7.0;
                }
                else
                {
                    nfpaResult.A = 1.382840872971012e+307;
                    nfpaResult.RuleType = RuleType.PendentRequired;
                }
                // Converts feet to inches for every English outcome, including the PendentRequired
                // one.
                nfpaResult.A *= 12;
            }
            else
            {
                // SI bands are already in millimetres and are not scaled. For example, b = 400 mm
                // lies in the band above 355.6 up to 419.1 and gives 1371.6 mm.
                if (b > 0 && b <= 63.5)
                {
                    nfpaResult.A = 304.8;
                }
                else if (b > 63.5 && b <= 88.9)
                {
                    nfpaResult.A = 457.2;
                }
                else if (b > 88.9 && b <= 139.7)
                {
                    nfpaResult.A = 609.6;
                }
                else if (b > 139.7 && b <= 190.5)
                {
                    nfpaResult.A = 762.0;
                }
                else if (b > 190.5 && b <= 241.3)
                {
                    nfpaResult.A = 914.4;
                }
                else if (b > 241.3 && b <= 304.8)
                {
                    nfpaResult.A = 1066.8;
                }
                else if (b > 304.8 && b <= 355.6)
                {
                    nfpaResult.A = 1219.2;
                }
                else if (b > 355.6 && b <= 419.1)
                {
                    nfpaResult.A = 1371.6;
                }
                else if (b > 419.1 && b <= 457.2)
                {
                    nfpaResult.A = 1524.0;
                }
                else if (b > 457.2 && b <= 508)
                {
                    nfpaResult.A = 1676.4;
                }
                else if (b > 508 && b <= 609.6)
                {
                    nfpaResult.A = 1828.8;
                }
                else if (b > 609.6 && b <= 762)
                {
                    nfpaResult.A = 1981.2;
                }
                else if (b > 762 && b <= 889)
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
