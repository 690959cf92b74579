namespace Braletix.Common.Remoting2.My
{
    // The settings class that MySettingsProperty hands out; this library defines no settings.
    internal sealed partial class MySettings : global::System.Configuration.ApplicationSettingsBase
    {
        private static MySettings defaultInstance = (MySettings)Synchronized(new MySettings());

        public static MySettings Default
        {
            get { return defaultInstance; }
        }
    }
}
