/*
 * Looks up the clearance A for a residential sidewall sprinkler facing a front soffit by matching
 * b against a nine-band table for the unit in the shared StandardData.Unit. US band values are
 * multiplied by 12 at the end. SI bands already hold final millimetre values, equal to the US
 * value times 12 × 25.4 (8 × 304.8 = 2438.4).
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2013.NFPA13D
{
    internal class ResidentialSidewallFront
    {
        #region Main Method

        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            var result = GrabBeamRuleResultForFrontSoffit(obstruction, b);

            return result;
        }
        #endregion

        #region Helper Methods

        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult()
            {
                NFPA_Section = "Table 8.2.5.5.2(a)",
                RuleType = RuleType.BeamRuleTable
            };




            // Only Si and Us are matched; any other Unit value returns the initial BeamRuleTable
            // result with A never assigned.
            switch (StandardData.Unit)
            {
                case Unit.Si:
                    // SI takes b = 0, like the US chain; SI A is in mm.
                    if (b >= 0 && b <= 25.4)
                        result.A = 2438.4;
                    else if (b > 25.4 && b <= 50.8)
                        result.A = 3048;
                    else if (b > 50.8 && b <= 76.2)
                        result.A = 3352.8;
                    else if (b > 76.2 && b <= 101.6)
                        result.A = 3657.6;
                    else if (b > 101.6 && b <= 152.4)
                        result.A = 3962.4;
                    else if (b > 152.4 && b <= 177.8)
                        result.A = 4267.2;
                    else if (b > 177.8 && b <= 228.6)
                        result.A = 4572;
                    else if (b > 228.6 && b <= 279.4)
                        result.A = 4876.8;
                    else if (b > 279.4 && b <= 355.6)
                        result.A = 5181.6;
                    else
                    {
                        result.A = double.MaxValue;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Us:
                    // Example: b = 5 in falls in (4, 6] and gives 13 × 12 = 156 in, the same
                    // length as the SI 3962.4 mm for b in (101.6, 152.4].
                    if (b >= 0 && b <= 1)
                        result.A = 8;
                    else if (b > 1 && b <= 2)
                        result.A = 10;
                    else if (b >= 2 && b <= 3)
                        result.A = 11.0;
                    else if (b > 3 && b <= 4)
                        result.A = 12.0;
                    else if (b > 4 && b <= 6)
                        result.A = 13.0;
                    else if (b > 6 && b <= 7)
                        result.A = 14.0;
                    else if (b > 7 && b <= 9)
                        result.A = 15.0;
                    else if (b > 9 && b <= 11)
                        result.A = 16.0;
                    else if (b > 11 && b <= 14)
                        result.A = 17.0;
                    else
                    {
                        // Dividing MaxValue by 13 before the × 12 keeps A finite; b over 14 in or
                        // below 0 ends here.
                        result.RuleType = RuleType.PendentRequired;
                        result.A = double.MaxValue / 13;
                    }

                    result.A = result.A * 12;

                    break;
            }

            return result;
        }

        #endregion
    }
}
