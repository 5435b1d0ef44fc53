/*
 * Finds A for a soffit in front of a residential sidewall sprinkler. When both the obstruction's
 * width and depth are within 30 in or 760 mm, the result is CanIgnore with A = 0. Otherwise B is
 * looked up in the front-soffit table, and B plays no part in the ignore test.
 */
namespace StandardUtils.StandardUtils._2022.NFPA13D;

internal class ResidentialSidewallFront
{
    public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
    {
        // Replaced by CanIgnore's out value before any return.
        var result = new NFPAResult();

        // can ignore the distance to obstruction soffit
        if (CanIgnore(obstruction, out result))
        {
            return result;
        }
        
        return BeamRuleForFrontSoffit(bValue);
    }

    /// <summary>
    /// Bands start above 0 in both units, so B = 0 or a negative B gets PendentRequired.
    /// </summary>
    private static NFPAResult BeamRuleForFrontSoffit(double b)
    {
        var result = new NFPAResult
        {
            NFPA_Section = "Table 8.2.5.4.2(a)",
            RuleType = RuleType.BeamRuleTable
        };

        // Any unit other than Metric takes the inch branch and the multiply by 12.
        if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
        {
            if (b > 0 && b <= 25)
            {
                result.A = 2400;
            }else if (b > 25 && b <= 50) {
                result.A = 3000;
            }else if (b > 50 && b <= 75) {
                result.A = 3300;
            }else if (b > 75 && b <= 100) {
                result.A = 3600;
            }else if (b > 100 && b <= 150) {
                result.A = 3900;
            }else if (b > 150 && b <= 175) {
                result.A = 4200;
            }else if (b > 175 && b <= 225) {
                result.A = 4500;
            }else if (b > 225 && b <= 275) {
                result.A = 4800;
            }else if (b > 275 && b <= 350) {
                result.A = 5100;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }
        }
        else
        {
            if (b > 0 && b <= 1)
            {
                result.A = 8;
            }else if (b > 1 && b <= 2) {
                // B = 2 is caught by the (1, 2] branch above, so this band takes values above 2.
                // Example: B = 2.5 gives 11, then 132.
                result.A = 10;
            }else if (b >= 2 && b <= 3) {
                result.A = 11;
            }else if (b > 3 && b <= 4) {
                result.A = 12;
            }else if (b > 4 && b <= 6) {
                result.A = 13;
            }else if (b > 6 && b <= 7) {
                result.A = 14;
            }else if (b > 7 && b <= 9) {
                result.A = 15;
            }else if (b > 9 && b <= 11) {
                result.A = 16;
            }else if (b > 11 && b <= 14) {
                result.A = 17;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }

            result.A *= 12;
        }
        
        return result;
    }

    /// <summary>
    /// Width and depth must both be within the limit; either one over sends NFPARule to the table.
    /// Any unit other than English uses the millimetre limits.
    /// </summary>
    private static bool CanIgnore(IObstruction obstruction, out NFPAResult resutl)
    {
        resutl = new NFPAResult{A = 0, RuleType = RuleType.CanIgnore, NFPA_Section = "8.2.5.4.2(c)"};
        if (StandardData.Unit == PelnoFen.Enums.Unit.English)
        {
            resutl.NFPA_Section += "\nD ≤ 30 in and obstruction depth ≤ 30 in";
            return obstruction.Width <= 30 && obstruction.Depth <= 30;
        }

        resutl.NFPA_Section += "\nD ≤ 760 mm and obstruction depth ≤ 760 mm";
        return obstruction.Width <=  760 && obstruction.Depth <= 760;
    }
}
