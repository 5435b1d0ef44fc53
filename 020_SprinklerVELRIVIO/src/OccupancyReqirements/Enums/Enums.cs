/*
 * Enumerations for design code, sprinkler type, orientation and unit; the sidewall and upright
 * property classes take their type and orientation from here.
 */
namespace OccupancyReqirements.Enums
{
    public enum NFPACode
    {
        NFPA13,
        NFPA13D,
        NFPA13R
    }

    public enum SprinklerType
    {
        Residential,
        StandardSpray,
        Extendedcoverage,
        Dry,
    }

    public enum SprinklerOrientation
    {
        Upright,
        Pendent,
        SemiRecPendent,
        HorizontalSidewall,
        VerticalSidewall,
    }

    public enum Unit
    {
        Metric,
        Imperial
    }
}
