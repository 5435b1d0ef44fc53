/*
 * Decides how a residential pendent sprinkler deals with an obstruction. Soffits go straight to
 * the beam rule table, other obstructions up to a set width get a formula-based distance, and
 * wider ones fall back to the table. Unlike the extended coverage pendent rule, there is no ignore
 * step. Both helpers read the shared StandardData.Unit to pick inch or millimetre limits.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13D
{
    internal class ResidentialPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // Soffits bypass the width-based formula and are answered by the table, whatever their
            // width.
            if (obstruction.Type is ObstructionType.Soffit or ObstructionType.AdjacentSoffit)
            {
                return GrabBeamRuleResult(bValue);
            }

            // Formula first: any non-soffit obstruction up to 30 in (750 mm) wide returns here, so
            // only wider ones reach the table.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out result))
            {
                return result;
            }

            return GrabBeamRuleResult(bValue);
        }

        /// <summary>
        /// The only condition is D ≤ 30 in or D ≤ 750 mm. B does not affect the decision, only the
        /// value A = D − 8 + B or D − 200 + B.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult { RuleType = RuleType.CanMitigate };

            if (StandardData.Unit == Unit.Inch)
            {
                if (obstruction.Width <= 30)
                {
                    // A is rounded to two places, while the text shows the raw sum. For example, D
                    // = 20 and B = 3 give A = 20 − 8 + 3 = 15 in.
                    result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
                    result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-8) + B"
                                          + $"\nD = {obstruction.Width} in"
                                          + $"\nB = {bValue} in"
                                          + $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in"
                                          + $"\nA ≥ {obstruction.Width - 8 + bValue} in";
                    return true;
                }
            }
            else
            {
                if (obstruction.Width <= 750)
                {
                    // Metric example: D = 600 and B = 100 give A = 600 − 200 + 100 = 500 mm.
                    result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
                    result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-200) + B"
                                          + $"\nD = {obstruction.Width} mm"
                                          + $"\nB = {bValue} mm"
                                          + $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm"
                                          + $"\nA ≥ {obstruction.Width - 200 + bValue} mm";
                    return true;
                }
            }

            // False leaves the out result with RuleType CanMitigate only; the caller discards it.
            return false;
        }

        private static NFPAResult GrabBeamRuleResult(double b)
        {
            var result = new NFPAResult
            {
                NFPA_Section = "Table 8.2.5.3.2",
                RuleType = RuleType.BeamRuleTable,
            };

            // The first band takes B = 0; a negative B lands in the else branch and reports a
            // pendent as required.
            if (StandardData.Unit == Unit.Inch)
            {
                if ((b >= 0) && (b <= 1))
                {
                    result.A = 1.5;
                }
                else if ((b > 1) && (b <= 3))
                {
                    result.A = 3;
                }
                else if ((b > 3) && (b <= 5))
                {
                    result.A = 4;
                }
                else if ((b > 5) && (b <= 7))
                {
                    result.A = 4.5;
                }
                else if ((b > 7) && (b <= 9))
                {
                    result.A = 6;
                }
                else if ((b > 9) && (b <= 11))
                {
                    result.A = 6.5;
                }
                else if ((b > 11) && (b <= 14))
                {
                    result.A = 7;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Tabled feet become inches. For example, B = 6 sits in (5, 7] and returns 4.5 ×
                // 12 = 54. B above 14 in gives PendentRequired, and its constant is scaled along
                // with it.
                result.A *= 12;
            }
            else
            {
                // Metric bands start closed at 0, like the inch ones. For example, B = 150 sits in
                // (125, 175] and returns 1350, and B above 350 is PendentRequired.
                if ((b >= 0) && (b <= 25))
                {
                    result.A = 450;
                }
                else if ((b > 25) && (b <= 75))
                {
                    result.A = 900;
                }
                else if ((b > 75) && (b <= 125))
                {
                    result.A = 1200;
                }
                else if ((b > 125) && (b <= 175))
                {
                    result.A = 1350;
                }
                else if ((b > 175) && (b <= 225))
                {
                    result.A = 1800;
                }
                else if ((b > 225) && (b <= 275))
                {
                    result.A = 1950;
                }
                else if ((b > 275) && (b <= 350))
                {
                    result.A = 2100;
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
