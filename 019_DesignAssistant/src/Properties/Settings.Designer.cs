namespace Design_Assistant.Properties
{
    /// <summary>
    /// What the layout forms keep between sessions (the last values the user inserted with), the
    /// information form's last Apply/Ignore choice, and the block attributes SaveDict stores.
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default => defaultInstance;


        /// <summary>The index of the edition in FormPopulator.StandardEditions.</summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int Edition
        {
            get => ((int)(this["Edition"]));
            set => this["Edition"] = value;
        }

        /// <summary>0 metric, 1 imperial.</summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int Unit
        {
            get => ((int)(this["Unit"]));
            set => this["Unit"] = value;
        }

        /// <summary>0 NFPA 13, 1 NFPA 13D, 2 NFPA 13R.</summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int Standard
        {
            get => ((int)(this["Standard"]));
            set => this["Standard"] = value;
        }

        /// <summary>0 extended coverage, 1 residential, 2 standard spray.</summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public int SprinklerType
        {
            get => ((int)(this["SprinklerType"]));
            set => this["SprinklerType"] = value;
        }

        /// <summary>0 pendent, 1 sidewall.</summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public int SprinklerOrientation
        {
            get => ((int)(this["SprinklerOrientation"]));
            set => this["SprinklerOrientation"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("2745")]
        public string CeilingHeight
        {
            get => ((string)(this["CeilingHeight"]));
            set => this["CeilingHeight"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("2400")]
        public string SoffitHeight
        {
            get => ((string)(this["SoffitHeight"]));
            set => this["SoffitHeight"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("3.6 x 3.6")]
        public string PendentSpacing
        {
            get => ((string)(this["PendentSpacing"]));
            set => this["PendentSpacing"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string PendentCoverage
        {
            get => ((string)(this["PendentCoverage"]));
            set => this["PendentCoverage"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("3.6 x 3.6")]
        public string SidewallSpacing
        {
            get => ((string)(this["SidewallSpacing"]));
            set => this["SidewallSpacing"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string SidewallCoverage
        {
            get => ((string)(this["SidewallCoverage"]));
            set => this["SidewallCoverage"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("NONE")]
        public string NSLPendentBLKName
        {
            get => ((string)(this["NSLPendentBLKName"]));
            set => this["NSLPendentBLKName"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("NONE")]
        public string NSLSidewallBLKName
        {
            get => ((string)(this["NSLSidewallBLKName"]));
            set => this["NSLSidewallBLKName"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("1")]
        public string BlockScale
        {
            get => ((string)(this["BlockScale"]));
            set => this["BlockScale"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("0")]
        public string MaxShadow
        {
            get => ((string)(this["MaxShadow"]));
            set => this["MaxShadow"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("Standard")]
        public string DimStyle
        {
            get => ((string)(this["DimStyle"]));
            set => this["DimStyle"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool MergeHatches
        {
            get => ((bool)(this["MergeHatches"]));
            set => this["MergeHatches"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool KeepDimensions
        {
            get => ((bool)(this["KeepDimensions"]));
            set => this["KeepDimensions"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool KeepNSVObjectsHatch
        {
            get => ((bool)(this["KeepNSVObjectsHatch"]));
            set => this["KeepNSVObjectsHatch"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool UseLineWeight
        {
            get => ((bool)(this["UseLineWeight"]));
            set => this["UseLineWeight"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("LineWeight030")]
        public string LineWeight
        {
            get => ((string)(this["LineWeight"]));
            set => this["LineWeight"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("False")]
        public bool ApplyButton
        {
            get => ((bool)(this["ApplyButton"]));
            set => this["ApplyButton"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        public System.Collections.Specialized.StringCollection saveSidewallAttKeys
        {
            get => ((System.Collections.Specialized.StringCollection)(this["saveSidewallAttKeys"]));
            set => this["saveSidewallAttKeys"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        public System.Collections.Specialized.StringCollection saveSidewallAttValues
        {
            get => ((System.Collections.Specialized.StringCollection)(this["saveSidewallAttValues"]));
            set => this["saveSidewallAttValues"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        public System.Collections.Specialized.StringCollection savePendentAttKeys
        {
            get => ((System.Collections.Specialized.StringCollection)(this["savePendentAttKeys"]));
            set => this["savePendentAttKeys"] = value;
        }

        [global::System.Configuration.UserScopedSettingAttribute()]
        public System.Collections.Specialized.StringCollection savePendentAttValues
        {
            get => ((System.Collections.Specialized.StringCollection)(this["savePendentAttValues"]));
            set => this["savePendentAttValues"] = value;
        }
    }
}
