/*
 * Named options for NFPA code, edition, sprinkler orientation, sprinkler type and unit system,
 * with no explicit numeric values.
 */
namespace ExeLoader.Enums
{
    public enum NFPACode
    {  
        NFPA13,
        NFPA13D,
        NFPA13R
    }
    public enum Edition
    {
        Year2013,
        Year2016
    }
    public enum SprinklerOrientation
    {
        Upright,
        Sidewall
    }
    public enum Unit
    {   
        Metric,
        Imperial
    }

    public enum SprinklerType
    {
        Residential,
        StandardSpray,
        Extendedcoverage
    }

}
