/*
 * Maps a sprinkler type and a category to a set of citation strings, with one method for sidewall
 * sprinklers and one for upright sprinklers. Each call builds a fresh properties object, switches
 * on the category and then on the type, fills that branch's properties with fixed text, and
 * returns the object. No state is shared between calls, so the two methods may be called in any
 * order. Any pairing that no branch names returns an object whose properties are all null, since
 * nothing assigns them.
 */
using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;

namespace ExeLoader
{
    /// <summary>
    /// Class to hold properties of sidewall sprinkler & upright sprinkler according to NFPA 2016.
    /// </summary>
    public static class NFPA13Edition2016
    {
        /// <summary>
        /// Returns the sidewall citations for one category and type pair. Categories One to Four
        /// are handled. StandardSpray and Extendedcoverage appear in each of them, while
        /// Residential appears only under One. For example, Sidewall(SprinklerType.Residential,
        /// CategoryNumber.Two) matches outer case Two, finds no inner case, and returns an object
        /// with every property null, so a caller gets null rather than an empty string.
        /// </summary>
        public static SidewallSprinklerProperties Sidewall(SprinklerType type, CategoryNumber categoryNumber)
        {
            // A new object is made on each call, so editing a returned result does not change what
            // later calls return; its string properties start as null.
            var sidewallSprinklerProperties = new SidewallSprinklerProperties();
            // The alias at the top of the file decides which CategoryNumber enum these case labels
            // belong to; a value outside One to Four skips every case and reaches the return with
            // nothing assigned.
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        // Standard spray sidewall entries fill MaxDistAlongWall and MaxRoomWidth
                        // instead of MaxSpacing, so MaxSpacing stays null for this type in every
                        // category; code reading the result has to pick the field by type.
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1 \r\n 8.7.2.2";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // Spacing joins the separate limits into one multi-line text with \r\n
                            // breaks, repeating the references held in MaxDistAlongWall,
                            // MaxRoomWidth and MinSpacing; nothing derives one from the other, so
                            // editing a reference means changing both places.
                            sidewallSprinklerProperties.Spacing = "Max.Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax.Room Width: Table 8.7.2.2.1\r\nMin.Spacing: 8.7.3.4";
                            break;
                        // Residential and Extendedcoverage entries set MaxSpacing and leave
                        // MaxDistAlongWall and MaxRoomWidth null.
                        case SprinklerType.Residential:
                            sidewallSprinklerProperties.ProtectionArea = "8.10.2.1";
                            sidewallSprinklerProperties.MaxSpacing = "8.10.3";
                            sidewallSprinklerProperties.MinSpacing = "8.10.3.3";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Maximum: 8.10.3\r\nMinimum: 8.10.3";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1.1";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Maximum: 8.9.3.1.1\r\nTable 8.9.2.2.1\r\nMinimum: 8.9.3.4";
                            break;
                    }

                    break;
                // Category Two has only StandardSpray and Extendedcoverage; the break inside each
                // inner case leaves only the inner switch, and the break after it ends the outer
                // case.
                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1\r\n 8.7.2.2.1";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax. Room Width: Table 8.7.2.2.1\r\nMin.Spacing: 8.7.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1.1";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Maximum: \r\n8.9.3.1\r\nTable 8.9.2.2.1\r\nMinimum:\r\n8.9.3.4";
                            break;
                    }

