/*
 * Works out the minimum distance A from a standard spray pendent sprinkler to an obstruction,
 * using width D and clearance B in the unit system of StandardData.Unit. Runner and runner-tee
 * obstructions go straight to the banded table. Other obstructions try the ignore test, then the
 * (D − offset) + B formula, then the table, and the first step that accepts the case supplies the
 * NFPAResult. The flow matches the residential pendent rule, but this table has more,
 * wider-ranging bands, and its lowest band starts above zero.
 */
using System;
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class StandardSprayPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            NFPAResult result = new NFPAResult();
            // For runner types the width tests are skipped, and A comes from B only.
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
        /// A narrow obstruction and a large clearance are both needed: D ≤ 24 in with b ≥ 18 in, or
        /// D ≤ 600 mm with b ≥ 450 mm.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult()
                        { NFPA_Section = "Fig 8.6.5.1.2(c)", A = 0, RuleType = global::StandardUtils.RuleType.CanIgnore };

            if (StandardData.Unit == Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 24 in and B ≥ 18 in";
                return (obstruction.Width <= 24 && b >= 18);
            }

            result.NFPA_Section += "\nD ≤ 600 mm in and B ≥ 450 mm";
            return (obstruction.Width <= 600 && b >= 450);
        }

        /// <summary>
        /// Takes the cases CanIgnore rejects, up to 30 in (750 mm) wide: either wider than the
        /// ignore limit, or narrow with B under the clearance limit. Wider obstructions return
        /// false and reach the table.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult()
            { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.Imperial)
            {
                if ((obstruction.Width > 24 && obstruction.Width <= 30) || (obstruction.Width <= 24 && bValue < 18))
                {
                    // D = 26 and B = 20 give A = 38 in. A is rounded to two decimals, while the
                    // last text line shows the unrounded sum.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section =
                        $"Fig 8.6.5.1.2(b) and A≥ (D-8) + B\n" +
                        $"D = {obstruction.Width} in\n" +
                        $"B = {bValue} in\n" +
                        $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                        $"A ≥ {obstruction.Width - 8 + bValue} in";

                    return true;
                }
            }
            else
            {
                if ((obstruction.Width > 600 && obstruction.Width <= 750) || (obstruction.Width <= 600 && bValue < 450))
                {
                    // D = 650 and B = 300 give A = 750.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section =
                        $"Fig 8.6.5.1.2(b) and A≥ (D-200) + B\n" +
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
        /// The bands exclude their lower limit and include their upper one, starting above zero, so
        /// b = 0 or any negative b takes the last branch and is marked PendentRequired.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            NFPAResult result = new NFPAResult()
            { RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.6.5.1.2" };

            if (StandardData.Unit == Unit.Imperial)//imperial
            {
                // Imperial b = 10 falls in the 9.5–12 band, giving 3.5, which is scaled to 42
                // below.
                if (b > 0 && b <= 2.5)
                    result.A = 1;
                else if (b > 2.5 && b <= 3.5)
                    result.A = 1.5;
                else if (b > 3.5 && b <= 5.5)
                    result.A = 2;
                else if (b > 5.5 && b <= 7.5)
                    result.A = 2.5;
                else if (b > 7.5 && b <= 9.5)
                    result.A = 3;
                else if (b > 9.5 && b <= 12)
                    result.A = 3.5;
                else if (b > 12 && b <= 14)
                    result.A = 4;
                else if (b > 14 && b <= 16.5)
                    result.A = 4.5;
                else if (b > 16.5 && b <= 18)
                    result.A = 5;
                else if (b > 18 && b <= 20)
                    result.A = 5.5;
                else if (b > 20 && b <= 24)
                    result.A = 6;
                else if (b > 24 && b <= 30)
                    result.A = 6.5;
                else if (b > 30 && b <= 35)
                    result.A = 7;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                result.A *= 12;
            }
            else //Metric standard takes mm for 'B' clear distance
            {
                // Metric b = 400 falls in the 350–420 band and gives A = 1400, returned without
                // scaling.
                if (b > 0 && b <= 65)
                    result.A = 300;
                else if (b > 65 && b <= 90)
                    result.A = 450;
                else if (b > 90 && b <= 140)
                    result.A = 600;
                else if (b > 140 && b <= 190)
                    result.A = 750;
                else if (b > 190 && b <= 240)
                    result.A = 900;
                else if (b > 240 && b <= 300)
                    result.A = 1100;
                else if (b > 300 && b <= 350)
                    result.A = 1200;
                else if (b > 350 && b <= 420)
                    result.A = 1400;
                else if (b > 420 && b <= 450)
                    result.A = 1500;
                else if (b > 450 && b <= 510)
                    result.A = 1700;
                else if (b > 510 && b <= 600)
                    result.A = 1800;
                else if (b > 600 && b <= 750)
                    result.A = 2000;
                else if (b > 750 && b <= 875)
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
