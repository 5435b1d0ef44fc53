/*
 * Rules on an obstruction near a standard spray pendent sprinkler and returns an NFPAResult
 * holding the rule type, the required distance A and the section text. NFPARule routes cable trays
 * straight to the table. Other obstructions try CanIgnore, then CanMitigateBasedOnFormula, which
 * covers only a narrow width band just above the ignore limit, then GrabBeamRuleResult. Every
 * helper reads the shared StandardData.Unit setting, and Width is used as D. The table here
 * reaches B values up to 35 in or 875 mm.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2025.NFPA13
{
    internal class StandardSprayPendent
    {
        /// <summary>
        /// The first helper that succeeds wins. An obstruction wider than 30 in or 750 mm fails
        /// both size checks and gets the table result for B.
        /// </summary>
        public static NFPAResult NFPARule(
            IObstruction obstruction,
            double bValue)
        {
            // Cable trays skip the size checks, so even a narrow tray gets a table distance rather
            // than A = 0.
            if (obstruction.Type == Enums.ObstructionType.CABLE_TRAY ||
                obstruction.Type == Enums.ObstructionType.CABLE_TRAY_VERTICAL)
            {
                return GrabBeamRuleResult(bValue);
            }

            if (CanIgnore(obstruction, bValue, out NFPAResult result))
            {
                return result;
            }

            //Second Try go formular - 10.2.8.2(b)
            if (CanMitigateBasedOnFormula(
                obstruction,
                bValue,
                out result))
            {
                return result;
            }

            //Third fetch from table - 10.2.8.2(a)
            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// Fills output before testing, so the out value always carries the CanIgnore record and
        /// the applied limit. The width limit is inclusive, and any unit other than Imperial uses
        /// millimetres.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult output)
        {
            output = new NFPAResult()
            {
                NFPA_Section = "Fig 10.2.8.2(c)",
                A = 0.0,
                RuleType = RuleType.CanIgnore
            };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                output.NFPA_Section += "\nD ≤ 24 in";
                return obstruction.Width <= 24;
            }
            output.NFPA_Section += "\nD ≤ 600 mm";
            return obstruction.Width <= 600;
        }

        /// <summary>
        /// Accepts only widths above the ignore limit and up to the upper bound: over 24 up to 30
        /// in, or over 600 up to 750 mm. Outside that band it returns false with only RuleType set
        /// on result.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(
            IObstruction obstruction,
            double bValue,
            out NFPAResult result)
        {
            result = new NFPAResult() { RuleType = RuleType.CanMitigate };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30)
                {
                    // Example: D = 27 in and B = 5 in give A = 19 + 5 = 24 in, rounded to two
                    // places; the last text line prints the unrounded sum.
                    result.A = Math.Round((obstruction.Width - 8) + bValue, 2);
                    result.NFPA_Section = $"Fig 10.2.8.2(b) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {bValue} in" +
                        $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in" +
                        $"\nA ≥ {(obstruction.Width - 8) + bValue} in";
                    return true;
                }

            }
            else
            {
                if (obstruction.Width > 600 && obstruction.Width <= 750)
                {
                    // Example: D = 650 mm and B = 120 mm give A = 450 + 120 = 570 mm.
                    result.A = Math.Round((obstruction.Width - 200) + bValue, 2);
                    result.NFPA_Section = $"Fig 10.2.8.2(b) and A≥ (D-200) + B" +
                        $"\nD = {obstruction.Width} mm" +
                        $"\nB = {bValue} mm" +
                        $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                        $"\nA ≥ {(obstruction.Width - 200) + bValue} mm";
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Banded lookup from B to A, with each band open below and closed above. For example, B =
        /// 2.5 in gives 1 and B = 2.6 in gives 1.5, before scaling. B of zero or less, NaN, or
        /// above 35 in or 875 mm goes to the final else.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            double output;
            NFPAResult result = new NFPAResult
            {
                RuleType = RuleType.BeamRuleTable
            };
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (b > 0 && b <= 2.5)
                {
                    output = 1;
                }
                else if (b > 2.5 && b <= 3.5)
                {
                    output = 1.5;
                }
                else if (b > 3.5 && b <= 5.5)
                {
                    output = 2;
                }
                else if (b > 5.5 && b <= 7.5)
                {
                    output = 2.5;
                }
                else if (b > 7.5 && b <= 9.5)
                {
                    output = 3;
                }
                else if (b > 9.5 && b <= 12)
                {
                    output = 3.5;
                }
                else if (b > 12 && b <= 14)
                {
                    output = 4;
                }
                else if (b > 14 && b <= 16.5)
                {
                    output = 4.5;
                }
                else if (b > 16.5 && b <= 18)
                {
                    output = 5;
                }
                else if (b > 18 && b <= 20)
                {
                    output = 5.5;
                }
                else if (b > 20 && b <= 24)
                {
                    output = 6;
                }
                else if (b > 24 && b <= 30)
                {
                    output = 6.5;
                }
                else if (b > 30 && b <= 35)
                {
                    output = 7;
                }
                else
                {
                    // This large finite value is set with PendentRequired and stays finite after
                    // the ×12 below.
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Scales imperial values by 12 into inches. For example, B = 10 in lands in the
                // 9.5–12 band, so A = 3.5 × 12 = 42 in.
                output *= 12;
                result.NFPA_Section = "Table 10.2.8.2(a)";
            }
            else
            {
                //0mm > dist ≤ 65mm => 300mm
                if (b > 0 && b <= 65)
                {
                    output = 300;
                }
                //65mm > dist ≤ 90mm => 450mm
                else if (b > 65 && b <= 90)
                {
                    output = 450;
                }
                //90mm > dist ≤ 140mm => 600mm
                else if (b > 90 && b <= 140)
                {
                    output = 600;
                }
                //140mm > dist ≤ 190mm => 750mm
                else if (b > 140 && b <= 190)
                {
                    output = 750;
                }
                //190mm > dist ≤ 240mm => 900mm
                else if (b > 190 && b <= 240)
                {
                    output = 900;
                }
                //240mm > dist ≤ 300mm => 1100mm
                else if (b > 240 && b <= 300)
                {
                    output = 1100;
                }
                //300mm > dist ≤ 350mm => 1200mm
                else if (b > 300 && b <= 350)
                {
                    output = 1200;
                }
                //350mm > dist ≤ 420mm => 1400mm
                else if (b > 350 && b <= 420)
                {
                    output = 1400;
                }
                //420mm > dist ≤ 450mm => 1500mm
                else if (b > 420 && b <= 450)
                {
                    output = 1500;
                }
                //450mm > dist ≤ 510mm => 1700mm
                else if (b > 450 && b <= 510)
                {
                    output = 1700;
                }
                //510mm > dist ≤ 600mm => 1800mm
                else if (b > 510 && b <= 600)
                {
                    output = 1800;
                }
                //600mm > dist ≤ 750mm => 2000mm
                else if (b > 600 && b <= 750)
                {
                    output = 2000;
                }
                //750mm > dist ≤ 875mm => 2100mm
                else if (b > 750 && b <= 875)
                {
                    output = 2100;
                }
                else
                {
                    output = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }
                // The SI branch returns millimetres directly, without scaling.
                result.NFPA_Section = "Table 10.2.8.2(b)";
            }

            // A is assigned once here for every band, including PendentRequired.
            result.A = output;
            return result;
        }
    }
}
