using AutomaticBeamRule.Properties;
using System.Collections.Specialized;

namespace AutomaticBeamRule;

/// <summary>
/// Stores the attribute dictionary as two StringCollections of the same order, because application
/// settings cannot hold a Dictionary directly.
/// </summary>
public static class SaveDict
{
    /// <summary>
    /// This method saves the dictionary used in the pendent sprinkler generator.
    /// </summary>
    /// <param name="saveDict"></param>
    public static void SaveToSettings(Dictionary<string, string> saveDict)
    {
        var KeysSource = new StringCollection();
        var valuesSource = new StringCollection();
        foreach (var item in saveDict)
        {
            KeysSource.Add(item.Key);
            valuesSource.Add(item.Value);
        }

        Settings.Default.savePendentAttKeys = KeysSource;
        Settings.Default.savePendentAttValues = valuesSource;

        Settings.Default.Save();
    }

    /// <summary>
    /// This method reads the saved dictionary back from the settings
    /// </summary>
    public static Dictionary<string, string> GetDict()
    {
        var dict = new Dictionary<string, string>();
        var keys = new StringCollection();
        var values = new StringCollection();


        keys = Settings.Default.savePendentAttKeys;
        values = Settings.Default.savePendentAttValues;

        // Settings that are missing or mismatched give an empty dictionary rather than a partial
        // one.
        if (keys is null || values is null || keys.Count != values.Count)
            return dict;

        for (int i = 0; i < keys.Count; i++)
        {
            // Indexer assignment means a repeated key keeps the last value instead of throwing.
            dict[keys[i]] = values[i];
        }

        return dict;

    }
}
