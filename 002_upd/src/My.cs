using System.Configuration;
using Microsoft.VisualBasic.Devices;

namespace upd.My {
    /// <summary>
    /// The updater's user settings, kept between runs: df is true once the offered files are
    /// downloaded and not yet installed.
    /// </summary>
    internal sealed class MySettings : ApplicationSettingsBase {
        private static readonly MySettings defaultInstance = (MySettings)Synchronized(new MySettings());

        public static MySettings Default {
            get { return defaultInstance; }
        }

        [UserScopedSetting, DefaultSettingValue("False")]
        public bool df {
            get { return (bool)this["df"]; }
            set { this["df"] = value; }
        }
    }

    internal static class MySettingsProperty {
        internal static MySettings Settings {
            get { return MySettings.Default; }
        }
    }

    internal static class MyProject {
        private static readonly Computer computer = new Computer();

        internal static Computer Computer {
            get { return computer; }
        }
    }
}
