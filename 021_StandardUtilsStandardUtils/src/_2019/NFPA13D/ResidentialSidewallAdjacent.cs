/*
 * Gives the beam rule table distance A for a residential sidewall sprinkler from the measured B
 * alone, with no ignore or formula step. The lookup switches on the shared StandardData.Unit,
 * picks inch or millimetre bands and returns the table reference with the result.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13D
{
    internal class ResidentialSidewallAdjacent
    {
        /// <summary>
        /// This is always a table lookup, so the rule type returned is BeamRuleTable or
        /// PendentRequired.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = GrabBeamRuleResultForAdjSoffit(obstruction, bValue);

            return result;
        }

        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult
            {
                NFPA_Section = "Table 8.2.5.4.2(b)",
                RuleType = RuleType.BeamRuleTable
            };

            // A unit that is neither Millimeter nor Inch hits the default case and returns
            // BeamRuleTable without A being assigned.
            switch (StandardData.Unit)
            {
                case Unit.Millimeter:
                    {
                        // A negative B falls through to the pendent-required result.
                        if ((bValue >= 0) && (bValue <= 25))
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
                            result.A = 1350;
                        }
                        else if ((bValue > 175) && (bValue <= 225))
                        {
                            result.A = 1800;
                        }
                        else if ((bValue > 225) && (bValue <= 275))
                        {
                            result.A = 1950;
                        }
                        else if ((bValue > 275) && (bValue <= 350))
                        {
                            // Last metric band: B in (275, 350] gives 2100. The bands and values
                            // match the table in the NFPA13D ResidentialPendent class.
                            result.A = 2100;
                        }
                        else
                        {
                            result.A = 1.382840872971012e+307;
                            result.RuleType = RuleType.PendentRequired;
                        }

                        break;
                    }
                case Unit.Inch:
                    {
                        // Inch bands also take B = 0 in the first band. Boundaries go to the lower
                        // A, so before scaling B = 3 gives 3 and B = 3.5 gives 4.
                        if ((bValue >= 0) && (bValue <= 1))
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

                        // Only the inch case scales, from feet to inches: B = 10 gives 6.5 × 12 =
                        // 78. B above 14 in is PendentRequired, and its constant is scaled too.
                        result.A *= 12;
                        break;
                    }
                default:
                    {
                        break;
                    }
            }

            return result;
        }
    }
}
