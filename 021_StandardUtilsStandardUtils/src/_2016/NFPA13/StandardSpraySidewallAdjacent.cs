/*
 * Returns the distance A between a standard spray sidewall sprinkler and an obstruction beside it,
 * looked up from clearance B alone in a banded table for the unit system of StandardData.Unit.
 * NFPARule has no ignore or formula step, so every obstruction, whatever its size or type, reaches
 * the table.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2016.NFPA13
{
    internal class StandardSpraySidewallAdjacent
    {
        /// <summary>
        /// The obstruction is passed on but never read by the lookup.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            return GrabBeamRuleResultForAdjSoffit(obstruction, bValue);
        }
        private static NFPAResult GrabBeamRuleResultForAdjSoffit(IObstruction obstruction, double b)
        {
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable, NFPA_Section = "Table 8.7.5.1.4"
            };

            // Metric bands start above zero, so b = 0 or a negative b, like a b above 440, takes
            // the last branch and is marked PendentRequired. For example, b = 240 falls in the
            // 230–250 band and gives 1200.
            if (StandardData.Unit == Unit.Metric)
            {
                if (b > 0 && b <= 25)
                    result.A = 100;
                else if (b > 25 && b <= 50)
                    result.A = 150;
                else if (b > 50 && b <= 75)
                    result.A = 300;
                else if (b > 75 && b <= 115)
                    result.A = 450;
                else if (b > 115 && b <= 145)
                    result.A = 600;
                else if (b > 145 && b <= 175)
                    result.A = 750;
                else if (b > 175 && b <= 200)
                    result.A = 900;
                else if (b > 200 && b <= 230)
                    result.A = 1100;
                else if (b > 230 && b <= 250)
                    result.A = 1200;
                else if (b > 250 && b <= 290)
                    result.A = 1400;
                else if (b > 290 && b <= 325)
                    result.A = 1500;
                else if (b > 325 && b <= 350)
                    result.A = 1700;
                else if (b > 350 && b <= 380)
                    result.A = 1800;
                else if (b > 380 && b <= 410)
                    result.A = 2000;
                else if (b > 410 && b <= 440)
                    result.A = 2200;
                else 
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
            }
            else
            {
                // Imperial b = 6 falls in the 5.75–7 band, giving 2.5, which is scaled to 30
                // below. The smallest band gives 0.33 × 12 = 3.96.
                if (b > 0 && b <= 1)
                    result.A = 0.33;
                else if (b > 1 && b <= 2)
                    result.A = 0.5;
                else if (b > 2 && b <= 3)
                    result.A = 1;
                else if (b > 3 && b <= 4.5)
                    result.A = 1.5;
                else if (b > 4.5 && b <= 5.75)
                    result.A = 2;
                else if (b > 5.75 && b <= 7)
                    result.A = 2.5;
                else if (b > 7 && b <= 8)
                    result.A = 3;
                else if (b > 8 && b <= 9.25)
                    result.A = 3.5;
                else if (b > 9.25 && b <= 10)
                    result.A = 4;
                else if (b > 10 && b <= 11.5)
                    result.A = 4.5;
                else if (b > 11.5 && b <= 12.75)
                    result.A = 5;
                else if (b > 12.75 && b <= 14)
                    result.A = 5.5;
                else if (b > 14 && b <= 15)
                    result.A = 6;
                else if (b > 15 && b <= 16.25)
                    result.A = 6.5;
                else if (b > 16.25 && b <= 17.5)
                    result.A = 7;
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Scaling also applies to the PendentRequired value.
                result.A *= 12;
            }

            return result;
        }
    }
}
