namespace DefineLayout.Properties
{
    /// <summary>
    /// What DefineLayoutForm saves between sessions: the unit (the int value of Enums.Unit), and
    /// whether walls and soffits get a line weight and which one (a LineWeight name, or empty).
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int Unit
        {
            get
            {
                return ((int)(this["Unit"]));
            }
            set
            {
                this["Unit"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool UseLineWeight
        {
            get
            {
                return ((bool)(this["UseLineWeight"]));
            }
            set
            {
                this["UseLineWeight"] = value;
            }
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string LineWeight
        {
            get
            {
                return ((string)(this["LineWeight"]));
            }
            set
            {
                this["LineWeight"] = value;
            }
        }
    }
}
