/*
 * Decides the required A for an obstruction near an extended-coverage pendent sprinkler by trying
 * outcomes in a fixed order. Beam and wide-beam obstructions go straight to the beam table. Other
 * obstructions are first tested for a width D small enough to ignore, then for a width band where
 * A comes from (D - 8) + B or (D - 200) + B, and otherwise fall back to the same table. Each
 * helper builds its own NFPAResult, and StandardData.Unit chooses inch or millimetre limits
 * throughout.
 */
namespace StandardUtils.StandardUtils._2019.NFPA13;

internal class ExtendedCoveragePendent
{
    public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
    {
        // This initial value is never returned; every path returns a result built by a helper.
        var result = new NFPAResult();
        
        // obstructions rules for beams
        if (obstruction.Type == PelnoFen.Enums.ObstructionType.Beam || obstruction.Type == PelnoFen.Enums.ObstructionType.WideBeam)
        {
            // Beams skip the width tests, so a beam of any width is judged by B alone.
            return GrabBeamRuleResult(bValue);
        }
        
        // return result of true of you can ignore
        if (CanIgnore(obstruction, bValue, out result))
        {
            return result;
        }
        
        // based on formula can you mitigate the rule
       if(CanMitigateBasedOnFormula(obstruction, bValue, out result))
       {
           return result;
       }
       
       // With English or Metric units, this is reached only for widths above 30 in or 750 mm.
       // CanIgnore has already taken widths up to 24 in / 600 mm, and the formula has taken the
       // band above that.
       return GrabBeamRuleResult(bValue);
    }

    /// <summary>
    /// The b parameter is not read; width alone decides. The out result is built before the test,
    /// so even a false return hands back a CanIgnore object, which NFPARule then replaces.
    /// </summary>
    private static bool CanIgnore(IObstruction obstruction, double b, out NFPAResult result)
    {
        result = new NFPAResult{NFPA_Section = "Fig 11.2.5.1.2(c)", RuleType = RuleType.CanIgnore, A = 0};
        if (StandardData.Unit == PelnoFen.Enums.Unit.English)
        {
            result.NFPA_Section += "\nD ≤ 24 in";
            return obstruction.Width <= 24;
        }
        result.NFPA_Section += "\nD ≤ 600 mm"; 
        return obstruction.Width <= 600;
    }
    
    private static bool CanMitigateBasedOnFormula(IObstruction obstruction, double bValue, out NFPAResult result)
    {
        result = new NFPAResult{RuleType = RuleType.CanMitigate};
        // The lower width bound is exclusive, so this picks up exactly where CanIgnore stops.
        // Example: D = 28 in and B = 3 in give A = 28 - 8 + 3 = 23 in. A is rounded to two
        // decimals, while the section text shows the unrounded sum.
        if (StandardData.Unit == PelnoFen.Enums.Unit.English  && obstruction.Width > 24 && obstruction.Width <= 30)
        {
            result.A = Math.Round(obstruction.Width - 8 + bValue, 2);
            result.NFPA_Section = $"Fig 11.2.5.1.2(b) and A≥ (D-8) + B" +
                                 $"\nD = {obstruction.Width} in" +
                                 $"\nB = {bValue} in" +
                                 $"\nA ≥ ({obstruction.Width}- 8) + {bValue} in" +
                                 $"\nA ≥ {obstruction.Width - 8 + bValue} in";
            return true;
        }
        else if (StandardData.Unit == PelnoFen.Enums.Unit.Metric && obstruction.Width > 600 && obstruction.Width <= 750)
        {
            // Metric example: D = 700 mm and B = 50 mm give A = 700 - 200 + 50 = 550 mm.
            result.A = Math.Round(obstruction.Width - 200 + bValue, 2);
            result.NFPA_Section = $"Fig 11.2.5.1.2(b) and A≥ (D-200) + B" +
                                 $"\nD = {obstruction.Width} mm" +
                                 $"\nB = {bValue} mm" +
                                 $"\nA ≥ ({obstruction.Width}- 200) + {bValue} mm" +
                                 $"\nA ≥ {obstruction.Width - 200 + bValue} mm";
            return true;
        }

        // result still holds the CanMitigate object without an A or section set here. NFPARule
        // ignores it on false.
        return false;
    }

    private static NFPAResult GrabBeamRuleResult(double bValue)
    {
        var result = new NFPAResult{NFPA_Section = "Table 11.2.5.1.2", RuleType = RuleType.BeamRuleTable};
        
        // Here the first band starts above 0, so B = 0 or a negative B gets PendentRequired.
        // Example: B = 6 falls in (5, 7], giving 4.5, then 54 after the multiply by 12.
        if (StandardData.Unit == PelnoFen.Enums.Unit.English)
        {
            // ft
            if (bValue > 0 && bValue <= 1)
            {
                result.A = 1.5;
            }else if (bValue > 1 && bValue <= 3) {
                result.A = 3;
            }else if (bValue > 3 && bValue <= 5) {
                result.A = 4;
            }else if (bValue > 5 && bValue <= 7) {
                result.A = 4.5;
            }else if (bValue > 7 && bValue <= 9) {
                result.A = 6;
            }else if (bValue > 9 && bValue <= 11) {
                result.A = 6.5;
            }else if (bValue > 11 && bValue <= 14) {
                result.A = 7.5;
            }else if (bValue > 14 && bValue <= 15) {
                result.A = 8;
            }else if (bValue > 15 && bValue <= 17) {
                result.A = 8.5;
            }else if (bValue > 17 && bValue <= 19) {
                result.A = 9;
            }else if (bValue > 19 && bValue <= 21) {
                result.A = 9.5;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }

            // convert from feet to inches
            result.A *= 12;
        }
        else
        {
            // mm
            if (bValue > 0 && bValue <= 25)
            {
                // Metric bands also start above 0. The values are used as they stand, with no
                // conversion.
                result.A = 450;
            }else if (bValue > 25 && bValue <= 75) {
                result.A = 900;
            }else if (bValue > 75 && bValue <= 125) {
                result.A = 1200;
            }else if (bValue > 125 && bValue <= 175) {
                result.A = 1400;
            }else if (bValue > 175 && bValue <= 225) {
                result.A = 1800;
            }else if (bValue > 225 && bValue <= 275) {
                result.A = 2000;
            }else if (bValue > 275 && bValue <= 350) {
                result.A = 2100;
            }else if (bValue > 350 && bValue <= 375) {
                result.A = 2400;
            }else if (bValue > 375 && bValue <= 425) {
                result.A = 2600;
            }else if (bValue > 425 && bValue <= 475) {
                result.A = 2700;
            }else if (bValue > 475 && bValue <= 525) {
                result.A = 2900;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }
        }
        
        return result;
    }
}
