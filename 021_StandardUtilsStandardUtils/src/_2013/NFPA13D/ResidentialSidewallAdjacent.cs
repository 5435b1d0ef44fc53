/*
 * Looks up the clearance A for a residential sidewall sprinkler beside an adjacent soffit by
 * matching b against a banded table, with one chain per unit chosen by the shared
 * StandardData.Unit. The result is tagged BeamRuleTable unless b falls outside every band, which
 * sets PendentRequired and an A of MaxValue size.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2013.NFPA13D
{
    internal class ResidentialSidewallAdjacent
    {
        #region Main Method

        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            var result = GrabBeamRuleResultForAdjSoffit(obstruction, b);

            return result;
        }
        #endregion

        #region Helper Methods

        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult
            {
                NFPA_Section = "Table 8.2.5.5.2(b)",
                RuleType = RuleType.BeamRuleTable
            };

            // Only Si and Us have cases; any other Unit value returns the initial result with A
            // never assigned and RuleType still BeamRuleTable.
            switch (StandardData.Unit)
            {
                case Unit.Si:
                    // Inch bands times 25.4 give A in mm; b < 0 or b > 355.6 gives
                    // pendent-required.
                    if (b >= 0 && b <= 25.4)
                        result.A = 18 * 25.4;
                    else if (b > 25.4 && b <= 76.2)
                        result.A = 36 * 25.4;
                    else if (b > 76.2 && b <= 127)
                        result.A = 48 * 25.4;
                    else if (b > 127 && b <= 177.8)
                        result.A = 54 * 25.4;
                    else if (b > 177.8 && b <= 228.6)
                        result.A = 72 * 25.4;
                    else if (b > 228.6 && b <= 279.4)
                        result.A = 78 * 25.4;
                    else if (b > 279.4 && b <= 355.6)
                        result.A = 84 * 25.4;
                    else
                    {
                        result.A = double.MaxValue;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Us:
                    // US bands are in inches with b = 0 included; b = 6 gives 4.5 × 12 = 54 in,
                    // and the SI chain gives 54 × 25.4 = 1371.6 mm for b in (127, 177.8].
                    if (b >= 0 && b <= 1)
                        result.A = 1.5;
                    else if (b > 1 && b <= 3)
                        result.A = 3.0;
                    else if (b > 3 && b <= 5)
                        result.A = 4.0;
                    else if (b > 5 && b <= 7)
                        result.A = 4.5;
                    else if (b > 7 && b <= 9)
                        result.A = 6.0;
                    else if (b > 9 && b <= 11)
                        result.A = 6.5;
                    else if (b > 11 && b <= 14)
                        result.A = 7.0;
                    else
                    {
                        // Dividing by 13 keeps the × 12 below finite; a negative b also lands
                        // here.
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    result.A = result.A * 12;
                    break;
            }

            return result;
        }

        #endregion
    }
}
