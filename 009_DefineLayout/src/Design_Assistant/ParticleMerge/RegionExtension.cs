/*
 * Builds a united copy of a region with one or more extension regions, uniting clones so the
 * source and extension regions keep their own geometry. Both methods give the result the source's
 * color index. Before that, a source color index of 257 is changed to 5 on the source region
 * itself.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Design_Assistant.ParticleMerge
{
    public static class RegionExtension
    {
        /// <summary>
        /// Returns a clone of toBeExtended united with every extension that passes condition.
        /// With no matches the result is a plain clone.
        /// </summary>
        public static Region ExtendWithList(Region toBeExtended, List<Region> extensionList, Func<Region, bool> condition)
        {
            Region extendedRegion = toBeExtended.Clone() as Region;
            foreach (Region extention in extensionList)
            {
                // The condition sees the original extension, while the clone is what the union
                // consumes.
                if (condition(extention))
                    extendedRegion.BooleanOperation(BooleanOperationType.BoolUnite, extention.Clone() as Region);
            }
            // This writes to the caller's region, so its color changes even though the result is a
            // separate object.
            if (toBeExtended.ColorIndex == 257)
            {
                toBeExtended.ColorIndex = 5;
            }
            extendedRegion.ColorIndex = toBeExtended.ColorIndex;
            return extendedRegion;
        }
        /// <summary>
        /// Works like ExtendWithList with a single extension and no condition.
        /// </summary>
        public static Region Extend(Region toBeExtended, Region ExtensionRegion)
        {
            Region extendedRegion = toBeExtended.Clone() as Region;
            extendedRegion.BooleanOperation(BooleanOperationType.BoolUnite, ExtensionRegion.Clone() as Region);
            if (toBeExtended.ColorIndex == 257)
            {
                toBeExtended.ColorIndex = 5;
            }
            extendedRegion.ColorIndex = toBeExtended.ColorIndex;
            return extendedRegion;
        }
    }
}
