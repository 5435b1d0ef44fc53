/*
 * Computes the required distance A for a residential pendent sprinkler under NFPA 13D. Beams and
 * soffits are always looked up in the beam table. Other obstructions use the (D − 8) + B formula
 * when narrow enough, and otherwise fall back to the table. There is no ignore step here, so every
 * non-beam obstruction up to 30 in or 760 mm wide gets a formula result.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2016.NFPA13D
{
    class ResidentialPendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var nfpaResult = new NFPAResult();
            // Beams and soffits never reach the formula.
            if (obstruction.Type == Enums.ObstructionType.Beam ||
                obstruction.Type == Enums.ObstructionType.Soffit)
            {
                return GrabBeamRuleResult(bValue);
            }

            // nfpaResult is returned only when the formula applies; otherwise the table result
            // replaces it.
            if (CanMitigateBasedOnFormula(obstruction, bValue, out nfpaResult))
                return nfpaResult;

            return GrabBeamRuleResult(bValue);
        }
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
        {
            result = new NFPAResult();
            result.RuleType = RuleType.CanMitigate;
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                // In imperial units, any width up to 30 in qualifies. For example, D = 12 and B =
                // 6 give A = 10.
                if (obstruction.Width <= 30)
                {
                    result.A = System.Math.Round((obstruction.Width - 8.0 + bValue), 2);
                    result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-8) + B\n" +
                                          $"D = {obstruction.Width} in \n" +
                                          $"B = {bValue} in \n" +
                                          $"A ≥ ({obstruction.Width}- 8) + {bValue} in in\n" +
                                          $"A ≥ {obstruction.Width - 8.0 + bValue} in in";

                    return true;
                }
            }
            else
            {
                if (obstruction.Width <= 760)
                {
                    // Metric uses 200 mm in place of 8 in. For example, D = 300 and B = 150 give A
                    // = 250.
                    result.A = System.Math.Round((obstruction.Width - 200.0 + bValue), 2);
                    result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-200) + B\n" +
                                          $"D = {obstruction.Width} mm\n" +
                                          $"B = {bValue} mm\n" +
                                          $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n" +
                                          $"A ≥ {obstruction.Width - 200.0 + bValue} mm";
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Here B = 0 is included in the first band. Imperial b = 8 falls in 7 to 9, giving 6,
        /// which becomes 72 in. The metric bands are in round millimetres; for example, b = 100
        /// gives 1200.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double bValue)
        {
            var nfpaResult = new NFPAResult();

            nfpaResult.RuleType = RuleType.BeamRuleTable;
            nfpaResult.NFPA_Section = "Table 8.2.5.3.2";

            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (bValue >= 0 && bValue <= 1) nfpaResult.A = 1.5;
                else if (bValue > 1 && bValue <= 3) nfpaResult.A = 3;
                else if (bValue > 3 && bValue <= 5) nfpaResult.A = 4;
                else if (bValue > 5 && bValue <= 7) nfpaResult.A = 4.5;
                else if (bValue > 7 && bValue <= 9) nfpaResult.A = 6;
                else if (bValue > 9 && bValue <= 11) nfpaResult.A = 6.5;
                else if (bValue > 11 && bValue <= 14) nfpaResult.A = 7;
                else
                {
                    // Beyond 14 in, PendentRequired is returned with a sentinel divided by 13 so
                    // it survives the ×12 below.
                    nfpaResult.A = double.MaxValue / 13;
                    nfpaResult.RuleType = RuleType.PendentRequired;
                }

                nfpaResult.A *= 12.0;
            }
            else
            {
                if (bValue >= 0 && bValue <= 25) nfpaResult.A = 450;
                else if (bValue > 25 && bValue <= 75) nfpaResult.A = 900;
                else if (bValue > 75 && bValue <= 125) nfpaResult.A = 1200;
                else if (bValue > 125 && bValue <= 175) nfpaResult.A = 1350;
                else if (bValue > 175 && bValue <= 225) nfpaResult.A = 1800;
                else if (bValue > 225 && bValue <= 275) nfpaResult.A = 1950;
                else if (bValue > 275 && bValue <= 350) nfpaResult.A = 2100;
                else
                {
                    // The metric path uses the same divided sentinel, even though nothing
                    // multiplies it afterward.
                    nfpaResult.A = double.MaxValue / 13;
                    nfpaResult.RuleType = RuleType.PendentRequired;
                }
            }

            return nfpaResult;
        }
    }
}
