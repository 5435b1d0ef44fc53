/*
 * Gives A for a soffit facing an extended-coverage sidewall sprinkler. NFPARule first checks
 * whether B and the obstruction's depth, width and height all fall within fixed limits. If so, the
 * result is CanIgnore with A = 0, and those four inputs are copied into the result's Metadata.
 * Otherwise B is looked up in a front-soffit table, and StandardData.Unit chooses the inch or
 * millimetre limits and bands on both paths.
 */
using PelnoFen;

namespace StandardUtils.StandardUtils._2019.NFPA13;

internal class ExtendedCoverageSidewallFront
{
    public static NFPAResult NFPARule(IObstruction obstruction, double bValue)
    {
        // Replaced by the out value of CanIgnore before either return.
        var result = new NFPAResult();

        // can ignore the distance to obstruction soffit
        if (CanIgnore(obstruction, bValue, out result))
        {
            return result;
        }
        
        return GrabBeamRuleResult(bValue);
    }
    
    /// <summary>
    /// All four limits are inclusive and must hold together; any unit other than English uses the
    /// metric limits. The English depth limit works out to 180 from 15 * 12.
    /// </summary>
    private static bool CanIgnore(IObstruction obstruction, double bValue, out NFPAResult resutl)
    {
        resutl = new NFPAResult{A = 0, RuleType = RuleType.CanIgnore, NFPA_Section = "Table 11.3.6.1.4"};
        
        if (StandardData.Unit == PelnoFen.Enums.Unit.English)
        {
            if (bValue <= 48 &&
                obstruction.Depth <= 15 * 12 &&
                obstruction.Width <= 30 &&
                obstruction.Height <= 200)
            {
                // Metadata is written only when every limit passes. Each key is built from one
                // property and the current unit, so the inputs can be read back per property.
                resutl.Metadata[ValueId.GetPropertyName(Property.Width, StandardData.Unit)] = obstruction.Width;
                resutl.Metadata[ValueId.GetPropertyName(Property.Depth, StandardData.Unit)] = obstruction.Depth;
                resutl.Metadata[ValueId.GetPropertyName(Property.Height, StandardData.Unit)] = obstruction.Height;
                resutl.Metadata[ValueId.GetPropertyName(Property.B, StandardData.Unit)] = bValue;
                return true;
            }
        }
        else
        {
            if (bValue <= 1200 && 
                obstruction.Depth <= 4600 && 
                obstruction.Width <= 760 && 
                obstruction.Height <= 5000)
            {
                resutl.Metadata[ValueId.GetPropertyName(Property.Width, StandardData.Unit)] = obstruction.Width;
                resutl.Metadata[ValueId.GetPropertyName(Property.Depth, StandardData.Unit)] = obstruction.Depth;
                resutl.Metadata[ValueId.GetPropertyName(Property.Height, StandardData.Unit)] = obstruction.Height;
                resutl.Metadata[ValueId.GetPropertyName(Property.B, StandardData.Unit)] = bValue;
                return true;
            }
        }

        return false;
    }

    private static NFPAResult GrabBeamRuleResult(double bValue)
    {
        var result = new NFPAResult
        {
            RuleType = RuleType.BeamRuleTable,
            NFPA_Section = "Table 11.3.6.1.4"
        };

        // Any unit other than Metric takes the inch branch. Here the first band includes B = 0.
        if (StandardData.Unit == PelnoFen.Enums.Unit.Metric)
        {
            // mm
            if (bValue >= 0 && bValue <= 25)
            {
                // Example: B = 120 mm falls in (100, 150], so A = 3900, with no conversion.
                result.A = 2400;
            }else if (bValue > 25 && bValue <= 50) {
                result.A = 3000;
            }else if (bValue > 50 && bValue <= 75) {
                result.A = 3300;
            }else if (bValue > 75 && bValue <= 100) {
                result.A = 3600;
            }else if (bValue > 100 && bValue <= 150) {
                result.A = 3900;
            }else if (bValue > 150 && bValue <= 175) {
                result.A = 4200;
            }else if (bValue > 175 && bValue <= 225) {
                result.A = 4500;
            }else if (bValue > 225 && bValue <= 275) {
                result.A = 4800;
            }else if (bValue > 275 && bValue <= 350) {
                result.A = 5100;
            }else {
                result.A = double.MaxValue;
                result.RuleType = RuleType.PendentRequired;
            }
        }
        else
        {
            // in
            if (bValue >= 0 && bValue <= 1)
            {
                result.A = 8;
            }else if (bValue > 1 && bValue <= 2) {
                result.A = 10;
            }else if (bValue >= 2 && bValue <= 3) {
                // At B = 2 the earlier (1, 2] branch matches first and gives 10, so this band only
                // takes values above 2.
                result.A = 11;
            }else if (bValue > 3 && bValue <= 4) {
                result.A = 12;
            }else if (bValue > 4 && bValue <= 6) {
                result.A = 13;
            }else if (bValue > 6 && bValue <= 7) {
                result.A = 14;
            }else if (bValue > 7 && bValue <= 9) {
                result.A = 15;
            }else if (bValue > 9 && bValue <= 11) {
                result.A = 16;
            }else if (bValue > 11 && bValue <= 14) {
                result.A = 17;
            }else {
                result.A = double.MaxValue;
                result.RuleType = RuleType.PendentRequired;
            }

            // Example: B = 5 falls in (4, 6], so A = 13, then 156 after the multiply.
            result.A *= 12;
        }
        
        return result;
    }
}
