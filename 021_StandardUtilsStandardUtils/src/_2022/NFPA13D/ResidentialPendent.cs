/*
 * Finds A for an obstruction near a residential pendent sprinkler. Beams and wide beams go
 * straight to the beam table. Other obstructions are tested in order for an ignorable width, then
 * for the (D - 8) + B or (D - 200) + B formula, and fall back to the table only when neither
 * applies. The order matters, because CanMitigate's width limit also covers the widths CanIgnore
 * accepts.
 */
namespace StandardUtils.StandardUtils._2022.NFPA13D;

internal class ResidentialPendent
{
    public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
    {
        // Never returned as is; each path returns a result built by a helper.
        var result = new NFPAResult();

        // obstructions rules for beams
        if (obstruction.Type == PelnoFen.Enums.ObstructionType.Beam || obstruction.Type == PelnoFen.Enums.ObstructionType.WideBeam)
        {
           return GrabBeamRuleResult(bValue);
        }

        // return result of true of you can ignore
        if (CanIgnore(obstruction, bValue, out result))
        {
            return result;
        }

        // Since CanIgnore has already taken widths up to 24 in or 600 mm, this in practice catches
        // 24 to 30 in or 600 to 750 mm.
        if (CanMitigate(obstruction, bValue, out result))
        {
            return result;
        }
        
        // With English or Metric units, reached only for widths above 30 in or 750 mm.
        return GrabBeamRuleResult(bValue);
    }
    
    /// <summary>
    /// Looks up the minimum A for a given B. Each band includes its upper bound and excludes its
    /// lower bound, except the first, which takes B = 0. A negative B, or B above the last band,
    /// falls through to PendentRequired.
    /// </summary>
    private static NFPAResult GrabBeamRuleResult(double b)
    {
        var result = new NFPAResult{RuleType = RuleType.BeamRuleTable,
            NFPA_Section = "Table 8.2.5.3.2"};

        // Any unit other than Metric uses the inch bands and the multiply by 12.
        if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
        {
            // mm
            if (b >= 0 && b <= 25)
            {
                // Example: B = 200 mm falls in (175, 225], so A = 1800.
                result.A = 450;
            } else if (b > 25 && b <= 75) {
                result.A = 900;
            }else if (b > 75 && b <= 125) {
                result.A = 1200;
            }else if (b > 125 && b <= 175) {
                result.A = 1350;
            }else if (b > 175 && b <= 225) {
                result.A = 1800;
            }else if (b > 225 && b <= 275) {
                result.A = 1950;
            }else if (b > 275 && b <= 350) {
                result.A = 2100;
            }else if (b > 350 && b <= 375) {
                result.A = 2400;
            }else if (b > 375 && b <= 425) {
                result.A = 2600;
            }else if (b > 425 && b <= 475) {
                result.A = 2700;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }
        }
        else
        {
            // in
            if (b >= 0 && b <= 1)
            {
                result.A = 1.5;
            }else if (b > 1 && b <= 3) {
                result.A = 3;
            }else if (b > 3 && b <= 5) {
                result.A = 4;
            }else if (b > 5 && b <= 7) {
                result.A = 4.5;
            }else if (b > 7 && b <= 9) {
                result.A = 6;
            }else if (b > 9 && b <= 11) {
                result.A = 6.5;
            }else if (b > 11 && b <= 14) {
                result.A = 7;
            }else if (b > 14 && b <= 15) {
                result.A = 8;
            }else if (b > 15 && b <= 17) {
                result.A = 8.5;
            }else if (b > 17 && b <= 19) {
                result.A = 9;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }

            // Example: B = 12 falls in (11, 14], giving 7, then 84. The PendentRequired value is
            // multiplied too.
            result.A *= 12;
        }
        
        return result;
    }
            
    /// <summary>
    /// Has no lower width bound of its own; NFPARule calls it only after CanIgnore has removed
    /// widths up to 24 in or 600 mm. Example: D = 700 mm and B = 30 mm give A = 530 mm.
    /// </summary>
    private static bool CanMitigate(IObstruction obstruction, double bValue, out NFPAResult result)
    {
        result = new NFPAResult{RuleType = RuleType.CanMitigate};
        
        if (StandardData.Unit == PelnoFen.Enums.Unit.Metric && obstruction.Width <= 750)
        {
            result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
            result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-200) + B\n" +
                                  $"D = {obstruction.Width} mm\n" +
                                  $"B = {bValue} mm\n" +
                                  $"A ≥ ({obstruction.Width} - 200) + {bValue} mm\n" +
                                  $"A ≥ {obstruction.Width - 200 + bValue} mm";
            return true;
        }
        else if (StandardData.Unit == PelnoFen.Enums.Unit.English && obstruction.Width <= 30)
        {
            // Example: D = 27 in and B = 2 in give A = 21 in. A is rounded to two decimals, while
            // the section text shows the raw sum.
            result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
            result.NFPA_Section = $"Fig 8.2.5.3.3(a) and A≥ (D-8) + B\n" +
                                  $"D = {obstruction.Width} in\n" +
                                  $"B = {bValue} in\n" +
                                  $"A ≥ ({obstruction.Width} - 8) + {bValue} in\n" +
                                  $"A ≥ {obstruction.Width - 8 + bValue} in";
            return true;
        }

        return false;
    }

    /// <summary>
    /// b is unused, and the result is built before the test. On a false return, the CanIgnore
    /// object is replaced by CanMitigate's out value.
    /// </summary>
    private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
    {
        result = new NFPAResult{A = 0, RuleType = RuleType.CanIgnore, NFPA_Section = "Fig 8.2.5.3.3(c)"};
        if (StandardData.Unit == PelnoFen.Enums.Unit.English)
        {
            result.NFPA_Section += "\nD ≤ 24 in";
            return obstruction.Width <= 24;
        }

        result.NFPA_Section += "\nD ≤ 600 mm";
        return obstruction.Width <= 600;
    }
}
