/*
 * Maps a sprinkler type and a category to citation strings for sidewall and upright sprinklers, in
 * the same shape as the 2016 lookup. Each call creates a new properties object, switches on the
 * category and then on the type, assigns fixed text and returns it. Categories One to Five are
 * handled here. Most references carry a bracketed NFPA 13 tag, while Residential entries cite bare
 * clauses. The class is not static, but both methods are static and keep no state, so calls need
 * no instance and may come in any order.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    /// <summary>
    /// Class to hold properties of sidewall sprinkler & upright sprinkler according to NFPA 2013.
    /// </summary>
    public class NFPA13REdition2013
    {
        /// <summary>
        /// Returns the sidewall citations for one type in one category. Residential is handled
        /// under One, Three and Four but not under Two or Five, while StandardSpray and
        /// Extendedcoverage appear under all five. So Sidewall(SprinklerType.Residential,
        /// CategoryNumber.Five) reaches case Five, matches no inner case, and returns an object
        /// whose seven properties are all null.
        /// </summary>
        public static SidewallSprinklerProperties Sidewall(SprinklerType type, CategoryNumber categoryNumber)
        {
            // A fresh object is made on each call; its properties stay null until a branch assigns
            // them, and any a branch skips remain null in the result.
            var sidewallSprinklerProperties = new SidewallSprinklerProperties();
            // The CategoryNumber alias ties these labels to one enum; any value other than One to
            // Five matches no case, and control goes straight to the return.
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        // The bracketed tag is part of the stored string, not formatting added
                        // later, so it reaches the caller exactly as written, including whatever
                        // space precedes the bracket.
                        case SprinklerType.StandardSpray:
                            // Two references joined by \r\n, so the area shows on two lines.
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]\r\n8.7.2.2 [NFPA 13]";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2[NFPA 13]";
                            sidewallSprinklerProperties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax.Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        // Residential sidewall entries use one clause pair for ProtectionArea,
                        // MaxSpacing and MinSpacing, and leave MaxDistAlongWall and MaxRoomWidth
                        // null, as Extendedcoverage does.
                        case SprinklerType.Residential:
                            sidewallSprinklerProperties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            // A single clause with no table or bracketed tag, instead of the
                            // two-line temperature text the other types use.
                            sidewallSprinklerProperties.TempratureRating = "6.2.3";
                            sidewallSprinklerProperties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                        // Extended coverage entries set MaxSpacing from a table plus a clause, and
                        // the Spacing text repeats those references along with the minimum clause,
                        // so changing one field means changing Spacing to match.
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            sidewallSprinklerProperties.Spacing = "Maximum: 8.9.3.1 [NFPA 13]\r\nTable 8.9.2.2.1 [NFPA 13]\r\nMinimum: 8.9.3.4 [NFPA 13]";
                            break;
                    }

                    break;
                // Category Two has only StandardSpray and Extendedcoverage; its StandardSpray
                // ProtectionArea holds a single table reference rather than two lines.
                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            // MaxSpacing in this branch cites clause 8.9.3.1.1, and the maximum
                            // line of its Spacing text cites the same clause.
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            sidewallSprinklerProperties.Spacing = "Maximum: 8.9.3.1.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum: 8.9.3.4 [NFPA13]";
                            break;
                    }

                    break;
                // Category Three adds Residential after Extendedcoverage; the order of case labels
                // has no effect on which branch runs.
                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1[NFPA 13]";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            // This Spacing puts Max. Room Width on its own line before the table
                            // reference and ends with the minimum line.
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMax. Room Width: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // The Spacing text starts with \r\n, so it renders with an empty first
                            // line; the Residential branches of categories Three and Four start
                            // the same way.
                            sidewallSprinklerProperties.Spacing = "\r\nMaximum: 8.9.3.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum:8.9.3.4[NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            sidewallSprinklerProperties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.TempratureRating = "6.2.3";
                            sidewallSprinklerProperties.Spacing = "\r\nMaximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                    }

                    break;
                // Category Four carries the same three types as Three with nearly the same text;
                // in both, the Extendedcoverage TempratureRating cites the table and clause
                // without the bracketed tag.
                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1[NFPA 13]\r\n8.7.2.2[NFPA 13]";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1[NFPA 13]";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMax. Room Width: \r\nTable 8.7.2.2.1[NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Maximum: 8.9.3.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum:\r\n8.9.3.4[NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            sidewallSprinklerProperties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            sidewallSprinklerProperties.TempratureRating = "6.2.3";
                            sidewallSprinklerProperties.Spacing = "\r\nMaximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                    }

                    break;
                // Category Five, which the 2016 lookup does not handle, offers StandardSpray and
                // Extendedcoverage and no Residential.
                case CategoryNumber.Five:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1 [NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4 [NFPA 13]";
                            // TempratureRating in category Five cites a different table pair,
                            // joined with an ampersand on one line, instead of the two-line text
                            // the other categories use.
                            sidewallSprinklerProperties.TempratureRating = "Table 8.3.2.5 (a),(b) & Table 6.2.5.1";
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1 [NFPA 13]\r\nMax. Room Width: Table 8.7.2.2.1 [NFPA 13]\r\nMin.Spacing: 8.7.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.2.2[NFPA 13]";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1[NFPA 13]\r\n8.9.3.1.1[NFPA 13]";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4[NFPA 13]";
                            sidewallSprinklerProperties.TempratureRating = "Table 8.3.2.5 (a),(b) & Table 6.2.5.1";
                            sidewallSprinklerProperties.Spacing = "Maximum: 8.9.3.1.1[NFPA 13]\r\nTable 8.9.2.2.1[NFPA 13]\r\nMinimum: 8.9.3.4";
                            break;
                    }

                    break;
            }

            // Always a non-null object; which properties hold text depends on the branch taken,
            // and the rest are null.
            return sidewallSprinklerProperties;
        }

        /// <summary>
        /// Returns the upright citations through the same two-level switch. Every matched branch
        /// sets ProtectionArea, MaxSpacing, MinSpacing, TempratureRating and Spacing, the five
        /// properties an upright result has. Residential is handled under One, Three and Four; for
        /// example, Upright(SprinklerType.Residential, CategoryNumber.Two) matches case Two, finds
        /// no inner case, and returns all five properties null.
        /// </summary>
        public static UprightSprinklerProperties Upright(SprinklerType type, CategoryNumber categoryNumber)
        {
            // Same allocation rule as in Sidewall: a new object per call, with properties null
            // until assigned.
            var uprightSprinklerProperties = new UprightSprinklerProperties();
            // Categories One to Five are matched; anything else returns the unfilled object.
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        // StandardSpray upright entries cite table (a) under categories One, Two
                        // and Five, and table (b) under Three and Four, across ProtectionArea,
                        // MaxSpacing and Spacing.
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(a) [NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(a) [NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(a) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        // The Residential upright text is identical in categories One, Three and
                        // Four: one clause pair for the area and both spacing limits, and clause
                        // 6.2.3 for temperature.
                        case SprinklerType.Residential:
                            uprightSprinklerProperties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.TempratureRating = "6.2.3";
                            uprightSprinklerProperties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                        // Extended coverage upright entries pair table 8.8.2.1.2 with a clause in
                        // most fields; in this branch the tag reads NFPA13 with no space, and
                        // TempratureRating carries no tag.
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2 [NFPA13]\r\n8.8.2.2 [NFPA13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2 [NFPA13]\r\n8.8.3.1 [NFPA13]";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4 [NFPA13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2[NFPA13]\r\n8.8.3.1[NFPA13]\r\nMinimum: 8.8.3.4 [NFPA13]";
                            break;
                    }

                    break;
                // Category Two has no Residential entry, so only StandardSpray and
                // Extendedcoverage return filled objects.
                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(a) [NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(a) [NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2[NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(a) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2 [NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2 [NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4[NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\n8.8.2.2 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                    }

                    break;
                // Category Three adds Residential and switches StandardSpray to table (b).
                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2 [NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2 [NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA 13]\r\n8.3.2[NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            uprightSprinklerProperties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.TempratureRating = "6.2.3";
                            uprightSprinklerProperties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                    }

                    break;
                // Category Four repeats the three types of Three; its text differs from Three only
                // in the spaces around the bracketed tags.
                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(b) [NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(b) [NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA13]\r\n8.3.2 [NFPA13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(b) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.2.2[NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]\r\n8.8.3.1[NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1 [NFPA13]\r\n8.3.2 [NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Residential:
                            uprightSprinklerProperties.ProtectionArea = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.MaxSpacing = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.MinSpacing = "6.2.3.5.1, 6.4.6";
                            uprightSprinklerProperties.TempratureRating = "6.2.3";
                            uprightSprinklerProperties.Spacing = "Maximum: 6.2.3.5.1, 6.4.6\r\nMinimum: 6.2.3.5.1, 6.4.6";
                            break;
                    }

                    break;
                // Category Five has StandardSpray and Extendedcoverage only, and its StandardSpray
                // entry goes back to table (a), as in One and Two.
                case CategoryNumber.Five:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(a) [NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(a) [NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2 [NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(a) [NFPA 13]\r\nMinimum: 8.6.3.4 [NFPA 13]";
                            break;
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2[NFPA 13]";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2[NFPA 13]";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4 [NFPA 13]";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1[NFPA 13]\r\n8.3.2 [NFPA 13]";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2 [NFPA 13]\r\n8.8.3.1 [NFPA 13]\r\nMinimum: 8.8.3.4 [NFPA 13]";
                            break;
                    }

                    break;
            }

            // Returned whether or not a branch matched, so a null check belongs on the individual
            // properties, not on the object.
            return uprightSprinklerProperties;
        }
    }
}
