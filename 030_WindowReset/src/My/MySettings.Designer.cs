namespace WindowReset.My {
    /// <summary>
    /// This class is derived from the System.Configuration.ApplicationSettingsBase, which is core to the .NET application settings framework.
    /// The application settings framework provides a straightforward solution for storing and retrieving application user-scoped settings and application-scoped configuration values in the .NET Framework-targeting applications.
    /// For more information, please search the Web using the term, "Application Settings in .NET Framework." 
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
    internal sealed class MySettings : global::System.Configuration.ApplicationSettingsBase {
        
        private static MySettings defaultInstance = ((MySettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings())));

        public MySettings() {
        }

        public static MySettings Default {
            get {
                return defaultInstance;
            }
        }
    }
}
