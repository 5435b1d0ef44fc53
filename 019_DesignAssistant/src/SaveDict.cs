/*
 * Stores a string dictionary in the user settings as two parallel StringCollections of keys and
 * values, with separate slots for sidewall and pendent sprinklers. SaveToSettings overwrites the
 * chosen slot and saves the settings. GetDict rebuilds the dictionary by pairing the entries index
 * by index.
 */
using System.Collections.Generic;
using System;
using System.Linq;
using System.Collections.Specialized;

namespace Design_Assistant
{
    public static class SaveDict
    {        
        //No points will be saved if the result of this is empty
        public static void SaveToSettings(Dictionary<string, string> saveDict, bool isSideWall)
        {
            // Keys and values are added in the same loop, so index i of both collections belongs
            // to one pair.
            StringCollection keyCollection = new StringCollection();
            StringCollection valueCollection = new StringCollection();           
                        
            foreach (KeyValuePair<string, string> entry in saveDict)
            {
                keyCollection.Add(entry.Key);
                valueCollection.Add(entry.Value);
            }

            if (isSideWall)
            {
                Properties.Settings.Default.saveSidewallAttKeys = keyCollection;
                Properties.Settings.Default.saveSidewallAttValues = valueCollection;
            }
            else
            {
                Properties.Settings.Default.savePendentAttKeys = keyCollection;
                Properties.Settings.Default.savePendentAttValues = valueCollection;
            }

            // Save writes the settings to storage; without it the new collections last only for
            // the current session.
            Properties.Settings.Default.Save();

        }

        public static Dictionary<string, string> GetDict(bool isSideWall)
        {
            Dictionary<string, string> saveDict = new Dictionary<string, string>();

            StringCollection keyCollection = new StringCollection();
            StringCollection valueCollection = new StringCollection();

            if (isSideWall)
            {
                keyCollection = Properties.Settings.Default.saveSidewallAttKeys;
                valueCollection = Properties.Settings.Default.saveSidewallAttValues;
            }
            else
            {
                keyCollection = Properties.Settings.Default.savePendentAttKeys;
                valueCollection = Properties.Settings.Default.savePendentAttValues;
            }

            // Missing collections, or collections whose counts differ, give an empty dictionary,
            // so a mismatch discards every stored pair.
            if (keyCollection == null || valueCollection == null || keyCollection.Count != valueCollection.Count)
            {
                return saveDict;
            }

            for (int i = 0; i < keyCollection.Count; i++)
            {
                // Assigning through the indexer means that a repeated key keeps its last value
                // instead of throwing.
                saveDict[keyCollection[i]] = valueCollection[i];
            }                            

            return saveDict;
        }
    }

}
