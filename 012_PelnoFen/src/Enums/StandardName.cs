/*
 * The underscore spellings compare equal to the three codes, and Standard082 follows NFPA13R as 3.
 */
namespace PelnoFen.Enums
{
    public enum StandardName
    {
        NFPA13,
        NFPA13D,
        NFPA13R,
        NFPA_13 = NFPA13, NFPA_13D = NFPA13D, NFPA_13R = NFPA13R,
        Standard082
    }
}
