/*
 * Five names numbered 0 to 4; the default value is StandardSpray, not Empty.
 */
namespace PelnoFen.Enums
{
    public enum SprinklerCategoryName
    {
        StandardSpray,
        ExtendedCoverage,
        Residential,
        Dry,
        Empty
    }
}