                    break;
                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1 \r\n 8.7.2.2";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // Spacing here holds only the two maximum limits; the minimum
                            // reference for this branch is carried by MinSpacing.
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax. Room Width: \r\nTable 8.7.2.2.1";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1.1";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Maximum: \r\n8.9.3.1\r\nTable 8.9.2.2.1\r\nMinimum:\r\n8.9.3.4";
                            break;
                    }

                    break;
                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            // Strings are returned verbatim, line breaks included; this one breaks
                            // with a bare \n where most entries use \r\n, so anything splitting on
                            // a fixed separator treats the two forms differently.
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.7.2.2.1\n8.7.2.2";
                            sidewallSprinklerProperties.MaxDistAlongWall = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MaxRoomWidth = "Table 8.7.2.2.1";
                            sidewallSprinklerProperties.MinSpacing = "8.7.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Max. Distance Along the Wall: \r\nTable 8.7.2.2.1\r\nMax. Room Width: \r\nTable 8.7.2.2.1";
                            break;
                        case SprinklerType.Extendedcoverage:
                            sidewallSprinklerProperties.ProtectionArea = "Table 8.9.2.2.1\r\n8.9.2.2";
                            sidewallSprinklerProperties.MaxSpacing = "Table 8.9.2.2.1\r\n8.9.3.1.1";
                            sidewallSprinklerProperties.MinSpacing = "8.9.3.4";
                            sidewallSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            sidewallSprinklerProperties.Spacing = "Maximum: \r\n8.9.3.1.1\r\nTable 8.9.2.2.1\r\nMinimum:\r\n8.9.3.4";
                            break;
                    }

                    break;
            }

            // The object is returned even when no case matched, so the method itself never returns
            // null, though its properties can be null.
            return sidewallSprinklerProperties;
        }

        /// <summary>
        /// Returns the upright citations through the same two-level switch as Sidewall. Upright
        /// results have no MaxDistAlongWall or MaxRoomWidth, and every branch sets MaxSpacing
        /// instead. Categories One to Four are handled, with Residential only under One, so any
        /// other category, or Residential outside One, gives an object whose properties are all
        /// null.
        /// </summary>
        public static UprightSprinklerProperties Upright(SprinklerType type, CategoryNumber categoryNumber)
        {
            var uprightSprinklerProperties = new UprightSprinklerProperties();
            switch (categoryNumber)
            {
                case CategoryNumber.One:
                    switch (type)
                    {
                        // For standard spray, categories One and Two cite table (a) and categories
                        // Three and Four cite table (b), in ProtectionArea, MaxSpacing and Spacing
                        // alike.
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(a)";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(a)";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(a)\r\nMinimum: 8.6.3.4";
                            break;
                        case SprinklerType.Residential:
                            uprightSprinklerProperties.ProtectionArea = "8.10.2.1";
                            uprightSprinklerProperties.MaxSpacing = "8.10.3.1";
                            uprightSprinklerProperties.MinSpacing = "8.10.3.3";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: 8.10.3\r\nMinimum: 8.10.3.3";
                            break;
                        // Extended coverage upright entries pair table 8.8.2.1.2 with further
                        // clauses, and Spacing merges the maximum and minimum references into one
                        // multi-line text.
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2 \r\n 8.8.2.2";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2 \r\n 8.8.3.1\r\nMinimum: 8.8.3.4";
                            break;
                    }

                    break;
                case CategoryNumber.Two:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(a)";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(a)";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(a)\r\nMinimum: 8.6.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2 \r\n8.8.2.2";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2\r\n8.8.3.1\r\nMinimum: 8.8.3.4";
                            break;
                    }

                    break;
                case CategoryNumber.Three:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(b)";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(b)";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // This summary cites table (b), as ProtectionArea and MaxSpacing in
                            // this case do.
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(b)\r\nMinimum: 8.6.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2\r\n 8.8.2.2";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2\r\n8.8.3.1";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            // For extended coverage in categories Three and Four, Spacing holds a
                            // single maximum line, while MaxSpacing still carries both the table
                            // and the clause.
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2\r\nMinimum: 8.8.3.4";
                            break;
                    }

                    break;
                case CategoryNumber.Four:
                    switch (type)
                    {
                        case SprinklerType.StandardSpray:
                            uprightSprinklerProperties.ProtectionArea = "Table 8.6.2.2.1(b)";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.6.2.2.1(b)";
                            uprightSprinklerProperties.MinSpacing = "8.6.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.6.2.2.1(b)\r\nMinimum: 8.6.3.4";
                            break;
                        case SprinklerType.Extendedcoverage:
                            // As in the sidewall method's category Four branch, these two strings
                            // break with a bare \n rather than \r\n.
                            uprightSprinklerProperties.ProtectionArea = "Table 8.8.2.1.2\n8.8.2.2";
                            uprightSprinklerProperties.MaxSpacing = "Table 8.8.2.1.2\n8.8.3.1";
                            uprightSprinklerProperties.MinSpacing = "8.8.3.4";
                            uprightSprinklerProperties.TempratureRating = "Table 6.2.5.1\r\n8.3.2";
                            uprightSprinklerProperties.Spacing = "Maximum: Table 8.8.2.1.2\r\nMinimum: 8.8.3.4";
                            break;
                    }

                    break;
            }

            // Same contract as Sidewall: the object is never null, but properties no branch
            // assigned remain null.
            return uprightSprinklerProperties;
        }
    }
}
