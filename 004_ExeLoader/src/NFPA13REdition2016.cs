/*
 * Looks up the reference text for a sprinkler's properties from its sprinkler type and occupancy
 * category. Each of the two static methods builds a new properties object and fills its text
 * fields with clause and table citations. Sidewall and Upright have the same shape: an outer
 * switch on the category and an inner switch on the type, with no state kept between calls. The
 * fields hold display text only, with \r\n separating lines, and nothing is computed. The category
 * enum comes through the alias declared above, from a different namespace than SprinklerType. A
 * pairing with no matching case returns the object just as its constructor left it.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader;

/// <summary>
/// Holds no instance or static fields, so the two methods share nothing and can be called in any
/// order.
/// </summary>
public class NFPA13REdition2016
{
    /// <summary>
    /// Returns sidewall citations. Standard spray entries fill MaxDistAlongWall and MaxRoomWidth,
    /// while residential and extended coverage entries fill MaxSpacing instead, so a caller must
    /// check which of these is set for the chosen type. For example, (StandardSpray, Three) sets
    /// ProtectionArea to two citations on separate lines and never assigns MaxSpacing.
    /// </summary>
    public static SidewallSprinklerProperties Sidewall(SprinklerType type, CategoryNumber categoryNumber)
    {
        // Created before the switch so there is always something to return; any field not assigned
        // below keeps whatever value the properties constructor gives it.
        SidewallSprinklerProperties nfpa13Properties = new();

        // There is no default branch, so a category without a case here goes straight to the
        // return with an unfilled object.
        switch (categoryNumber)
        {
            // Category One handles all three sprinkler types; Categories Three and Four do the
            // same, while Two and Five omit Residential.
            case CategoryNumber.One:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            // Cites both the table and its parent clause, joined by \r\n so that
                            // they show on two lines.
                            nfpa13Properties.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            nfpa13Properties.MaxDistAlongWall = "Table 8.7.2.2.1[NFPA 13]";
                            nfpa13Properties.MaxRoomWidth = "Table 8.7.2.2.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.7.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            // Spacing gathers the along-wall, room-width and minimum citations
                            // into one labelled multi-line text that mirrors the three separate
                            // fields above, so editing one of those fields means editing this text
                            // too.
                            nfpa13Properties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMax.Room Width: Table 8.7.2.2.1[NFPA 13]\r\nMin.Spacing: 8.7.3.4[NFPA 13]";
                            break;
                        // Residential entries give bare clause numbers with no [NFPA 13] suffix,
                        // and the same clause pair serves for area, max and min spacing.
                        case SprinklerType.Residential:
                            nfpa13Properties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.TempratureRating = "6.2.3";
                            nfpa13Properties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                        // Extended coverage cites the 8.9 clauses, where standard spray cites 8.7.
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.9.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            nfpa13Properties.Spacing = "Maximum: 8.9.3.1 [NFPA 13]\r\nTable 8.9.2.2.1 [NFPA 13]\r\nMinimum: 8.9.3.4 [NFPA 13]";
                            break;
                    }
                    // Each inner switch and each outer case block needs its own break, because C#
                    // does not allow control to fall from one case into the next.
                    break;
                }

            // Category Two has no Residential case, so (Residential, Two) returns an object with
            // no field set by this method.
            case CategoryNumber.Two:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            // Unlike Categories One, Three and Four, the protection area here
                            // cites only the table, with a space before the suffix.
                            nfpa13Properties.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]";
                            nfpa13Properties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            nfpa13Properties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            nfpa13Properties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            // Max spacing here cites subclause 8.9.3.1.1, as Category Five does,
                            // while One, Three and Four cite 8.9.3.1.
                            nfpa13Properties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.9.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            // The minimum citation at the end of this text carries no [NFPA 13]
                            // suffix.
                            nfpa13Properties.Spacing = "Maximum: 8.9.3.1.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum: 8.9.3.4";
                            break;
                    }
                    break;
                }

            // Category Three lists Residential last, after extended coverage, while Category One
            // lists it second; the order of cases has no effect on the result.
            case CategoryNumber.Three:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            nfpa13Properties.MaxDistAlongWall = "Table 8.7.2.2.1[NFPA 13]";
                            nfpa13Properties.MaxRoomWidth = "Table 8.7.2.2.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.7.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            nfpa13Properties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMax. Room Width: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.9.3.4[NFPA 13]";
                            // Temperature rating cites the same clauses as in Category One, but
                            // without suffixes.
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // The text begins with \r\n, so it starts with an empty line when
                            // shown; the residential Spacing below does the same.
                            nfpa13Properties.Spacing = "\r\nMaximum: 8.9.3.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum:8.9.3.4[NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            nfpa13Properties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.TempratureRating = "6.2.3";
                            nfpa13Properties.Spacing = "\r\nMaximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                    }
                    break;
                }
            // Category Four standard spray reuses the Category Three strings exactly.
            case CategoryNumber.Four:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            nfpa13Properties.MaxDistAlongWall = "Table 8.7.2.2.1[NFPA 13]";
                            nfpa13Properties.MaxRoomWidth = "Table 8.7.2.2.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.7.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            nfpa13Properties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMax. Room Width: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            // Here the clause is listed before the table in both fields, the
                            // reverse of the order used by the other categories.
                            nfpa13Properties.ProtectionArea = "8.9.2.2[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "8.9.3.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.9.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "8.3.2\r\nTable 6.2.5.1";
                            nfpa13Properties.Spacing = "Maximum: 8.9.3.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum:\r\n8.9.3.4[NFPA 13]";
                            break;
                        // Category Four residential cites only 6.2.3.5.1, without the 6.4.6 that
                        // Categories One and Three add.
                        case SprinklerType.Residential:
                            nfpa13Properties.ProtectionArea = "6.2.3.5.1";
                            nfpa13Properties.MaxSpacing = "6.2.3.5.1";
                            nfpa13Properties.MinSpacing = "6.2.3.5.1";
                            nfpa13Properties.TempratureRating = "6.2.3";
                            nfpa13Properties.Spacing = "Maximum: 6.2.3.5.1\r\nMinimum: 6.2.3.5.1";
                            break;
                    }
                    break;
                }
            // Category Five, like Two, has no Residential case.
            case CategoryNumber.Five:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]";
                            nfpa13Properties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            nfpa13Properties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 8.3.2.5 (a),(b) & Table 6.2.5.1";
                            nfpa13Properties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.9.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 8.3.2.5 (a),(b) & Table 6.2.5.1";
                            nfpa13Properties.Spacing = "Maximum: 8.9.3.1.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum: 8.9.3.4";
                            break;
                    }
                    break;
                }
        }
        // A new object is returned on every call, so a caller may change it without affecting
        // later lookups.
        return nfpa13Properties;
    }


    /// <summary>
    /// Returns upright citations in the same way as Sidewall, but fills MaxSpacing for every type
    /// it handles and never sets the along-wall or room-width fields. Standard spray picks Table
    /// 8.6.2.2.1(a) for Categories One, Two and Five and 8.6.2.2.1(b) for Three and Four; for
    /// example, (StandardSpray, Four) gives MaxSpacing "Table 8.6.2.2.1(b) [NFPA 13]".
    /// </summary>
    public static UprightSprinklerProperties Upright(SprinklerType type, CategoryNumber categoryNumber)
    {
        // As in Sidewall, an unmatched pairing returns this object as constructed.
        UprightSprinklerProperties nfpa13Properties = new();

        // No default branch; Residential is handled only for Categories One, Three and Four.
        switch (categoryNumber)
        {
            case CategoryNumber.One:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.6.2.2.1(a) [NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.6.2.2.1(a) [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            // Spacing repeats the MaxSpacing and MinSpacing citations under
                            // Maximum and Minimum labels, so a change to either field should also
                            // be made here.
                            nfpa13Properties.Spacing = "Maximum: Table 8.6.2.2.1(a) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            nfpa13Properties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.TempratureRating = "6.2.3";
                            nfpa13Properties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                        // Category One extended coverage cites the 8.8 table and clause without
                        // any [NFPA 13] suffix, and names only the table for protection area.
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.8.2.1.2";
                            nfpa13Properties.MaxSpacing = "Table 8.8.2.1.2";
                            nfpa13Properties.MinSpacing = "8.8.3.4";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            nfpa13Properties.Spacing = "Maximum: Table 8.8.2.1.2\r\nMinimum: 8.8.3.4";
                            break;
                    }
                    break;
                }

            case CategoryNumber.Two:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.6.2.2.1(a) [NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.6.2.2.1(a) [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            nfpa13Properties.Spacing = "Maximum: Table 8.6.2.2.1(a) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.8.3.4[NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            nfpa13Properties.Spacing = "Maximum: Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]\r\nMinimum: 8.8.3.4[NFPA 13]";
                            break;
                    }
                    break;
                }

            case CategoryNumber.Three:
                {
                    switch (type)
                    {
                        // Categories Three and Four switch standard spray to Table 8.6.2.2.1(b),
                        // while the minimum spacing clause stays 8.6.3.4.
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            nfpa13Properties.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.8.3.4 [NFPA 13]";
                            // Only the second citation carries the suffix here.
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2[NFPA 13]";
                            nfpa13Properties.Spacing = "Maximum: Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            nfpa13Properties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            nfpa13Properties.TempratureRating = "6.2.3";
                            nfpa13Properties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                    }
                    break;
                }
            case CategoryNumber.Four:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            nfpa13Properties.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.8.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2 [NFPA 13]";
                            nfpa13Properties.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                        // Residential in Category Four cites only 6.2.3.5.1, which matches the
                        // Sidewall Category Four entry.
                        case SprinklerType.Residential:
                            nfpa13Properties.ProtectionArea = "6.2.3.5.1";
                            nfpa13Properties.MaxSpacing = "6.2.3.5.1";
                            nfpa13Properties.MinSpacing = "6.2.3.5.1";
                            nfpa13Properties.TempratureRating = "6.2.3";
                            nfpa13Properties.Spacing = "Maximum: 6.2.3.5.1\r\nMinimum: 6.2.3.5.1";
                            break;
                    }
                    break;
                }
            // Category Five goes back to Table 8.6.2.2.1(a), with the same citations as Categories
            // One and Two.
            case CategoryNumber.Five:
                {
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            nfpa13Properties.ProtectionArea = "Table 8.6.2.2.1(a) [NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.6.2.2.1(a) [NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2 [NFPA 13]";
                            nfpa13Properties.Spacing = "Maximum: Table 8.6.2.2.1(a) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        // Like Category One, extended coverage here names only the table for
                        // protection area, but this entry adds suffixes.
                        case SprinklerType.Extendedcoverage:
                            nfpa13Properties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]";
                            nfpa13Properties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]";
                            nfpa13Properties.MinSpacing = "8.8.3.4 [NFPA 13]";
                            nfpa13Properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2 [NFPA 13]";
                            nfpa13Properties.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                    }
                    break;
                }
        }
        // Returns the filled object, or the untouched one when the category and type pair had no
        // case.
        return nfpa13Properties;
    }
}
