using System.Configuration;

namespace PipeApp.Properties
{
    /// <summary>
    /// RiserSetupForm's last choices, restored when it opens: user-scoped values persist per user through
    /// ApplicationSettingsBase. The defaults are the form's own (imperial, riser nipple, first size, 0°).
    /// </summary>
    internal sealed partial class Settings : ApplicationSettingsBase
    {
        public static Settings Default { get; } = (Settings)Synchronized(new Settings());

        [UserScopedSetting]
        [DefaultSettingValue("1")]
        public int Unit { get => (int)this[nameof(Unit)]; set => this[nameof(Unit)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("2")]
        public int ConnectionType { get => (int)this[nameof(ConnectionType)]; set => this[nameof(ConnectionType)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string riserLenghtText { get => (string)this[nameof(riserLenghtText)]; set => this[nameof(riserLenghtText)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("0")]
        public int RotationAngle { get => (int)this[nameof(RotationAngle)]; set => this[nameof(RotationAngle)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("0")]
        public int DiameterComboIndex { get => (int)this[nameof(DiameterComboIndex)]; set => this[nameof(DiameterComboIndex)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("5")]
        public string TextHeight { get => (string)this[nameof(TextHeight)]; set => this[nameof(TextHeight)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string PressureDrop { get => (string)this[nameof(PressureDrop)]; set => this[nameof(PressureDrop)] = value; }

        [UserScopedSetting]
        [DefaultSettingValue("")]
        public string EquivilantLenght { get => (string)this[nameof(EquivilantLenght)]; set => this[nameof(EquivilantLenght)] = value; }
    }
}
