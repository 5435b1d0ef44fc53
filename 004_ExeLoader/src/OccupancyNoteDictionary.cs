/*
 * Stores and fetches one note for each combination of NFPA code, edition, sprinkler orientation
 * and occupancy, kept in a user-scoped settings string collection. InputInfo and ReadInfo build
 * the same lowercased, slash-joined key from a FormResult, so a note written by one is found by
 * the other. The collection's contents are handled through ExportValues.
 */
namespace ExeLoader
{
  

  

    // Class to manage the dictionary of occupancy notes
    public class OccupancyNoteDictionary
    {
        public static void InputInfo(FormResult formResults, string note)
        {
            string nfpaCode = formResults.NFPACode.ToString();
            string edition = formResults.Edition.ToString();  
            string sprinklerOrientation = formResults.SprinklerOrientation.ToString();
            // A '/' in the occupancy ("W/D (Washer & Dryer)") is escaped: the key's four parts are split on it.
            string occupancy = formResults.Occupancy.ToString().Replace("/", "%2F");

            // This must match the key built in ReadInfo. For example, NFPA13, Year2013, Upright
            // and Bedroom give nfpa13/year2013/upright/bedroom.
            string Key = $"{nfpaCode}/{edition}/{sprinklerOrientation}/{occupancy}".ToLower();

            // Ensure the StringCollection is initialized
            if (Properties.Settings.Default.occupancyNoteStringCollection == null)
            {
                // The setting can be null before anything is stored, so a collection is created
                // for addData to work on.
                Properties.Settings.Default.occupancyNoteStringCollection = new System.Collections.Specialized.StringCollection();
            }

            var currentColleciton = Properties.Settings.Default.occupancyNoteStringCollection;
            currentColleciton = ExportValues.addData(currentColleciton, Key, note);

            Properties.Settings.Default.occupancyNoteStringCollection = currentColleciton;
            // The result is reassigned and saved so the note is written to user settings and
            // persists.
            Properties.Settings.Default.Save();



        }
    

        public static string? ReadInfo(FormResult formResults) 
        {
            string nfpaCode = formResults.NFPACode.ToString();
            string edition = formResults.Edition.ToString();
            string sprinklerOrientation = formResults.SprinklerOrientation.ToString();
            string occupancy = formResults.Occupancy.ToString().Replace("/", "%2F");

            string Key = $"{nfpaCode}/{edition}/{sprinklerOrientation}/{occupancy}".ToLower();

            if (Properties.Settings.Default.occupancyNoteStringCollection != null)
            {

                var currentColleciton = Properties.Settings.Default.occupancyNoteStringCollection;
                return ExportValues.readData(currentColleciton, Key);

                
            }

            // A null collection means nothing has been stored yet, so there is no note to return.
            return null; 

           

        }
    }


}
