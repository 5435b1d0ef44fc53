/*
 * Decides the clearance for a residential sidewall sprinkler facing a front soffit. A soffit small
 * enough in both width and depth is ignored with A = 0; anything larger goes to the banded table
 * keyed on b. The ignore test and the table both read the shared StandardData.Unit, and CanIgnore
 * treats any unit other than Us as SI. The table holds the same bands and values as the NFPA13D
 * front-soffit lookup, under a different section.
 */
using PelnoFen.Enums;

namespace StandardUtils.StandardUtils._2013.NFPA13R
{
    internal class ResidentialSidewallFront
    {
        #region Main Method

        /// <summary>
        /// CanIgnore always fills its out result, but it is returned only when the test passes;
        /// otherwise the table result is used instead.
        /// </summary>
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            if (CanIgnore(obstruction, b, out var ignoreResult))
                return ignoreResult;

            var result = GrabBeamRuleResultForFrontSoffit(obstruction, b);

            return result;
        }
        #endregion

        #region Helper Methods

        /// <summary>
        /// Both dimensions must be within the limit, 30 in for US or 760 mm otherwise: width 24 in
        /// with depth 36 in fails on depth and goes to the table. The section text is appended
        /// whether or not the test passes.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult nfpaResult)
        {
            var canIgnore = false;
            nfpaResult = new NFPAResult
            { A = 0, RuleType = RuleType.CanIgnore, NFPA_Section = "Fig 6.4.6.3.7.2(c)" };

            if (StandardData.Unit == Unit.Us)
            {
                canIgnore = (obstruction.Width <= 30 && obstruction.Depth <= 30);

                nfpaResult.NFPA_Section += $"\nD = {obstruction.Width} in" +
                                $"\nObstruction height = {obstruction.Depth} in" +
                                $"\nSoffit width ≤ 30 in and Soffit Height ≤ 30 in";
            }
            else
            {
                canIgnore = (obstruction.Width <= 760 && obstruction.Depth <= 760);

                nfpaResult.NFPA_Section += $"\nD = {obstruction.Width} mm" +
                                     $"\nObstructio height = {obstruction.Depth} mm" +
                                     $"\nSoffit width ≤ 760 mm and Soffit Height ≤ 760 mm";
            }


            return canIgnore;
        }

        /// <summary>
        /// Front-soffit table; US values are in feet and SI values are the same feet values times
        /// 12 * 25.4, giving mm.
        /// </summary>
        private static NFPAResult GrabBeamRuleResultForFrontSoffit(IObstruction obstruction, double b)
        {
            // Starts as BeamRuleTable; only the out-of-range branches switch RuleType to
            // PendentRequired.
            var result = new NFPAResult()
            {
                NFPA_Section = "Table 6.4.6.3.7.2(a)",
                RuleType = RuleType.BeamRuleTable
            };

            


            switch (StandardData.Unit)
            {
                case Unit.Si:
                    // SI takes b = 0, like the US chain below.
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
                        // The SI out-of-range A stays at MaxValue with no further scaling, unlike
                        // the US branch.
                        result.A = double.MaxValue;
                        result.RuleType = RuleType.PendentRequired;
                    }
                    break;
                case Unit.Us:
                    // b = 2 matches (1, 2] first, giving 10 × 12 = 120 in, so the next test, which
                    // starts at 2, is reached only for b in (2, 3].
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
                        // MaxValue is divided by 13 before the × 12 so A stays finite for b over
                        // 14 in or below 0.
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
