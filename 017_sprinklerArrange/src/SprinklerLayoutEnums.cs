/*
 * Declares the sprinkler type, orientation and layout-axis enumerations; the layout search
 * compares SprinklerType to choose minimum spacing and how rows are fitted.
 */
using System.Collections.Immutable;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using PelnoFen.Enums;
using Unit = PelnoFen.Enums.Unit;

namespace sprinklerArrange
{
    public enum SprinklerType
    {
        Extended,
        Residential,
        Standard,
        ESFR,
        CMSA
    }

}
namespace sprinklerArrange.Enums
{
    public enum SprinklerOrientation
    {
        Pendent,
        Sidewall
    }
    public enum LayoutBased
    {
        XAxis,
        YAxis
    }
}
