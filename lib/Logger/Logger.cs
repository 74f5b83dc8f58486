// The suite's shared log client (namespace Logger), named by TeacherBrowser, ScreenTransfer and Tutor400.
// Each entry is appended to a day log file per source, user and Windows session in the log folder.
using System;
using System.Diagnostics;
using System.IO;
using Microsoft.VisualBasic.CompilerServices;

namespace Logger
{
    /// <summary>
    /// Levels of a log entry. The callers name the same three levels in many ways: every other
    /// name is an alias of errors, warning, information or debug.
    /// </summary>
    public enum MessageLevel
    {
        errors = 1,
        warning = 2,
        information = 3,
        debug = 4,

        Error = errors,
        Error_ = errors,
        Err = errors,
        msgError = errors,
        LogError = errors,
        Exception = errors,
        EXCEPT = errors,
        Failure = errors,
        Cruical = errors,
        mlWarning = warning,
        Minor = information,
        Debug_ = debug,
        Debug_0_General = debug,
        Detailed = debug
    }

    /// <summary>Where the log files are and how they are named.</summary>
    [StandardModule]
    public static class LogFiles
    {
        public static string GetLogFileFolder()
        {
            return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Pridelio", "Logs");
        }

        /// <summary>The folder the log client writes to.</summary>
        public static string GetSystemLogFileFolder()
        {
            return GetLogFileFolder();
        }

        public static string GetDayLogFileName(string userName, int sessionId, string logName)
        {
            return logName + "_" + userName + "_" + sessionId + "_" + DateTime.Now.ToString("yyyyMMdd") + ".log";
        }
    }

    public class LoggerClient
    {
        private static readonly LoggerClient s_Log = new LoggerClient();
        private readonly object m_Lock = new object();

        public static LoggerClient Log
        {
            get { return s_Log; }
        }

        public void LogInformation(string source, params string[] lines)
        {
            Write(source, "INFO", lines);
        }

        public void LogWarning(string source, params string[] lines)
        {
            Write(source, "WARNING", lines);
        }

        public void LogError(string source, params string[] lines)
        {
            Write(source, "ERROR", lines);
        }

        private void Write(string source, string level, string[] lines)
        {
            string folder = LogFiles.GetSystemLogFileFolder();
            string file = Path.Combine(folder, LogFiles.GetDayLogFileName(Environment.UserName, Process.GetCurrentProcess().SessionId, source));
            lock (m_Lock)
            {
                try
                {
                    Directory.CreateDirectory(folder);
                    using (StreamWriter w = File.AppendText(file))
                    {
                        foreach (string line in lines)
                        {
                            w.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " " + level + " " + line);
                        }
                    }
                }
                catch (IOException)
                {
                    // A log line that cannot be written is dropped: logging never stops the caller.
                }
                catch (UnauthorizedAccessException)
                {
                }
            }
        }
    }

    /// <summary>Static shortcuts to <see cref="LoggerClient.Log"/>.</summary>
    public static class Logging
    {
        public static void LogInformation(string source, string text)
        {
            LoggerClient.Log.LogInformation(source, text);
        }

        public static void LogWarning(string source, string text)
        {
            LoggerClient.Log.LogWarning(source, text);
        }

        public static void LogError(string source, string text)
        {
            LoggerClient.Log.LogError(source, text);
        }
    }
}
