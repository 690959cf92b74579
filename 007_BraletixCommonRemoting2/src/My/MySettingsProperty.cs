/*
 * Gives static access to the project's settings through the property named Settings, which returns
 * the shared MySettings.Default instance so every caller reaches the same settings object.
 */
namespace Braletix.Common.Remoting2.My
{
    [global::Microsoft.VisualBasic.HideModuleNameAttribute()]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute()]
    internal sealed class MySettingsProperty
    {
        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
        internal static global::Braletix.Common.Remoting2.My.MySettings Settings
        {
            get
            {
                return global::Braletix.Common.Remoting2.My.MySettings.Default;
            }
        }
    }
}
