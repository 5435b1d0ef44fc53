/*
 * Decides whether a residential sidewall sprinkler can ignore an obstruction and, if not, looks up
 * the distance A from a beam rule table keyed on B. The ignore test uses the obstruction's width
 * and depth, while the table uses only B. Both read the shared StandardData.Unit, so inch and
 * millimetre inputs follow separate limits and bands.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2019.NFPA13D
{
    internal class ResidentialSidewallFront
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
        {
            var result = new NFPAResult();

            // Ignore is tested first. When it fails, the table result is returned even if B is
            // outside every band, which yields PendentRequired.
            if (CanIgnore(obstruction, bValue, out result))
            {
                return result;
            }

            return GrabBeamRuleResultForFrontSoffit(obstruction, bValue);
        }

        /// <summary>
        /// Both width D and depth must be within 30 in (760 mm). For example, a 24 in wide, 36 in
        /// deep obstruction fails and goes to the table.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult
            {
                NFPA_Section = "Fig 8.2.5.4.2(c)",
                RuleType = RuleType.CanIgnore,
                A = 0
            };

            if (StandardData.Unit == Unit.Inch)
            {
                result.NFPA_Section += $"\nD ≤ 30 in and obstruction depth ≤ 30 in";
                return (obstruction.Width <= 30) && (obstruction.Depth <= 30);
            }
            else
            {
                result.NFPA_Section += $"\nD ≤ 760 mm and obstruction depth ≤ 760 mm";
                return (obstruction.Width <= 760) && (obstruction.Depth <= 760);
            }
        }

        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            var result = new NFPAResult
            {
                NFPA_Section = "Table 8.2.5.4.2(a)",
                RuleType = RuleType.BeamRuleTable
            };

            // Switches on the unit; a unit other than Millimeter or Inch returns BeamRuleTable
            // with A never assigned.
            switch (StandardData.Unit)
            {
                case Unit.Millimeter:
                    {
                        // Metric bands accept B = 0 in the first band and send B above 350 or
                        // below 0 to PendentRequired. For example, B = 120 sits in (100, 150] and
                        // gives 3900.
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
                            result.A = 3300;
                        }
                        else if ((b > 75) && (b <= 100))
                        {
                            result.A = 3600;
                        }
                        else if ((b > 100) && (b <= 150))
                        {
                            result.A = 3900;
                        }
                        else if ((b > 150) && (b <= 175))
                        {
                            result.A = 4200;
                        }
                        else if ((b > 175) && (b <= 225))
                        {
                            result.A = 4500;
                        }
                        else if ((b > 225) && (b <= 275))
                        {
                            result.A = 4800;
                        }
                        else if ((b > 275) && (b <= 350))
                        {
                            result.A = 5100;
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
                        // Inch bands step by 1 in at the low end. B = 2 returns 10 from the (1, 2]
                        // band because that test comes before the one starting at 2.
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
                        // Converts feet to inches. For example, B = 5 sits in (4, 6] and returns
                        // 13 × 12 = 156; the PendentRequired constant for B above 14 is scaled
                        // too.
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
