namespace PlanPrep.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.11.0.0")]
    internal sealed partial class SavedData : global::System.Configuration.ApplicationSettingsBase {
        
        private static SavedData defaultInstance = ((SavedData)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new SavedData())));
        
        public static SavedData Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.SettingsSerializeAs(global::System.Configuration.SettingsSerializeAs.Binary)]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        public global::System.Collections.Specialized.StringDictionary ElevationCodes {
            get {
                return ((global::System.Collections.Specialized.StringDictionary)(this["ElevationCodes"]));
            }
            set {
                this["ElevationCodes"] = value;
            }
        }
    }
}
