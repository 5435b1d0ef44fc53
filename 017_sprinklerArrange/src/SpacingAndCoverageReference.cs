/*
 * Builds the table of spacing choices, each paired with a list of coverage choices, that the
 * sprinkler configuration form offers for a given sprinkler. The constructor picks the pendent or
 * the sidewall table from the sprinkler's orientation. Each table method then branches on unit
 * (feet or meters) and on sprinkler type, and fills a new dictionary. Keys are display strings,
 * holding either one spacing value or a "width x length" pair, and values are coverage strings;
 * some types get keys with an empty coverage list. Any unit and type combination not listed
 * returns an empty dictionary.
 */
using Autodesk.AutoCAD.Runtime;
using PelnoFen.Enums;
using System.Collections.Generic;
using SprinklerOrientation = PelnoFen.Enums.SprinklerOrientation;

namespace sprinklerArrange
{
    /// <summary>
    /// This class is used to create the sprinkler coverage and spacing option reference
    /// to populate the dropdowns in the sprinkler config form
    /// </summary>
    public class SpacingAndCoverageReference
    {
        /// <summary>
        /// Starts empty, so an orientation other than Pendent or Sidewall still leaves an empty
        /// dictionary rather than null.
        /// </summary>
        public Dictionary<string,List<string>> SpacingAndCoverageDictionary { get; set; } = new Dictionary<string,List<string>>();

        public SpacingAndCoverageReference(Sprinkler sprinkler) 
        {
            // Only Orientation chooses the table here; unit and type are read inside the chosen
            // method.
            switch (sprinkler.Orientation)
            {
                case SprinklerOrientation.Pendent:
                SpacingAndCoverageDictionary = GetPendentDictionary(sprinkler);
                break;

                case SprinklerOrientation.Sidewall:
                SpacingAndCoverageDictionary = GetSidewallDictionary(sprinkler);
                break;
            }
        }

        /// <summary>
        /// Sidewall table: Standard keys carry coverage lists, while Extended and Residential keys
        /// have no coverage entries. Types with no case here, such as CMSA and ESFR, fall to
        /// default and return an empty dictionary.
        /// </summary>
        public static Dictionary<string, List<string>> GetSidewallDictionary(Sprinkler sprinkler)
        {           
            Dictionary<string, List<string>> dct = new Dictionary<string, List<string>>();
            switch (sprinkler.Unit)
            {
                case Unit.Feet:
                    switch (sprinkler.sprinklerType)
                    {
                        case SprinklerType.Standard:
                            // Indexer assignment, so a repeated key would overwrite the earlier
                            // entry rather than throw.
                            dct["10 x 10"] = new List<string> { "80", "100" };
                            dct["14 x 12"] = new List<string> { "120" };
                            dct["14 x 14"] = new List<string> { "196" };
                            break;
                        case SprinklerType.Extended:
                            var sprList = new List<string>
                            {
                                "16 x 16",
                                "16 x 18",
                                "16 x 20",
                                "16 x 22",
                                "16 x 24"                               
                            };
                            // One list instance is shared by every key added in this loop, so
                            // anything added to it under one key appears under all of them.
                            var lst = new List<string>();
                            foreach (var item in sprList)
                            {                                
                                // Add throws on a duplicate key, so the key list above must stay
                                // free of repeats.
                                dct.Add(item, lst);
                            }
                            break;
                        case SprinklerType.Residential:
                            var sprList2 = new List<string>
                            {
                                "12 x 12",
                                "14 x 14",
                                "16 x 16",
                                "16 x 18",
                                "16 x 20",
                                "18 x 18",
                                "18 x 20"
                            };
                            var lst2 = new List<string>();
                            foreach (var item in sprList2)
                            {                               
                                dct.Add(item, lst2);
                            }
                            break;
                        default:
                            break;
                    }
                    break;

                case Unit.Meters:
                    switch (sprinkler.sprinklerType)
                    {
                        case SprinklerType.Standard:
                            // Metric Standard keys are pairs here, unlike the pendent Standard
                            // keys, which are single values.
                            dct["4.3 x 4.3"] = new List<string> { "18.2" };
                            dct["4.3 x 3.7"] = new List<string> { "11.1" };
                            dct["3 x 3"] = new List<string> { "9.3","7.4" };                          
                            break;

                        case SprinklerType.Extended:
                            var sprList = new List<string>
                            {
                                "4.9 x 4.9",
                                "4.9 x 5.5",
                                "4.9 x 6.1",
                                "4.9 x 6.7",
                                "4.9 x 7.3"
                            };
                            var lst = new List<string>();
                            foreach (var item in sprList)
                            {                                
                                dct.Add(item, lst);
                            }
                            break;
                        // Residential has more pairs than Extended but gets the same kind of
                        // empty, shared coverage list.
                        case SprinklerType.Residential:
                            var sprList2 = new List<string>
                            {
                                "3.6 x 3.6",
                                "4.3 x 4.3",
                                "4.9 x 4.9",
                                "4.9 x 5.5",
                                "4.9 x 6.1",
                                "5.5 x 5.5",
                                "5.5 x 6.1"
                            };
                            var lst2 = new List<string>();
                            foreach (var item in sprList2)
                            {
                                dct.Add(item, lst2);
                            }
                            break;
                        default:
                            break;
                    }
                    break;
                default:
                    break;
            }            
            return dct;
        }

