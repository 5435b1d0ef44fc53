/*
 * Finds the required distance A for a given B when the sprinkler type is ESFR, using the 2022 NFPA
 * 13 chapter 14 tables. NFPARule forwards B to a private band lookup. The lookup picks the inch or
 * millimetre table from the shared StandardData.Unit setting. It returns a fresh NFPAResult with
 * A, the rule type and the table name. The band values match the CMSA lookup; only the section
 * references differ.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2022.NFPA13
{
    internal class ESFR
    {
        /// <summary>
        /// Called by the 2022 dispatcher for the ESFR type, whatever the sprinkler orientation.
        /// Only B and the unit setting shape the result.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {

            return GrabBeamRuleResult(bValue);
        }

        private static NFPAResult GrabBeamRuleResult(double bValue)
        {

            // RuleType stays BeamRuleTable unless B falls outside every band.
            NFPAResult result = new NFPAResult()
            {
                RuleType = RuleType.BeamRuleTable
            };
            // B above 31 in or 775 mm, or a negative B, gives PendentRequired.
            if (StandardData.Unit == Unit.US_Customary)
            {
                // Bands are closed at the top and open at the bottom, so B = 5.5 gives 2 and B =
                // 5.6 gives 2.5. Zero is accepted by the first band.
                if (bValue >= 0 && bValue <= 1.5)
                {
                    result.A = 1;
                }
                else if (bValue > 1.5 && bValue <= 3)
                {
                    result.A = 1.5;
                }
                else if (bValue > 3 && bValue <= 5.5)
                {
                    result.A = 2;
                }
                else if (bValue > 5.5 && bValue <= 8)
                {
                    result.A = 2.5;
                }
                else if (bValue > 8 && bValue <= 10)
                {
                    result.A = 3.0;
                }
                else if (bValue > 10 && bValue <= 12)
                {
                    result.A = 3.5;
                }
                else if (bValue > 12 && bValue <= 15)
                {
                    result.A = 4;
                }
                else if (bValue > 15 && bValue <= 18)
                {
                    result.A = 4.5;
                }
                else if (bValue > 18 && bValue <= 22)
                {
                    result.A = 5;
                }
                else if (bValue > 22 && bValue <= 26)
                {
                    result.A = 5.5;
                }
                else if (bValue > 26 && bValue <= 31)
                {
                    result.A = 6;
                }
                else
                {
                    // RuleType is the marker for this case, so callers can tell it apart from a
                    // real table distance.
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }

                // Applies to every branch, including the out-of-range one, and converts the
                // table's feet to inches. For example, B = 10 in lands in the 8–10 band, so A = 3
                // × 12 = 36 in.
                result.A *= 12;
                // Set after the lookup, so every inch result, including PendentRequired, names the
                // same table.
                result.NFPA_Section = "Table 14.2.11.1.1(a)";
            }
            else
            {
                // Anything other than US_Customary takes this branch, and values are in
                // millimetres with no scaling. For example, B = 260 mm lands in the 250–300 band
                // and gives A = 1100 mm.
                if (bValue >= 0 && bValue <= 40)
                {
                    result.A = 300;
                }
                else if (bValue > 40 && bValue <= 75)
                {
                    result.A = 450;
                }
                else if (bValue > 75 && bValue <= 140)
                {
                    result.A = 600;
                }
                else if (bValue > 140 && bValue <= 200)
                {
                    result.A = 750;
                }
                else if (bValue > 200 && bValue <= 250)
                {
                    result.A = 900;
                }
                else if (bValue > 250 && bValue <= 300)
                {
                    result.A = 1100;
                }
                else if (bValue > 300 && bValue <= 375)
                {
                    result.A = 1200;
                }
                else if (bValue > 375 && bValue <= 450)
                {
                    result.A = 1400;
                }
                else if (bValue > 450 && bValue <= 550)
                {
                    result.A = 1500;
                }
                else if (bValue > 550 && bValue <= 650)
                {
                    result.A = 1700;
                }
                else if (bValue > 650 && bValue <= 775)
                {
                    result.A = 1800;
                }
                else
                {
                    result.A = 1.382840872971012e+307;
                    result.RuleType = RuleType.PendentRequired;
                }
                // Millimetre results always cite the (b) table.
                result.NFPA_Section = "Table 14.2.11.1.1(b)";
            }
            return result;
        }
    }
}
