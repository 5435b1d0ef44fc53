/*
 * Builds option lists: line-weight names, the five edition years, and sprinkler spacing and
 * coverage choices. The sprinkler methods pick the sidewall or pendent table in SprinklerData by
 * orientation. A caller first gets the spacings, then passes one of them back with the same
 * orientation, kind and unit to get the matching coverages.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PelnoFen
{
    public static class FormPopulator
    {

        /// <summary>
        /// Names of the LineWeight values minus the four By… names; Remove on an absent name does
        /// nothing. Each get builds a new list.
        /// </summary>
        public static List<string> LineWeights
        {
            get
            {
                List<string> weights = Enum.GetNames(typeof(LineWeight)).ToList();
                weights.Remove("ByDIPs");
                weights.Remove("ByLineWeightDefault");
                weights.Remove("ByBlock");
                weights.Remove("ByLayer");
                return weights;
            }
        }

        public static List<string> StandardEditions { get { return new() { "2013", "2016", "2019", "2022", "2025" }; } }

        public static List<string> SprinklerSpacing(PelnoFen.Enums.SprinklerOrientation orientation, PelnoFen.Enums.SprinklerType type,PelnoFen.Enums.Unit unit)
        {
            // Only Sidewall, which its alias k_Sidewall equals, goes to the sidewall table; every
            // other orientation, including Parallel, Horizontal and SideLong, uses the pendent
            // one.
            if (orientation == Enums.SprinklerOrientation.Sidewall) return SprinklerData.GetSidewallSpacing(unit, type);
            else return SprinklerData.GetPendentSpacing(unit, type);
        }
               
        /// <summary>
        /// spacing should come from SprinklerSpacing with the same orientation, kind and unit,
        /// since the coverage tables match it exactly.
        /// </summary>
        public static List<string> SprinklerCoverage(PelnoFen.Enums.SprinklerOrientation orientation, PelnoFen.Enums.SprinklerType type,PelnoFen.Enums.Unit unit, string spacing)
        {
            if (orientation == Enums.SprinklerOrientation.Sidewall) return SprinklerData.GetSidewallCoverage(unit,type,spacing);
            else return SprinklerData.GetPendentCoverage(unit, type, spacing);
        }
    }
}
