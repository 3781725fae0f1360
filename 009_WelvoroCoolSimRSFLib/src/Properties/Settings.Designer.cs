namespace Welvoro.CoolSimRSFLib.Properties {
    
    
    /// <summary>
    /// The library's settings. The address of the legacy simulation service is read from the
    /// host program's .config file (applicationSettings), else the default below.
    /// </summary>
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("https://rsf-service.example/RSFInterface.php")]
        public string Welvoro_CoolSimRSFLib_NewCoolSimService_CoolSim {
            get {
                return ((string)(this["Welvoro_CoolSimRSFLib_NewCoolSimService_CoolSim"]));
            }
        }
    }
}