        /// <summary>
        /// Pendent table: Standard, CMSA and ESFR keys are single spacing values with coverage
        /// lists. Extended and Residential share one case and get the same square pairs with an
        /// empty shared coverage list.
        /// </summary>
        public static Dictionary<string, List<string>> GetPendentDictionary(Sprinkler sprinkler)
        {
            Dictionary<string, List<string>> dct = new Dictionary<string, List<string>>();
            switch (sprinkler.Unit)
            {
                case Unit.Feet:
                    switch (sprinkler.sprinklerType)
                    {
                        case SprinklerType.Standard:
                            dct["12"] = new List<string> { "90", "100" };
                            dct["15"] = new List<string> { "130", "168", "200", "225" };
                            break;

                        case SprinklerType.Extended:
                        // Falls through from Extended, so both types produce identical keys.
                        case SprinklerType.Residential:
                            var sprList = new List<string>
                            {
                                "12 x 12",
                                "14 x 14",
                                "16 x 16",
                                "18 x 18",
                                "20 x 20"
                            };
                            var lst = new List<string>();
                            foreach (var item in sprList)
                            {
                                dct.Add(item, lst);
                            }
                            break;
                        // CMSA and ESFR appear only in the pendent table; the sidewall table
                        // returns nothing for them.
                        case SprinklerType.CMSA:
                            dct["10"] = new List<string> { "100" };
                            dct["12"] = new List<string> { "100", "130" };
                            break;

                        case SprinklerType.ESFR:
                            dct["10"] = new List<string> { "100" };
                            dct["12"] = new List<string> { "100" };
                            break;
                        default:
                            break;
                    }
                    break;

                case Unit.Meters:
                    switch (sprinkler.sprinklerType)
                    {
                        case SprinklerType.Standard:
                            dct["3.7"] = new List<string> { "8.4", "9.3" };
                            dct["4.6"] = new List<string> { "12.1", "15.6", "18.6", "20.9" };
                            break;

                        case SprinklerType.Extended:
                        // Falls through from Extended here as well, giving both types the same
                        // metric pairs.
                        case SprinklerType.Residential:
                            var sprList = new List<string>
                            {
                                "3.6 x 3.6",
                                "4.3 x 4.3",
                                "4.9 x 4.9",
                                "5.5 x 5.5",
                                "6.1 x 6.1"
                            };
                            var lst = new List<string>();
                            foreach (var item in sprList)
                            {
                                dct.Add(item, lst);
                            }
                            break;
                        case SprinklerType.CMSA:
                            dct["3"] = new List<string> { "9.3" };
                            dct["3.7"] = new List<string> { "12.1", "9.3" };
                            break;
                        case SprinklerType.ESFR:
                            dct["3"] =   new List<string> { "9.3" };
                            dct["3.7"] = new List<string> { "9.3" };
                            break;
                        default:
                            break;
                    }
                    break;
                default:
                    break;
            }            
            // A new dictionary with new lists is built on each call, so a caller's changes do not
            // affect later calls.
            return dct;
        }
    }
}
