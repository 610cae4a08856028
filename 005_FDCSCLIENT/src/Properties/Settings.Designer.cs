namespace FDCS_CLIENT.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.ConnectionString)]
        [global::System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1\\SQLEXPRESS;Initial Catalog=FDCS_CLIENT;Integrated Security=True")]
        public string FDCS_EXPRESS {
            get {
                return ((string)(this["FDCS_EXPRESS"]));
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("PaleGreen")]
        public global::System.Drawing.Color POSTIVE_BACKCOLOR {
            get {
                return ((global::System.Drawing.Color)(this["POSTIVE_BACKCOLOR"]));
            }
            set {
                this["POSTIVE_BACKCOLOR"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("DarkGreen")]
        public global::System.Drawing.Color POSTIVE_FORECOLOR {
            get {
                return ((global::System.Drawing.Color)(this["POSTIVE_FORECOLOR"]));
            }
            set {
                this["POSTIVE_FORECOLOR"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("MistyRose")]
        public global::System.Drawing.Color NEGATIVE_BACKCOLOR {
            get {
                return ((global::System.Drawing.Color)(this["NEGATIVE_BACKCOLOR"]));
            }
            set {
                this["NEGATIVE_BACKCOLOR"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("DarkRed")]
        public global::System.Drawing.Color NEGATIVE_FORECOLOR {
            get {
                return ((global::System.Drawing.Color)(this["NEGATIVE_FORECOLOR"]));
            }
            set {
                this["NEGATIVE_FORECOLOR"] = value;
            }
        }
    }
}
