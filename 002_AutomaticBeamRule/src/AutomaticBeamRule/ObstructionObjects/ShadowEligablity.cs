/*
 * Decides whether an obstruction counts for a sprinkler's shadow. The object must pass the
 * deflector check, must not be a small pipe, and must contain the sprinkler inside its calculation
 * zone.
 */
using AutomaticBeamRule.ObstructionObjects.ZoneCreators;

using PelnoFen.Enums;
using NSVLibUtils;

using System;

using ObjectType = PelnoFen.Enums.BRAVOTRAObjects.ObjectType;

namespace AutomaticBeamRule.ObstructionObjects;

internal class ShadowEligablity
{
    internal static bool IsEligibleItem(ObstructionObject item, double deflectorHeight, IObjectSprinkler sprinkler)
    {
        if (!IsDeflectorOK(item, deflectorHeight))
        {
            return false;
        }
        if (!ExcludePipe(item))
        {
            return false;
        }
        // IsInZone rebuilds the object's zones, so it runs only after the two simpler checks pass.
        if (!IsInZone(sprinkler, item))
        {
            return false;
        }

        return true;
    }

    private static bool ExcludePipe(ObstructionObject item)
    {
        var obstructions = ObstructionStandard.GetInstance();
        // Returns false to exclude. A T_MEP object 3 by 5 with AllowablePipe 6 has a largest side
        // of 5, which is below 6, so it is excluded.
        if (item.Type is ObjectType.T_MEP &&
            Math.Max(item.Dimension.X, item.Dimension.Y) < obstructions.AllowablePipe)
        {
            return false;
        }
        return true;
    }

    /// <summary>
    /// A deflector farther from the ceiling than the object fails. Otherwise it passes only within
    /// DeflectorDifferance: object 10, deflector 8 and allowance 3 give a difference of 2, so true.
    /// </summary>
    internal static bool IsDeflectorOK(ObstructionObject item, double deflectorHeight)
    {
        var obstructions = ObstructionStandard.GetInstance();
        if (deflectorHeight > item.ObjectHeightFromCeiling)
        {
            return false;
        }
        if (Math.Abs(deflectorHeight - item.ObjectHeightFromCeiling) < obstructions.DeflectorDifferance)
        {
            return true;
        }
        return false;
    }

    internal static bool IsInZone(IObjectSprinkler sprinkler, ObstructionObject item)
    {
        // Rebuilds the object's zones for this sprinkler's deflector before testing the
        // sprinkler's position against them.
        var objectTemp = item.AdjustObject(sprinkler.Position, sprinkler.DeflectorFromCeiling);

        if (Check.IsPointInside(objectTemp.CalculationZone.ZoneRegion, sprinkler.Position))
        {
            return true;
        }
        else
        {
            return false;
        }
    }
}
