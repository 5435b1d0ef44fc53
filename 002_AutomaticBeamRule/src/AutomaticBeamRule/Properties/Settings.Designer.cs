namespace AutomaticBeamRule.Properties;

[System.Runtime.CompilerServices.CompilerGenerated]
[System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.11.0.0")]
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
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public double CeilingHeight
    {
        get
        {
            return ((double)(this["CeilingHeight"]));
        }
        set
        {
            this["CeilingHeight"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public double DeflectorHeight
    {
        get
        {
            return ((double)(this["DeflectorHeight"]));
        }
        set
        {
            this["DeflectorHeight"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public double SprinklerScale
    {
        get
        {
            return ((double)(this["SprinklerScale"]));
        }
        set
        {
            this["SprinklerScale"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public string DimStyleName
    {
        get
        {
            return ((string)(this["DimStyleName"]));
        }
        set
        {
            this["DimStyleName"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public int SprinklerType
    {
        get
        {
            return ((int)(this["SprinklerType"]));
        }
        set
        {
            this["SprinklerType"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("False")]
    public bool KeepDims
    {
        get
        {
            return ((bool)(this["KeepDims"]));
        }
        set
        {
            this["KeepDims"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("\"\"")]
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

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public int Edition
    {
        get
        {
            return ((int)(this["Edition"]));
        }
        set
        {
            this["Edition"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public double MaxDeflector
    {
        get
        {
            return ((double)(this["MaxDeflector"]));
        }
        set
        {
            this["MaxDeflector"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("")]
    public string Coverage
    {
        get
        {
            return ((string)(this["Coverage"]));
        }
        set
        {
            this["Coverage"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public int NFPACode
    {
        get
        {
            return ((int)(this["NFPACode"]));
        }
        set
        {
            this["NFPACode"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("")]
    public string Spacing
    {
        get
        {
            return ((string)(this["Spacing"]));
        }
        set
        {
            this["Spacing"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public double BeamHeight
    {
        get
        {
            return ((double)(this["BeamHeight"]));
        }
        set
        {
            this["BeamHeight"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("0")]
    public double BeamWidth
    {
        get
        {
            return ((double)(this["BeamWidth"]));
        }
        set
        {
            this["BeamWidth"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("False")]
    public bool MergeHatches
    {
        get
        {
            return ((bool)(this["MergeHatches"]));
        }
        set
        {
            this["MergeHatches"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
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
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Configuration.DefaultSettingValueAttribute("NONE")]
    public string BlockName
    {
        get
        {
            return ((string)(this["BlockName"]));
        }
        set
        {
            this["BlockName"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public global::System.Collections.Specialized.StringCollection savePendentAttKeys
    {
        get
        {
            return ((global::System.Collections.Specialized.StringCollection)(this["savePendentAttKeys"]));
        }
        set
        {
            this["savePendentAttKeys"] = value;
        }
    }

    [global::System.Configuration.UserScopedSettingAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public global::System.Collections.Specialized.StringCollection savePendentAttValues
    {
        get
        {
            return ((global::System.Collections.Specialized.StringCollection)(this["savePendentAttValues"]));
        }
        set
        {
            this["savePendentAttValues"] = value;
        }
    }
}
