/*
 * Looks up, for a sidewall or upright sprinkler of a given type and category number, the clause
 * and table references that apply to each design property, and returns them as text in a new
 * properties object. Each method switches first on the category number and then on the sprinkler
 * type, copies fixed strings into the object's fields and returns it. No state is shared between
 * calls, and no order of calls is needed. A type and category pair with no matching case comes
 * back with its fields as the constructor left them. The residential entries cite bare clause
 * numbers, while the standard-spray and extended-coverage entries add an "[NFPA 13]" suffix.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    public class NFPA13DEdition2016
    {
        /// <summary>
        /// Returns the sidewall references for the pair. Residential is answered in every listed
        /// category. StandardSpray and Extendedcoverage are answered only in categories Two and
        /// Five.
        /// </summary>
        public static SidewallSprinklerProperties Sidewall(SprinklerType type, CategoryNumber categoryNumber)
        {
            // A fresh object is built on every call, so callers may change the result without
            // affecting later lookups. Pairs with no matching case get this object back with
            // nothing assigned.
            SidewallSprinklerProperties properties = new SidewallSprinklerProperties();

            // The switch has no default, so a category value not listed here skips straight to the
            // return.
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        // The residential strings are the same in all five categories. Editing one
                        // copy leaves the other four unchanged.
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            // Spacing joins the maximum and minimum references with CRLF, so it
                            // shows as two lines: "Maximum: 8.1.3.1.1" and "Minimum: 8.1.3.1.1".
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        default:
                            break;
                    }
                    break;

                // Category Two answers all three sprinkler types. The inner switch's default
                // leaves any other type empty.
                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;

                        case SprinklerType.StandardSpray:
                            // This ProtectionArea holds two references separated by CRLF, the
                            // table first and the clause second.
                            properties.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            // For sidewall standard spray, the maximum limit is split into
                            // MaxDistAlongWall and MaxRoomWidth, and MaxSpacing is not assigned at
                            // all. Code that reads MaxSpacing for this type gets whatever the
                            // constructor set.
                            properties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            properties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            properties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            properties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            // The display text labels each limit, so it reads as "Max. Distance
                            // Along the Wall:", then the table on its own line, then the room
                            // width and minimum spacing lines.
                            properties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;

                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            // Extended coverage uses MaxSpacing, which combines a table and a
                            // clause, rather than the wall-distance and room-width pair.
                            properties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            properties.MinSpacing = ("8.9.3.4[NFPA 13]");
                            properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            properties.Spacing = "Maximum: \r\n8.9.3.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum:\r\n8.9.3.4[NFPA 13]";
                            break;
                        default:
                            break;
                    }
                    break;


                // Categories Three and Four answer only Residential. A sidewall standard-spray or
                // extended-coverage lookup there returns an unfilled object.
                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        default:
                            break;
                    }
                    break;


                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        default:
                            break;
                    }
                    break;


                // Category Five answers the same three types as category Two.
                case CategoryNumber.Five:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;

                        case SprinklerType.StandardSpray:
                            // The standard-spray and extended-coverage strings here are not
                            // character-for-character the same as category Two's. They differ in
                            // spacing, a trailing CRLF and the clause text in Spacing, so merging
                            // the two branches would change the returned text.
                            properties.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]\r\n 8.7.2.2[NFPA 13]";
                            properties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            properties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            properties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            properties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;

                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]\r\n";
                            properties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            properties.MinSpacing = ("8.9.3.4[NFPA 13]");
                            properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            properties.Spacing = "Maximum: \r\n8.9.3.1.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum:\r\n8.9.3.4";
                            break;
                        default:
                            break;
                    }
                    break;
            }

            return properties;
        }


        /// <summary>
        /// Returns the upright references for the pair. Upright results only use MaxSpacing for the
        /// maximum, never a wall or width split.
        /// </summary>
        public static UprightSprinklerProperties Upright(SprinklerType type, CategoryNumber categoryNumber)
        {
            // A new object is created for each call. Unmatched pairs return it with nothing
            // assigned.
            UprightSprinklerProperties properties = new UprightSprinklerProperties();

            // Category One answers only Residential. Two and Five answer all three types, and
            // Three and Four answer only Residential.
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;

                        default:
                            break;
                    }
                    break;

                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            // Upright standard spray cites variant (b) of its table for both
                            // protection area and maximum spacing, in categories Two and Five.
                            properties.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            properties.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            properties.MinSpacing = ("8.6.3.4 [NFPA 13]");
                            properties.TempratureRating = ("Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]");
                            properties.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;

                        case SprinklerType.Extendedcoverage:
                            // Extended-coverage upright pairs the table with a clause in both
                            // ProtectionArea and MaxSpacing, separated by CRLF.
                            properties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            properties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]";
                            properties.MinSpacing = ("8.8.3.4[NFPA 13]");
                            properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            // Spacing gives three lines here: the maximum table, the maximum
                            // clause, and then the minimum clause.
                            properties.Spacing = "Maximum: Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]\r\nMinimum: 8.8.3.4[NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        default:
                            break;
                    }
                    break;


                // As with sidewall, categories Three and Four give upright results only for
                // Residential.
                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        default:
                            break;
                    }
                    break;


                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        default:
                            break;
                    }
                    break;


                // Category Five repeats category Two's three types. The extended-coverage Spacing
                // string here differs in spacing before "[NFPA 13]".
                case CategoryNumber.Five:
                    switch (type)
                    {
                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.1.3.1.1";
                            properties.MaxSpacing = "8.1.3.1.1";
                            properties.MinSpacing = "8.1.3.1.1";
                            properties.TempratureRating = "7.5.6";
                            properties.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            properties.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            properties.MinSpacing = ("8.6.3.4 [NFPA 13]");
                            properties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            properties.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;

                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            properties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]";
                            properties.MinSpacing = ("8.8.3.4 [NFPA 13]");
                            properties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2 [NFPA 13]";
                            properties.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                        default:
                            break;
                    }
                    break;
            }

            // The same object is returned whether it was filled in or not. An empty result cannot
            // be told from a filled one except by checking its fields.
            return properties;
        }
    }

}
