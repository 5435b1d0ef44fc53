/*
 * Maps a sprinkler type and category number to the clause and table references for sidewall and
 * upright sprinklers, and returns them as text in a newly built properties object. Both methods
 * switch on the category number and then on the type, assign fixed strings, and return the object.
 * Nothing is cached or shared between calls. Only categories One to Four have cases, so category
 * Five, or a type not handled under a category, returns an object the switch never touched.
 * References here are bare clause numbers with no suffix.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    public class NFPA13Edition2013
    {
        /// <summary>
        /// Sidewall lookup: category One answers StandardSpray, Residential and Extendedcoverage.
        /// Categories Two to Four answer only StandardSpray and Extendedcoverage.
        /// </summary>
        public static SidewallSprinklerProperties Sidewall(SprinklerType type, CategoryNumber categoryNumber)
        {
            // A fresh object is built on every call. Any pair without a case gets it back with
            // nothing assigned.
            SidewallSprinklerProperties properties = new SidewallSprinklerProperties();

            // There is no CategoryNumber.Five branch and no default, so category Five returns the
            // untouched object.
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.7.2.2.1\r\n8.7.2.2";
                            properties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            // As in the other sidewall tables, standard spray fills
                            // MaxDistAlongWall and MaxRoomWidth and leaves MaxSpacing unassigned.
                            properties.MaxRoomWidth = "Table 8.7.2.2.1";
                            properties.MinSpacing = "8.7.3.4";
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax.Room Width: Table 8.7.2.2.1\r\nMin.Spacing: 8.7.3.4";
                            break;

                        case SprinklerType.Residential:
                            // Residential sidewall cites 8.10.3 for both the maximum and minimum
                            // spacing.
                            properties.ProtectionArea = "8.10.2.1";
                            properties.MaxSpacing = "8.10.3";
                            properties.MinSpacing = "8.10.3";
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: 8.10.3\r\nMinimum: 8.10.3";
                            break;


                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            properties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1";
                            properties.MinSpacing = ("8.9.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // Category One's extended-coverage Spacing puts the table and clause
                            // on separate lines, with no space after "Maximum:". Categories Two to
                            // Four use a different line layout, so the strings are not
                            // interchangeable.
                            properties.Spacing = "Maximum:Table 8.9.2.2.1\r\n8.9.3.1\r\nMinimum: 8.9.3.4";
                            break;
                        default:
                            break;
                    }
                    break;

                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.7.2.2.1\r\n8.7.2.2";
                            properties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            properties.MaxRoomWidth = "Table 8.7.2.2.1";
                            properties.MinSpacing = "8.7.3.4";
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax.Room Width: Table 8.7.2.2.1\r\nMin.Spacing: 8.7.3.4";
                            break;

                        case SprinklerType.Extendedcoverage:
                            // This ProtectionArea ends with a trailing CRLF, unlike the same entry
                            // in categories One, Three and Four. Code that compares or splits on
                            // lines sees an extra empty entry.
                            properties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2\r\n";
                            properties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1";
                            properties.MinSpacing = ("8.9.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: \r\n8.9.3.1\r\nTable 8.9.2.2.1\r\nMinimum:\r\n8.9.3.4";
                            break;
                        default:
                            break;
                    }
                    break;


                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.7.2.2.1\r\n8.7.2.2";
                            properties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            properties.MaxRoomWidth = "Table 8.7.2.2.1";
                            properties.MinSpacing = "8.7.3.4";
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax.Room Width: Table 8.7.2.2.1\r\nMin.Spacing: 8.7.3.4";
                            break;

                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            properties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1";
                            properties.MinSpacing = ("8.9.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: \r\n8.9.3.1\r\nTable 8.9.2.2.1\r\nMinimum:\r\n8.9.3.4";
                            break;
                        default:
                            break;
                    }
                    break;


                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.7.2.2.1\r\n8.7.2.2";
                            properties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            properties.MaxRoomWidth = "Table 8.7.2.2.1";
                            properties.MinSpacing = "8.7.3.4";
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax.Room Width: Table 8.7.2.2.1\r\nMin.Spacing: 8.7.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            properties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1";
                            properties.MinSpacing = ("8.9.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: \r\n8.9.3.1\r\nTable 8.9.2.2.1\r\nMinimum:\r\n8.9.3.4";
                            break;
                        default:
                            break;
                    }
                    break;
            }

            return properties;
        }


        /// <summary>
        /// Upright lookup: category One answers all three types, and categories Two to Four answer
        /// StandardSpray and Extendedcoverage. There is no category Five case.
        /// </summary>
        public static UprightSprinklerProperties Upright(SprinklerType type, CategoryNumber categoryNumber)
        {
            // A new object is created per call. Unmatched pairs return it unfilled.
            UprightSprinklerProperties properties = new UprightSprinklerProperties();

            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            // Standard-spray upright cites table variant (a) in categories One and
                            // Two, and variant (b) in categories Three and Four. Only that letter
                            // changes between those branches.
                            properties.ProtectionArea = "Table 8.6.2.2.1(a)";
                            properties.MaxSpacing = "Table 8.6.2.2.1(a)";
                            properties.MinSpacing = ("8.6.3.4");
                            properties.TempratureRating = ("Table 6.2.5.1\r\n8.3.2");
                            properties.Spacing = "Maximum: Table 8.6.2.2.1(a)\r\nMinimum: 8.6.3.4";
                            break;

                        case SprinklerType.Residential:
                            properties.ProtectionArea = "8.10.2.1";
                            properties.MaxSpacing = "8.10.3.1";
                            properties.MinSpacing = ("8.10.3.3");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: 8.10.3.1\r\nMinimum: 8.10.3.3";
                            break;


                        case SprinklerType.Extendedcoverage:
                            // Extended-coverage upright uses the same references in all four
                            // categories. ProtectionArea and MaxSpacing each pair a table with a
                            // clause, separated by CRLF.
                            properties.ProtectionArea = "Table 8.8.2.1.2\r\n8.8.2.2";
                            properties.MaxSpacing = "Table 8.8.2.1.2\r\n8.8.3.1";
                            properties.MinSpacing = ("8.8.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: Table 8.8.2.1.2\r\n8.8.3.1\r\nMinimum: 8.8.3.4";
                            break;
                        default:
                            break;
                    }
                    break;

                // Category Two has no Residential case, so a residential upright lookup here
                // returns an unfilled object.
                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.6.2.2.1(a)";
                            properties.MaxSpacing = "Table 8.6.2.2.1(a)";
                            properties.MinSpacing = ("8.6.3.4");
                            properties.TempratureRating = ("Table 6.2.5.1\r\n8.3.2");
                            properties.Spacing = "Maximum: Table 8.6.2.2.1(a)\r\nMinimum: 8.6.3.4";
                            break;

                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.8.2.1.2\r\n8.8.2.2";
                            properties.MaxSpacing = "Table 8.8.2.1.2\r\n8.8.3.1";
                            properties.MinSpacing = ("8.8.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: Table 8.8.2.1.2\r\n8.8.3.1\r\nMinimum: 8.8.3.4";
                            break;
                        default:
                            break;
                    }
                    break;


                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            // From category Three on, standard-spray upright switches to table
                            // variant (b).
                            properties.ProtectionArea = "Table 8.6.2.2.1(b)";
                            properties.MaxSpacing = "Table 8.6.2.2.1(b)";
                            properties.MinSpacing = ("8.6.3.4");
                            properties.TempratureRating = ("Table 6.2.5.1\r\n8.3.2");
                            properties.Spacing = "Maximum: Table 8.6.2.2.1(b)\r\nMinimum: 8.6.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.8.2.1.2\r\n8.8.2.2";
                            properties.MaxSpacing = "Table 8.8.2.1.2\r\n8.8.3.1";
                            properties.MinSpacing = ("8.8.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: Table 8.8.2.1.2\r\n8.8.3.1\r\nMinimum: 8.8.3.4";
                            break;
                        default:
                            break;
                    }
                    break;


                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            properties.ProtectionArea = "Table 8.6.2.2.1(b)";
                            properties.MaxSpacing = "Table 8.6.2.2.1(b)";
                            properties.MinSpacing = ("8.6.3.4");
                            properties.TempratureRating = ("Table 6.2.5.1\r\n8.3.2");
                            properties.Spacing = "Maximum: Table 8.6.2.2.1(b)\r\nMinimum: 8.6.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            properties.ProtectionArea = "Table 8.8.2.1.2\r\n8.8.2.2";
                            properties.MaxSpacing = "Table 8.8.2.1.2\r\n8.8.3.1";
                            properties.MinSpacing = ("8.8.3.4");
                            properties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            properties.Spacing = "Maximum: Table 8.8.2.1.2\r\n8.8.3.1\r\nMinimum: 8.8.3.4";
                            break;
                        default:
                            break;
                    }
                    break;
            }

            // The object is returned whether or not any case assigned its fields.
            return properties;
        }
    }

}
