/*
 * Determines the distance A for a residential sidewall sprinkler facing an obstruction. NFPARule
 * first lets CanIgnore return a zero-distance result when the obstruction's width and depth are
 * both within 24 in (609.6 mm). Otherwise the distance comes from a banded table on b. CanIgnore
 * splits on English versus anything else, while the table switches on SI and English only, so the
 * shared StandardData.Unit must hold one of those two for the table to set A.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2013.NFPA13
{
    class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            NFPAResult NFPA_Result = new NFPAResult();

            // The result built by CanIgnore is returned only when it reports true; otherwise it is
            // discarded.
            bool CanIgnore1 = CanIgnore(obstruction, b, out NFPA_Result);

            if (CanIgnore1) { return NFPA_Result; }

            return GrabBeamRuleResultForFrontSoffit(obstruction, b);
        }
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult nfpaResult)
        {
            nfpaResult = new NFPAResult()
            {
                A = 0.0,
                RuleType = RuleType.CanIgnore,
                NFPA_Section = "Fig A.8.10.7.1.6"
            };

            bool returnVal = false;
            if (StandardData.Unit == Unit.English)
            {
                // b plays no part in this test; only the obstruction's size decides. A 20 in by 20
                // in obstruction is ignored whatever b is.
                returnVal = (obstruction.Width <= 24) && (obstruction.Depth <= 24);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} in" +
                                            "\nObstruction height = " + $"{obstruction.Depth} in") +
                                            "\nSoffit width ≤ 24 in and Soffit Height ≤ 24 in";
            }
            else
            {
                returnVal = (obstruction.Width <= 609.6) && (obstruction.Depth <= 609.6);

                nfpaResult.NFPA_Section += ("\nD = " + $"{obstruction.Width} mm" +
                                       "\nObstruction height = " + $"{obstruction.Depth} mm") +
                                       "\nSoffit width ≤ 609.6 mm and Soffit Height ≤ 609.6 mm";
            }

            return returnVal;

        }
                    
        /// <summary>
        /// The obstruction argument is not read; only b selects the band. Upper bounds are
        /// inclusive, so SI b = 200 mm lies in the band above 177.8 up to 228.6 and gives 4572 mm.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            NFPAResult nfpaResult = new NFPAResult()
            {
                NFPA_Section = "Table 8.10.7.1.3",
                RuleType = RuleType.BeamRuleTable
            };

            switch (StandardData.Unit)
            {

                case Unit.SI:
                    if (b >= 0 && b <= 25.4)
                    {
                        nfpaResult.A = 2438.4;
                    }
                    else if (b > 25.4 && b <= 50.8)
                    {
                        nfpaResult.A = 3048;
                    }
                    else if (b > 50.8 && b <= 76.2)
                    {
                        nfpaResult.A = 3352.8;
                    }
                    else if (b > 76.2 && b <= 101.6)
                    {
                        nfpaResult.A = 3657.6;
                    }
                    else if (b > 101.6 && b <= 152.4)
                    {
                        nfpaResult.A = 3962.4;
                    }
                    else if (b > 152.4 && b <= 177.8)
                    {
                        nfpaResult.A = 4267.2;
                    }
                    else if (b > 177.8 && b <= 228.6)
                    {
                        nfpaResult.A =4572 ;
                    }
                    else if (b > 228.6 && b <= 279.4)
                    {
                        nfpaResult.A = 4876.8;
                    }
                    else if (b > 279.4 && b <= 355.6)
                    {
                        nfpaResult.A = 5181.6;
                    }

                    else
                    {
                        // An out-of-range b, including a negative one, gives PendentRequired
                        // rather than a distance.
                        nfpaResult.A = double.MaxValue;
                        nfpaResult.RuleType = RuleType.PendentRequired;
                     
                    }
                    break;

                case Unit.English:
                    // English b in inches maps to a distance in feet. For example, b = 5 gives
                    // 13.0 ft, which is multiplied by 12 below to give 156 in.
                    if (b >= 0 && b <= 1)
                    {
                        nfpaResult.A = 8.0;
                    }
                    else if (b > 1 && b <= 2)
                    {
                        nfpaResult.A = 10.0;
                    }
                    else if (b >= 2 && b <= 3)
                    {
                        nfpaResult.A = 11.0;
                    }
                    else if (b > 3 && b <= 4)
                    {
                        nfpaResult.A = 12.0;
                    }
                    else if (b > 4 && b <= 6)
                    {
                        nfpaResult.A = 13.0;
                    }
                    else if (b > 6 && b <= 7)
                    {
                        nfpaResult.A = 14.0;
                    }
                    else if (b > 7 && b <= 9)
                    {
                        nfpaResult.A = 15.0;
                    }
                    else if (b > 9 && b <= 11)
                    {
                        nfpaResult.A = 16.0;
                    }
                    else if (b > 11 && b <= 14)
                    {
                        nfpaResult.A = 17.0;
                    }
                    else
                    {
                        nfpaResult.A = 1.382840872971012e+307;
                        nfpaResult.RuleType = RuleType.PendentRequired;

                    }

                    // The scaling also runs on the PendentRequired branch, so every English A is
                    // stored in inches.
                    nfpaResult.A *= 12.0;

                    break;
            }

            return nfpaResult;


        }
    }
}
