using NorbeDor.Properties;

namespace NorbeDor;

/// <summary>
/// The library's user settings that other parts read.
/// </summary>
public static class Setting
{
    /// <summary>True when the user asked not to be shown the licence forms at start.</summary>
    public static bool getDontShow() => Settings.Default.dontShow;
}
