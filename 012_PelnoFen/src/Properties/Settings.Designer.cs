using System.Configuration;

namespace PelnoFen.Properties;

/// <summary>
/// The library's settings, read from the host program's configuration.
/// </summary>
internal sealed partial class Settings : ApplicationSettingsBase
{
    public static Settings Default { get; } = (Settings)Synchronized(new Settings());

    /// <summary>The folder of the user's own block drawings and icons (HeadsAddress, ValvesAddress).</summary>
    [ApplicationScopedSetting]
    [DefaultSettingValue(@"C:\BRAVOTRA\")]
    public string UserFolder
    {
        get => (string)this[nameof(UserFolder)];
    }
}
