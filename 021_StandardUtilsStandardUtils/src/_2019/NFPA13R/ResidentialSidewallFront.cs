/*
 * Decides, under the NFPA 13R rules, whether a residential sidewall sprinkler can ignore an
 * obstruction and, if not, reads A from a beam rule table keyed on B. The ignore limits and the
 * inch table match the NFPA13D ResidentialSidewallFront class. From the third metric band on, the
 * values here are 100 mm larger, and the section references differ. The shared StandardData.Unit
 * selects the limits and bands.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13R
{
    internal class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // An ignorable obstruction returns A = 0 with the limits in the section text. Anything
            // else gets the table result, including PendentRequired.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }

            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Needs width D and depth both within 30 in or 760 mm. For example, D = 30 with depth = 30
        /// passes because both limits are inclusive.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult
            {
                NFPA_Section = "Fig 6.4.6.3.7.2(c)",
                A = 0,
                RuleType = RuleType.CanIgnore
            };

            if (StandardData.Unit == Unit.Inch)
            {
                result.NFPA_Section += $"\nD ≤ 30 in and obstruction depth ≤ 30 in";

                return obstruction.Width <= 30 && obstruction.Depth <= 30;
            }
            else
            {
                result.NFPA_Section += $"\nD ≤ 760 mm and obstruction depth ≤ 760 mm";

                return obstruction.Width <= 760 && obstruction.Depth <= 760;
            }
        }

        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult
            {
                NFPA_Section = "Table 6.4.6.3.7.2(a)",
                RuleType = RuleType.BeamRuleTable
            };

            // The unit switch has a no-op default, so an unknown unit returns BeamRuleTable with A
            // not assigned.
            switch (StandardData.Unit)
            {
                case Unit.Millimeter:
                    {
                        // Metric values are returned unscaled. For example, B = 60 sits in (50,
                        // 75] and gives 3400, and B above 350 or below 0 gives PendentRequired.
                        if ((b >= 0) && (b <= 25))
                        {
                            result.A = 2400;
                        }
                        else if ((b > 25) && (b <= 50))
                        {
                            result.A = 3000;
                        }
                        else if ((b > 50) && (b <= 75))
                        {
                            result.A = 3400;
                        }
                        else if ((b > 75) && (b <= 100))
                        {
                            result.A = 3700;
                        }
                        else if ((b > 100) && (b <= 150))
                        {
                            result.A = 4000;
                        }
                        else if ((b > 150) && (b <= 175))
                        {
                            result.A = 4300;
                        }
                        else if ((b > 175) && (b <= 225))
                        {
                            result.A = 4600;
                        }
                        else if ((b > 225) && (b <= 275))
                        {
                            result.A = 4900;
                        }
                        else if ((b > 275) && (b <= 350))
                        {
                            result.A = 5200;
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
                        // Inch bands step by 1 in at first. B = 2 meets the (1, 2] test before the
                        // one starting at 2, so it returns 10 before scaling.
                        if ((b >= 0) && (b <= 1))
                        {
                            result.A = 8;
                        }
                        else if ((b > 1) && (b <= 2))
                        {
                            result.A = 10;
                        }
                        else if ((b >= 2) && (b <= 3))
                        {
                            result.A = 11;
                        }
                        else if ((b > 3) && (b <= 4))
                        {
                            result.A = 12;
                        }
                        else if ((b > 4) && (b <= 6))
                        {
                            result.A = 13;
                        }
                        else if ((b > 6) && (b <= 7))
                        {
                            result.A = 14;
                        }
                        else if ((b > 7) && (b <= 9))
                        {
                            result.A = 15;
                        }
                        else if ((b > 9) && (b <= 11))
                        {
                            result.A = 16;
                        }
                        else if ((b > 11) && (b <= 14))
                        {
                            result.A = 17;
                        }
                        else
                        {
                            result.A = 1.382840872971012e+307;
                            result.RuleType = RuleType.PendentRequired;
                        }
                        // Converts feet to inches. For example, B = 12 sits in (11, 14] and
                        // returns 17 × 12 = 204. The scaling also runs after the PendentRequired
                        // branch.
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
