namespace gomokuco.My {
    
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    //Implementation for the Program.My.MySettings
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal sealed class MySettingsProperty {

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::gomokuco.My.MySettings Settings {
            get {
                return global::gomokuco.My.MySettings.Default;
            }
        }
    }
}
