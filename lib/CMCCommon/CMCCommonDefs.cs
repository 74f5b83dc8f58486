// The suite's shared definitions (namespace CMCCommon): registry roots, the names of the state
// properties that the classroom programs exchange, and the product codes.
using System;
using System.IO;
using Microsoft.Win32;

namespace CMCCommon
{
    public static class CMCCommonDefs
    {
        private const string COMPANY_ROOT = @"SOFTWARE\Pridelio";

        public static string GetBrandRegistryRoot() { return COMPANY_ROOT; }
        public static string GetStudyRegistryRoot() { return COMPANY_ROOT + @"\Study"; }
        public static string GetTutorRegistryRoot() { return GetStudyRegistryRoot() + @"\Tutor"; }
        public static string GetStudentRegistryRoot() { return GetStudyRegistryRoot() + @"\Student"; }
        public static string GetSharedComponentsRegistryRoot() { return COMPANY_ROOT + @"\Shared Components"; }

        /// <summary>
        /// The licence activation program: the "Path" value of the shared components' License Manager
        /// key, else LicenseManager.exe beside this program. Never throws; the file may not exist.
        /// </summary>
        public static string GetLicenseManagerAppPath()
        {
            try
            {
                using (RegistryKey key = Registry.LocalMachine.OpenSubKey(GetSharedComponentsRegistryRoot() + @"\License Manager"))
                {
                    string path = key == null ? null : key.GetValue("Path") as string;
                    if (!string.IsNullOrEmpty(path))
                    {
                        return path;
                    }
                }
            }
            catch (Exception)
            {
            }
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseManager.exe");
        }

        // Browser session settings
        public const string CMC_BROWSER_PROP_SESSION_NAME = "SessionName";

        // Audio device properties
        public const string CMC_AUDIO_MIC_MUTE = "MicMute";
        public const string CMC_AUDIO_SPEAKER_MUTE = "SpeakerMute";
        public const string CMC_AUDIO_STREAM_LOOPBACK = "StreamLoopback";
        public const string CMC_AUDIO_STREAM_CAPTURE_DEVICE = "StreamCaptureDevice";

        // Document control
        public const string RROBJ_DOCCTRL_PROP_DOCNAME = "DocName";
        public const string RROBJ_DOCCTRL_PROP_DOCSTATE = "DocState";
        public const string RROBJ_DOCCTRL_PROP_DOCWINDOW = "DocWindow";
        public const string RROBJ_DOCSTATE_NAME_OPENED = "Opened";
        public const string RROBJ_DOCSTATE_NAME_NOT_OPENED = "NotOpened";
        public const string RROBJ_DOCEXITTYPE_NAME_ALLOWSAVE = "AllowSave";
        public const string RROBJ_DOCEXITTYPE_NAME_NOSAVE = "NoSave";
        public const string RROBJ_DOCEXITTYPE_NAME_DELETE = "Delete";

        // Program control
        public const string RROBJ_PRGCTRL_PROP_PROGNAME = "ProgName";
        public const string RROBJ_PRGCTRL_PROP_PROGSTATE = "ProgState";
        public const string RROBJ_PRGCTRL_PROP_PROGWINDOW = "ProgWindow";
        public const string RROBJ_PRGCTRL_PROP_ARGUMENTS = "Arguments";
        public const string RROBJ_PRGCTRL_PROP_WORKDIR = "WorkDir";
        public const string RROBJ_PRGCTRL_PROP_EXITTYPE = "ExitType";
        public const string RROBJ_PRGSTATE_NAME_STARTED = "Started";
        public const string RROBJ_PRGSTATE_NAME_APPEND = "Append";
        public const string RROBJ_PRGEXITTYPE_NAME_ALLOWSAVE = "AllowSave";
        public const string RROBJ_PRGEXITTYPE_NAME_NOSAVE = "NoSave";

        // Window states
        public const string RROBJ_WNDSTATE_NAME_RESTORED = "Restored";
        public const string RROBJ_WNDSTATE_NAME_MINIMIZED = "Minimized";
        public const string RROBJ_WNDSTATE_NAME_MAXIMIZED = "Maximized";

        // Workstation control
        public const string RROBJ_WKSCTRL_PROP_ALLOW_APP_LIST = "AllowAppList";
        public const string RROBJ_WKSCTRL_PROP_DENY_APP_LIST = "DenyAppList";
        public const string RROBJ_WKSCTRL_PROP_APP_MAN_MODE = "AppManMode";
        // The application blocking modes are numbers: the block window reads them back as Integer.
        public const int RROBJ_WKS_APP_MODE_DEFAULT = 0;
        public const int RROBJ_WKS_APP_MODE_ALLOW = 1;
        public const int RROBJ_WKS_APP_MODE_DENY = 2;
        public const string RROBJ_WKSEXITMETHOD_NAME_LOGOFF = "Logoff";
        public const string RROBJ_WKSEXITMETHOD_NAME_REBOOT = "Reboot";
        public const string RROBJ_WKSEXITMETHOD_NAME_SHUTDOWN = "Shutdown";
    }

    /// <summary>Product codes that licences are requested and matched by.</summary>
    public static class ProductCodes
    {
        public const string STUDY_500 = "STUDY500";
        public const string STUDY_700 = "STUDY700";
        public const string STUDY_1200 = "STUDY1200";
        public const string STUDY_PRIMARY = "STUDYPRIMARY";
        public const string BELLAVEX_VOICENET = "VOICENET";
        public const string AP_EXAM = "APEXAM";
        public const string VOCAB = "VOCAB";
        public const string MP3 = "MP3";
        public const string TTS = "TTS";
        public const string LISTENING_COMPREHENSION = "LISTENINGCOMPREHENSION";
        public const string MODEL_IMITATION = "MODELIMITATION";
        public const string READING_PRACTICE = "READINGPRACTICE";
        public const string ROUND_TABLE_DISCUSSION = "ROUNDTABLE";
        public const string EXERCISE = "EXERCISE";
        public const string PRONOUNCE = "PRONOUNCE";
        public const string TELEPHONE = "TELEPHONE";
        public const string INTERPRETING = "INTERPRETING";
        public const string INTERPRETING_STS = "INTERPRETINGSTS";
        public const string VIDEOPAIRING = "VIDEOPAIRING";
        public const string SCREEN_RECORD = "SCREENRECORD";
        public const string CONTENT_CLASSROOM = "CONTENTCLASSROOM";
        public const string CONTENT_BOTH = "CONTENTBOTH";
        public const string CONTENT_TUTOR = "CONTENTTUTOR";
    }
}
