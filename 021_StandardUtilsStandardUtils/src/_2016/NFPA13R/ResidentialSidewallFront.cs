/*
 * Finds the required distance A for an NFPA 13R residential sidewall sprinkler with an obstruction
 * in front of it. NFPARule first asks CanIgnore, which looks only at the obstruction's width and
 * depth. If the obstruction is small enough, A is 0 and the rule type is CanIgnore. Otherwise B is
 * looked up in the front table. Units follow StandardData.Unit in both steps.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2016.NFPA13R
{
    class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();
            // Order matters: an ignorable obstruction never reaches the table, whatever its B
            // value.
            if (CanIgnore(obstruction, bValue, out result)) return result;
            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }
        /// <summary>
        /// The result is fully built before the test, with A = 0, CanIgnore and a section label
        /// naming the limits. It is returned through out whether or not the test passes.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult();
            result.NFPA_Section = "Fig 6.4.6.3.7.2(c)";
            result.RuleType = RuleType.CanIgnore;
            result.A = 0;
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                result.NFPA_Section += "\nD ≤ 30 in and obstruction depth ≤ 30 in";
                // Both width and depth must be at most 30 in. For example, width 24 and depth 10
                // are ignored, while width 24 and depth 40 fall through to the table.
                return obstruction.Width <= 30 && obstruction.Depth <= 30;
            }

            // Reached for any unit other than Imperial; the limits are 760 mm on both width and
            // depth.
            result.NFPA_Section += "\nD ≤ 760 mm and obstruction depth ≤ 760 mm";
            return obstruction.Width <= 760 && obstruction.Depth <= 760;
        }
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult();

            result.RuleType = RuleType.BeamRuleTable;
            result.NFPA_Section = "Table 6.4.6.3.7.2(a)";

            // Only Metric and Imperial are handled; any other unit leaves A unset, with the rule
            // type BeamRuleTable.
            switch (StandardData.Unit)
            {
                case Enums.Unit.Metric:
                {
                    // For example, b = 120 falls in 100 to 150, so A = 3900 mm.
                    if (b >= 0 && b <= 25) result.A = 2400;
                    else if (b > 25 && b <= 50) result.A = 3000;
                    else if (b > 50 && b <= 75) result.A = 3300;
                    else if (b > 75 && b <= 100) result.A = 3600;
                    else if (b > 100 && b <= 150) result.A = 3900;
                    else if (b > 150 && b <= 175) result.A = 4200;
                    else if (b > 175 && b <= 225) result.A = 4500;
                    else if (b > 225 && b <= 275) result.A = 4800;
                    else if (b > 275 && b <= 350) result.A = 5100;
                    else
                    {
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    break;
                }

                case Enums.Unit.Imperial:
                {
                    // Imperial A is in feet and scaled by 12 below. For example, b = 10 falls in 9
                    // to 11, giving 16, which becomes 192 in.
                    if (b >= 0 && b <= 1) result.A = 8;
                    else if (b > 1 && b <= 2) result.A = 10.0;
                    else if (b > 2 && b <= 3) result.A = 11.0;
                    else if (b > 3 && b <= 4) result.A = 12.0;
                    else if (b > 4 && b <= 6) result.A = 13.0;
                    else if (b > 6 && b <= 7) result.A = 14.0;
                    else if (b > 7 && b <= 9) result.A = 15.0;
                    else if (b > 9 && b <= 11) result.A = 16.0;
                    else if (b > 11 && b <= 14) result.A = 17.0;
                    else
                    {
                        // Past 14 in, PendentRequired is returned with a sentinel divided by 13 so
                        // it stays finite after the ×12.
                        result.A = double.MaxValue / 13;
                        result.RuleType = RuleType.PendentRequired;
                    }

                    result.A *= 12.0;
                    break;
                }
            }

            return result;
        }
    }
}
