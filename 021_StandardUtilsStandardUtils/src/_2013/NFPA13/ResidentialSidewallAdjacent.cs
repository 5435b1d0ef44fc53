/*
 * Returns the distance A for a residential sidewall sprinkler beside an obstruction, taken purely
 * from a banded table on b. There is no ignore or formula step, and the obstruction argument is
 * passed along but never read. StandardData.Unit selects millimetre or inch bands. A unit that is
 * neither SI nor English matches no case, which leaves A at its default with
 * RuleType.BeamRuleTable.
 */
using PelnoFen.Enums;
namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class ResidentialSidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            return GrabBeamRuleResultForAdjSoffit(obstruction, b);

        }
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            NFPAResult nfpaResult = new NFPAResult()
            {
                NFPA_Section = "Table 8.10.7.1.4",
                RuleType = RuleType.BeamRuleTable
            };

            // Each band's upper bound is inclusive, so b = 76.2 mm gives 914.4 mm and b = 76.3 mm
            // gives 1219.2 mm.
            switch (StandardData.Unit)
            {

                case Unit.SI:

                    if (b >= 0 && b <= 25.4)
                    {
                        nfpaResult.A = 457.2;
                    }
                    else if (b > 25.4 && b <= 76.2)
                    {
                        nfpaResult.A = 914.4;
                    }
                    else if (b > 76.2 && b <= 127)
                    {
                        nfpaResult.A = 1219.2;
                    }
                    else if (b > 127 && b <= 177.8)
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
                        // A b beyond the last band, or a negative b, ends here with
                        // RuleType.PendentRequired.
                        nfpaResult.A = double.MaxValue;
                        nfpaResult.RuleType = RuleType.PendentRequired;
                    }
                    break;

                case Unit.English:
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
                        nfpaResult.A = 1.382840872971012e+307;
                        nfpaResult.RuleType = RuleType.PendentRequired;
                    }
                    // Inch bands are in feet, and this scaling runs for every English outcome. For
                    // example, b = 8 in gives 6.0 ft, stored as 72 in.
                    nfpaResult.A *= 12;
                    break;

            }

            return nfpaResult;
        }
    }
}
