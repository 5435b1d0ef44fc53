/*
 * Decides the required distance A for an extended-coverage pendent sprinkler. Beams and soffits
 * always go straight to the beam table. Any other obstruction first tries the ignore test, then
 * the D-and-B formula, and only then falls back to the table. Each helper builds an NFPAResult
 * whose NFPA_Section text records the section, the measured D and B, and the condition or
 * arithmetic applied, so callers can show how A was reached. Units follow StandardData.Unit
 * throughout.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2013.NFPA13
{
    public class ExtendedCoveragePendent
    {
        public static NFPAResult NFPARule(IObstruction obstruction, double b)
        {
            var result = new NFPAResult();
            // Beams and soffits skip both the ignore and the formula checks, so their A always
            // comes from the table.
            if (obstruction.Type == Enums.ObstructionType.Beam ||
                obstruction.Type == Enums.ObstructionType.Soffit)
            {
                return GrabBeamRuleResult(b);
            }

            // The order matters, because the ignore test must win over the formula. In imperial,
            // width 30 with b 20 fails the ignore test (30 > 24) and matches the formula, giving
            // 30 − 8 + 20 = 42. Width 40 with b 20 fails both and uses the table: 9.5 × 12 = 114.
            if (CanIgnore(obstruction, b, out result)) return result;
            if (CanMitigateBasedOnFormula(obstruction, b, out result))
                return result;
            return GrabBeamRuleResult(b);
        }
        /// <summary>
        /// Returns true when D ≤ 24 in and B ≥ 18 in (or 609.6 mm and 457.2 mm). The out result is
        /// filled with A = 0, CanIgnore and the explanation even when the method returns false, and
        /// the caller then discards it.
        /// </summary>
        private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult nfpaResult)
        {
            bool shouldContinue = false;
            nfpaResult = new NFPAResult();
            nfpaResult.RuleType = RuleType.CanIgnore;
            nfpaResult.A = 0;
            nfpaResult.NFPA_Section = "Fig 8.8.5.1.2(c)";
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                shouldContinue = obstruction.Width <= 24 && b >= 18;
                // The actual D and B values are appended to the section label, so the result
                // explains itself.
                nfpaResult.NFPA_Section +=
                    $"\nD = {obstruction.Width} in" +
                    $"\nB = {b} in" +
                    $"\nD ≤ 24 in and B ≥ 18 in";
                nfpaResult.RuleType = RuleType.CanIgnore;
            }
            else
            {
                shouldContinue = obstruction.Width <= 609.6 && b >= 457.2;
                nfpaResult.NFPA_Section +=
                    $"\nD = {obstruction.Width} mm" +
                    $"\nB = {b} mm" +
                    $"\nD ≤ 609.6 mm and B ≥ 457.2 mm";
                nfpaResult.RuleType = RuleType.CanIgnore;
            }

            return shouldContinue;
        }
        /// <summary>
        /// In imperial units, matches widths over 24 up to 30 in, or widths up to 24 in with B
        /// under 18 in. Together with CanIgnore, this covers every width up to 30 in. On a match, A
        /// = (D − 8) + B, with the formula shown in the section text.
        /// </summary>
        private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double b, out NFPAResult result)
        {
            result = new NFPAResult();
            result.RuleType = RuleType.CanMitigate;
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (obstruction.Width > 24 && obstruction.Width <= 30 || obstruction.Width <= 24 && b < 18)
                {
                    // Rounded to two decimals; the text below shows the unrounded sum. For
                    // example, D = 20 and B = 10 give A = 22.
                    result.A = System.Math.Round((obstruction.Width - 8.0 + b), 2);
                    result.NFPA_Section =
                        $"Fig 8.8.5.1.2(b) and A≥ (D-8) + B" +
                        $"\nD = {obstruction.Width} in" +
                        $"\nB = {b} in" +
                        $"\nA ≥ ({obstruction.Width} - 8) + {b} in" +
                        $"\nA ≥ {obstruction.Width - 8.0 + b} in";
                    result.RuleType = RuleType.CanMitigate;
                    return true;
                }
            }
            else
            {
                if (obstruction.Width > 609.6 && obstruction.Width <= 800 ||
                    obstruction.Width <= 609.6 && b < 457.2)
                {
                    // Metric uses 200 mm in place of 8 in. For example, D = 500 and B = 300 give A
                    // = 600.
                    result.A = System.Math.Round((obstruction.Width - 200.0 + b), 2);
                    result.NFPA_Section =
                        $"Fig 8.8.5.1.2(b) and A≥ (D-200) + B" +
                        $"\nD = {obstruction.Width} mm" +
                        $"\nB = {b} mm" +
                        $"\nA ≥ ({obstruction.Width}- 200) + {b} mm" +
                        $"\nA ≥ {obstruction.Width - 200.0 + b} mm";
                    result.RuleType = RuleType.CanMitigate;
                    return true;
                }
            }

            // On false, result still holds CanMitigate with no A set. NFPARule does not use it in
            // that case.
            return false;
        }
        /// <summary>
        /// Band lookup for extended-coverage pendents, with much larger distances than the CMSA and
        /// ESFR tables. Imperial b = 6 falls in 5 to 7, giving 4.5 ft, which becomes 54 in. Metric
        /// b = 100 falls in 76.2 to 127, giving 1219.2 mm.
        /// </summary>
        private static NFPAResult GrabBeamRuleResult(double b)
        {
            var result = new NFPAResult();

            result.NFPA_Section = "Table 8.8.5.1.2";
            result.RuleType = RuleType.BeamRuleTable;
            if (StandardData.Unit == Enums.Unit.Imperial)
            {
                if (b > 0 && b <= 1) result.A = 1.5;
                else if (b > 1 && b <= 3) result.A = 3;
                else if (b > 3 && b <= 5) result.A = 4;
                else if (b > 5 && b <= 7) result.A = 4.5;
                else if (b > 7 && b <= 9) result.A = 6;
                else if (b > 9 && b <= 11) result.A = 6.5;
                else if (b > 11 && b <= 14) result.A = 7;
                else if (b > 14 && b <= 15) result.A = 8.0;
                else if (b > 15 && b <= 17) result.A = 8.5;
                else if (b > 17 && b <= 19) result.A = 9.0;
                else if (b > 19 && b <= 21) result.A = 9.5;
                else
                {
                    // Beyond 21 in, PendentRequired is returned with a sentinel divided by 13 so
                    // the ×12 below stays finite.
                    result.A = double.MaxValue / 13;
                    result.RuleType = RuleType.PendentRequired;
                }

                result.A *= 12.0;
            }
            else
            {
                if (b > 0 && b <= 25.4) result.A = 457.2;
                else if (b > 25.4 && b <= 76.2) result.A = 914.4;
                else if (b > 76.2 && b <= 127) result.A = 1219.2;
                else if (b > 127 && b <= 177.8) result.A = 1371.6;
                else if (b > 177.8 && b <= 228.6) result.A = 1828.8;
                else if (b > 228.6 && b <= 279.4) result.A = 1981.2;
                else if (b > 279.4 && b <= 355.6) result.A = 2133.6;
                else if (b > 355.6 && b <= 381) result.A = 2438.4;
                else if (b > 381 && b <= 431.8) result.A = 2590.8;
                else if (b > 431.8 && b <= 482.6) result.A = 2743.2;
                else if (b > 482.6 && b <= 533.4) result.A = 2895.6;
                else
                {
                    result.A = double.MaxValue;
                    result.RuleType = RuleType.PendentRequired;
                }
            }

            return result;
        }
    }
}
