/*
 * Gives the distance A for a standard spray sidewall sprinkler beside an obstruction, taken from a
 * single banded table on b with no ignore or formula step. The obstruction argument is not read.
 * StandardData.Unit picks either the SI bands in millimetres or the English bands in feet, which
 * are then scaled to inches. A b that is zero, negative or beyond the last band gives
 * RuleType.PendentRequired. A unit that is neither SI nor English leaves the result with its
 * default A and the table rule type.
 */
using PelnoFen.Enums;
namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class StandardSpraySidewallAdjacent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            return GrabBeamRuleResultForAdjSoffit(obstruction, b);

        }
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            NFPAResult nfpaResult = new NFPAResult()
            {
                NFPA_Section = "Table 8.7.5.1.4",
                RuleType = RuleType.BeamRuleTable
            };

            // Both unit branches have fifteen bands with inclusive upper bounds, and their limits
            // and distances line up. For example, the 114.3 mm bound matches 4.5 in, and 609.6 mm
            // matches 2.0 ft.
            switch(StandardData.Unit) 
            {
                case Unit.SI:
                    // SI example: b = 120 mm lies in the band above 114.3 up to 146.05 and gives
                    // 609.6 mm.
                    if (b > 0 && b <= 25.4)
                    {
                        nfpaResult.A = 100.584;
                    }
                    else if (b > 25.4 && b <= 50.8)
                    {
                        nfpaResult.A = 152.4;
                    }
                    else if (b > 50.8 && b <= 76.2)
                    {
                        nfpaResult.A = 304.8;
                    }
                    else if (b > 76.2 && b <= 114.3)
                    {
                        nfpaResult.A = 457.2;
                    }
                    else if (b > 114.3 && b <= 146.05)
                    {
                        nfpaResult.A = 609.6;
                    }
                    else if (b > 146.05 && b <= 177.8)
                    {
                        nfpaResult.A = 762;
                    }
                    else if (b > 177.8 && b <= 203.2)
                    {
                        nfpaResult.A = 914.4;
                    }
                    else if (b > 203.2 && b <= 234.95)
                    {
                        nfpaResult.A = 1066.8;
                    }
                    else if (b > 234.95 && b <= 254)
                    {
                        nfpaResult.A = 1219.2;
                    }

                    else if (b > 254 && b <= 292.1)
                    {
                        nfpaResult.A = 1371.6;
                    }
                    else if (b > 292.1 && b <= 323.85)
                    {
                        nfpaResult.A = 1524;
                    }
                    else if (b > 323.85 && b <= 355.6)
                    {
                        nfpaResult.A = 1676.4;
                    }

                    else if (b > 355.6 && b <= 381)
                    {
                        nfpaResult.A = 1828.8; ;
                    }
                    else if (b > 381 && b <= 412.75)
                    {
                        nfpaResult.A = 1981.2;
                    }

                    else if (b > 412.75 && b <= 444.5)
                    {
                        nfpaResult.A = 2133.6;
                    }

                    else
                    {
                        // The SI branch does no scaling, so this double.MaxValue is the final A.
                        nfpaResult.A = double.MaxValue;
                        nfpaResult.RuleType = RuleType.PendentRequired;
                    }
                    break;

                case Unit.English:
                    // For b up to 2 in the distance is 0.33 ft or 0.5 ft, as in the SI table.
                    if (b > 0 && b <= 1)
                    {
                        nfpaResult.A = 0.33;
                    }
                    else if (b > 1 && b <= 2)
                    {
                        nfpaResult.A = 0.5;
                    }
                    else if (b > 2 && b <= 3)
                    {
                        nfpaResult.A = 1.0;
                    }
                    else if (b > 3 && b <= 4.5)
                    {
                        nfpaResult.A = 1.5;
                    }
                    else if (b > 4.5 && b <= 5.75)
                    {
                        // English example: b = 5 in lies in the band above 4.5 up to 5.75 and
                        // gives 2.0 ft, stored after scaling as 24 in.
                        nfpaResult.A = 2.0;
                    }
                    else if (b > 5.75 && b <= 7)
                    {
                        nfpaResult.A = 2.5;
                    }
                    else if (b > 7 && b <= 8)
                    {
                        nfpaResult.A = 3.0;
                    }
                    else if (b > 8 && b <= 9.25)
                    {
                        nfpaResult.A = 3.5;
                    }
                    else if (b > 9.25 && b <= 10)
                    {
                        nfpaResult.A = 4.0;
                    }

                    else if (b > 10 && b <= 11.5)
                    {
                        nfpaResult.A = 4.5;
                    }
                    else if (b > 11.5 && b <= 12.75)
                    {
                        nfpaResult.A = 5.0;
                    }
                    else if (b > 12.75 && b <= 14)
                    {
                        nfpaResult.A = 5.5;
                    }

                    else if (b > 14 && b <= 15)
                    {
                        nfpaResult.A = 6.0; ;
                    }
                    else if (b > 15 && b <= 16.25)
                    {
                        nfpaResult.A = 6.5;
                    }

                    else if (b > 16.25 && b <= 17.5)
                    {
                        nfpaResult.A = 7.0;
                    }

                    else
                    {
                        nfpaResult.A = 1.382840872971012e+307;
                        nfpaResult.RuleType = RuleType.PendentRequired;
                    }
                    // Scaling by 12 turns every English distance into inches; for example, 0.33 ft
                    // becomes 3.96 in.
                    nfpaResult.A *= 12;
                    break;

            }

            return nfpaResult;
        }
    }
}
