using System.Configuration;

namespace NorbeDor.Properties;

/// <summary>
/// The library's settings: user-scoped values persist per user through ApplicationSettingsBase.
/// </summary>
internal sealed partial class Settings : ApplicationSettingsBase
{
    public static Settings Default { get; } = (Settings)Synchronized(new Settings());

    /// <summary>Set once the user has run BRAVOTRAUpdate: later starts then tell only of a version not told before.</summary>
    [UserScopedSetting]
    [DefaultSettingValue("False")]
    public bool dontShowUpdate
    {
        get => (bool)this[nameof(dontShowUpdate)];
        set => this[nameof(dontShowUpdate)] = value;
    }

    /// <summary>When true, the licence forms are not shown at start.</summary>
    [UserScopedSetting]
    [DefaultSettingValue("False")]
    public bool dontShow
    {
        get => (bool)this[nameof(dontShow)];
        set => this[nameof(dontShow)] = value;
    }

    /// <summary>The update service's address; by default on this machine.</summary>
    [ApplicationScopedSetting]
    [DefaultSettingValue("http://127.0.0.1:8719/")]
    public string updateServiceUrl
    {
        get => (string)this[nameof(updateServiceUrl)];
    }
}
