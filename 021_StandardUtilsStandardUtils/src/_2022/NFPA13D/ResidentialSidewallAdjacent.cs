/*
 * Finds A for an obstruction beside a residential sidewall sprinkler in two steps. If the width D
 * is within 750 mm or 30 in, A comes from the (D - 200) + B or (D - 8) + B formula. Wider
 * obstructions fall to the adjacent-soffit table. There is no ignore step, and the obstruction
 * type is never read.
 */
namespace StandardUtils.StandardUtils._2022.NFPA13D;

internal class ResidentialSidewallAdjacent
{
    public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
    {
        // Replaced by CanMitigate's out value before any return.
        var result = new NFPAResult();

        if (CanMitigate(obstruction, bValue, out result))
        {
            return result;
        }
        
        // With English or Metric units, reached only when the width exceeds the formula limit.
        return BeamRuleForAdjacentSoffit(bValue);
    }

    private static NFPAResult BeamRuleForAdjacentSoffit(double b)
    {
        var result = new NFPAResult
        {
            NFPA_Section = "Table 8.2.5.4.2(b)",
            RuleType = RuleType.BeamRuleTable
        };

        // Any unit other than Metric uses the inch bands. The first band includes B = 0. Example:
        // B = 150 mm falls in (125, 175], so A = 1400.
        if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
        {
            if (b >= 0 && b <= 25)
            {
                result.A = 450;
            }else if (b > 25 && b <= 75) {
                result.A = 900;
            }else if (b > 75 && b <= 125) {
                result.A = 1200;
            }else if (b > 125 && b <= 175) {
                result.A = 1400;
            }else if (b > 175 && b <= 225) {
                result.A = 1800;
            }else if (b > 225 && b <= 275) {
                result.A = 2000;
            }else if (b > 275 && b <= 350) {
                result.A = 2100;
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }
        }
        else
        {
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
            }else {
                result.A = 1.382840872971012e+307;
                result.RuleType = RuleType.PendentRequired;
            }

            // Example: B = 4 falls in (3, 5], giving 4, then 48. B above 14 is scaled as well.
            result.A *= 12;
        }
        
        return result;
    }
    
    private static bool CanMitigate(IObstruction obstruction, double b, out NFPAResult result)
    {
        result = new NFPAResult{RuleType = RuleType.CanMitigate};
        
        // Any width up to 750 mm qualifies, however narrow. Example: D = 400 mm and B = 60 mm give
        // A = 260 mm.
        if (StandardData.Unit == PelnoFen.Enums.Unit.Metric && obstruction.Width <= 750)
        {
            result.A = Math.Round(obstruction.Width - 200 + b, 2);
            result.NFPA_Section = $"Fig 8.2.5.4.2(d) and A ≥ (D-200) + B\n" +
                                  $"D = {obstruction.Width}\n" +
                                  $"B = {b}\n" +
                                  $"A ≥ ({obstruction.Width}- 200) + {b} mm\n" +
                                  $"A ≥ {obstruction.Width - 200 + b} mm";
            return true;
        }
        else if (StandardData.Unit == PelnoFen.Enums.Unit.English && obstruction.Width <= 30)
        {
            result.A = Math.Round(obstruction.Width - 8 + b, 2);
            result.NFPA_Section = $"Fig 8.2.5.4.2(d) and A ≥ (D-8) + B\n" +
                                  $"D = {obstruction.Width}\n" +
                                  $"B = {b}\n" +
                                  $"A ≥ ({obstruction.Width}- 8) + {b} in\n" +
                                  $"A ≥ {obstruction.Width - 8 + b} in";
            return true;
        }
        return false;
    }
}
