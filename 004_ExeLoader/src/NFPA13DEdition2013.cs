/*
 * Maps a sprinkler type and category number to the reference strings shown for a sidewall or
 * upright sprinkler when NFPA13D and Year2013 are selected. Each static method builds a new
 * properties object, switches first on category and then on type, and fills the matching strings.
 * FillSubtitleInPanel reads the ProtectionArea, Spacing and TempratureRating strings from that
 * object. Residential entries carry identical references in all five categories. Standard-spray
 * and extended-coverage entries exist only for categories Two and Five, and their text is tagged
 * "[NFPA 13]". Unlisted combinations return an object whose strings are left at their defaults.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    /// <summary>
    /// The class keeps no state: both members are static and nothing is held between calls.
    /// </summary>
    public class NFPA13DEdition2013
    {
        /// <summary>
        /// Sidewall standard spray fills MaxDistAlongWall and MaxRoomWidth instead of MaxSpacing,
        /// and its Spacing text has three captioned parts rather than two.
        /// </summary>
        public static SidewallSprinklerProperties Sidewall(SprinklerType type, CategoryNumber categoryNumber)
        {
            // Created before the switch, so every path, matched or not, returns this same
            // instance.
            SidewallSprinklerProperties sideWall = new SidewallSprinklerProperties();
            // Both enums are compared as int values. A value with no case here matches nothing,
            // and the object comes back unfilled.
            switch ((int)categoryNumber)
            {

                case (int)CategoryNumber.One:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            sideWall.ProtectionArea = "8.1.3.1.1";
                            sideWall.MaxSpacing = "8.1.3.1.1";
                            sideWall.MinSpacing = "8.1.3.1.1";
                            sideWall.TempratureRating = "7.5.6";
                            // Spacing joins the maximum and minimum references with \r\n, so a
                            // label shows them on two lines.
                            sideWall.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Two:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            sideWall.ProtectionArea = "8.1.3.1.1";
                            sideWall.MaxSpacing = "8.1.3.1.1";
                            sideWall.MinSpacing = "8.1.3.1.1";
                            sideWall.TempratureRating = "7.5.6";
                            sideWall.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;

                        case (int)SprinklerType.StandardSpray:
                            // ProtectionArea and TempratureRating each hold two references
                            // separated by \r\n.
                            sideWall.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            sideWall.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            sideWall.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            sideWall.MinSpacing = "8.7.3.4 [NFPA 13]";
                            sideWall.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            // The three captions in this text parallel the three separate fields
                            // set above and the three captions SpacingSubtitle returns for a
                            // standard-spray sidewall.
                            sideWall.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;

                        case (int)SprinklerType.Extendedcoverage:
                            sideWall.ProtectionArea = "Table 8.9.2.2.1 [NFPA 13]\r\n8.9.2.2 [NFPA 13]\r\n";
                            sideWall.MaxSpacing = "Table 8.9.2.2.1 [NFPA 13]\r\n8.9.3.1 [NFPA 13]";
                            sideWall.MinSpacing = "8.9.3.4[NFPA 13]";
                            sideWall.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            // This Spacing text splits into five lines: "Maximum: ", two
                            // references, "Minimum:", and one reference.
                            sideWall.Spacing = "Maximum: \r\n8.9.3.1.1 [NFPA 13]\r\nTable 8.9.2.2.1 [NFPA 13]\r\nMinimum:\r\n8.9.3.4";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Three:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            sideWall.ProtectionArea = "8.1.3.1.1";
                            sideWall.MaxSpacing = "8.1.3.1.1";
                            sideWall.MinSpacing = "8.1.3.1.1";
                            sideWall.TempratureRating = "7.5.6";
                            sideWall.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Four:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            sideWall.ProtectionArea = "8.1.3.1.1";
                            sideWall.MaxSpacing = "8.1.3.1.1";
                            sideWall.MinSpacing = "8.1.3.1.1";
                            sideWall.TempratureRating = "7.5.6";
                            sideWall.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                // Category Five lists the same three types as Category Two.
                case (int)CategoryNumber.Five:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            sideWall.ProtectionArea = "8.1.3.1.1";
                            sideWall.MaxSpacing = "8.1.3.1.1";
                            sideWall.MinSpacing = "8.1.3.1.1";
                            sideWall.TempratureRating = "7.5.6";
                            sideWall.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        case (int)SprinklerType.StandardSpray:
                            sideWall.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]\r\n 8.7.2.2[NFPA 13]";
                            sideWall.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            sideWall.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            sideWall.MinSpacing = "8.7.3.4 [NFPA 13]";
                            sideWall.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            sideWall.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case (int)SprinklerType.Extendedcoverage:
                            sideWall.ProtectionArea = "Table 8.9.2.2.1 [NFPA 13]\r\n8.9.2.2 [NFPA 13]";
                            sideWall.MaxSpacing = "Table 8.9.2.2.1 [NFPA 13]\r\n8.9.3.1 [NFPA 13]";
                            sideWall.MinSpacing = "8.9.3.4 [NFPA 13]";
                            sideWall.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            sideWall.Spacing = "Maximum: \r\n8.9.3.1.1 [NFPA 13]\r\nTable 8.9.2.2.1 [NFPA 13]\r\nMinimum:\r\n8.9.3.4 [NFPA 13]";
                            break;
                    }
                    break;
            }


            // Returned whether or not any case matched, so this method never returns null.
            return sideWall;

        }

        /// <summary>
        /// Upright standard spray and extended coverage fill MaxSpacing and MinSpacing. Their
        /// Spacing text therefore uses the two-caption Maximum/Minimum form that SpacingSubtitle
        /// gives for Upright.
        /// </summary>
        public static UprightSprinklerProperties Upright(SprinklerType type, CategoryNumber categoryNumber)
        {
            UprightSprinklerProperties upright = new UprightSprinklerProperties();

            // Categories One, Three and Four list only Residential; asking for another type there
            // returns an unfilled object.
            switch ((int)categoryNumber)
            {

                case (int)CategoryNumber.One:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            upright.ProtectionArea = "8.1.3.1.1";
                            upright.MaxSpacing = "8.1.3.1.1";
                            upright.MinSpacing = "8.1.3.1.1";
                            upright.TempratureRating = "7.5.6";
                            upright.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Two:
                    switch ((int)type)
                    {
                        // Case order in the inner switches differs between categories and has no
                        // effect, since each case ends with break.
                        case (int)SprinklerType.StandardSpray:
                            upright.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            upright.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            upright.MinSpacing = "8.6.3.4 [NFPA 13]";
                            upright.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            upright.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case (int)SprinklerType.Extendedcoverage:
                            upright.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            upright.MaxSpacing = "Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]";
                            upright.MinSpacing = "8.8.3.4[NFPA 13]";
                            upright.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            // This shows as three lines: the maximum table reference, the maximum
                            // section, then the minimum.
                            upright.Spacing = "Maximum: Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                        case (int)SprinklerType.Residential:
                            upright.ProtectionArea = "8.1.3.1.1";
                            upright.MaxSpacing = "8.1.3.1.1";
                            upright.MinSpacing = "8.1.3.1.1";
                            upright.TempratureRating = "7.5.6";
                            upright.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Three:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            upright.ProtectionArea = "8.1.3.1.1";
                            upright.MaxSpacing = "8.1.3.1.1";
                            upright.MinSpacing = "8.1.3.1.1";
                            upright.TempratureRating = "7.5.6";
                            upright.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Four:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            upright.ProtectionArea = "8.1.3.1.1";
                            upright.MaxSpacing = "8.1.3.1.1";
                            upright.MinSpacing = "8.1.3.1.1";
                            upright.TempratureRating = "7.5.6";
                            upright.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                    }
                    break;

                case (int)CategoryNumber.Five:
                    switch ((int)type)
                    {
                        case (int)SprinklerType.Residential:
                            upright.ProtectionArea = "8.1.3.1.1";
                            upright.MaxSpacing = "8.1.3.1.1";
                            upright.MinSpacing = "8.1.3.1.1";
                            upright.TempratureRating = "7.5.6";
                            upright.Spacing = "Maximum: 8.1.3.1.1\r\nMinimum: 8.1.3.1.1";
                            break;
                        case (int)SprinklerType.StandardSpray:
                            upright.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            upright.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            upright.MinSpacing = "8.6.3.4 [NFPA 13]";
                            upright.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            // The Spacing text cites table (b), as MaxSpacing here does. The label
                            // shows the Spacing text.
                            upright.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case (int)SprinklerType.Extendedcoverage:
                            upright.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            upright.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]";
                            upright.MinSpacing = "8.8.3.4 [NFPA 13]";
                            upright.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            upright.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                    }
                    break;
            }

            // Like Sidewall, this returns a fresh object on every call, so changing it does not
            // affect later lookups.
            return upright;
        }
    }
}
