// Stand-in for the maker's logging library (LorlaVel.VSFramework.Logging: Logger, LogCategory,
// LogTraceLevel), which the repository does not hold. Entries go to a plain-text log file a person can
// read (Logs\lorlaVel-yyyyMMdd.log under the settings folder, see Settings) and wait in memory until
// SubmitLogsAsync posts them to the logging service URL it is given.
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using lorlaVel.Connectors;

namespace LorlaVel.VSFramework.Logging
{
    public enum LogCategory
    {
        Application,
        Critical,
        Debug,
        Error,
        Exception,
        HOOKS
    }

    public enum LogTraceLevel
    {
        Level1 = 1,
        Level2,
        Level3,
        Level4,
        Level5
    }

    public static class Logger
    {
        private static readonly object Sync = new object();
        private static readonly List<LogEvent> Pending = new List<LogEvent>();
        /// <summary>Entries kept for the next submit at most; the oldest go first.</summary>
        private const int MaxPending = 1000;

        /// <summary>The folder the log files are written to.</summary>
        public static string LogFolder
        {
            get
            {
                string dir = Environment.GetEnvironmentVariable("LORLAVEL_SETTINGS_DIR");
                if (string.IsNullOrEmpty(dir))
                    dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "lorlaVel");
                return Path.Combine(dir, "Logs");
            }
        }

        public static void LogTrace(string message)
        {
            Write(LogEventType.Trace, "TRACE", message);
        }

        public static void LogTrace(LogCategory category, LogTraceLevel level, string source, string format, params object[] args)
        {
            string message = args == null || args.Length == 0 ? format : string.Format(format, args);
            Write(LogEventType.Trace, category + "/" + level, source + " - " + message);
        }

        public static void LogException(LogCategory category, Exception ex, string source)
        {
            LogEventType type = category == LogCategory.Critical ? LogEventType.Critical : LogEventType.Error;
            Write(type, category.ToString(), source + " - " + ex);
        }

        public static void LogErrorEx(Exception ex, string source)
        {
            Write(LogEventType.Error, "ERROR", source + " - " + ex);
        }

        /// <summary>
        /// Posts the entries written since the last successful submit to the logging service at
        /// loggingApiUrl; they stay pending when the post fails.
        /// </summary>
        public static async Task SubmitLogsAsync(string loggingApiUrl, string accessKey)
        {
            List<LogEvent> events;
            lock (Sync)
            {
                events = new List<LogEvent>(Pending);
            }
            if (events.Count == 0 || string.IsNullOrEmpty(loggingApiUrl))
                return;
            try
            {
                var client = new RestClient(loggingApiUrl) { AccessKey = accessKey };
                await client.PostAsync<List<LogEvent>, int>(new RestRequest<List<LogEvent>>(ServiceRoutes.Logs, events)).ConfigureAwait(false);
                lock (Sync)
                {
                    foreach (LogEvent e in events)
                        Pending.Remove(e);
                }
            }
            catch (Exception ex)
            {
                WriteFile("ERROR", "Logger.SubmitLogsAsync - " + ex.Message);
            }
        }

        private static void Write(LogEventType type, string category, string message)
        {
            lock (Sync)
            {
                Pending.Add(new LogEvent
                {
                    Timestamp = DateTime.UtcNow,
                    EventType = type,
                    MessageFormat = LogMessageFormat.Text,
                    Message = message
                });
                if (Pending.Count > MaxPending)
                    Pending.RemoveRange(0, Pending.Count - MaxPending);
            }
            WriteFile(category, message);
        }

        private static void WriteFile(string category, string message)
        {
            try
            {
                lock (Sync)
                {
                    Directory.CreateDirectory(LogFolder);
                    File.AppendAllText(Path.Combine(LogFolder, "lorlaVel-" + DateTime.Now.ToString("yyyyMMdd") + ".log"),
                        string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} [{1}] {2}{3}", DateTime.Now, category, message, Environment.NewLine));
                }
            }
            catch (IOException)
            {
                // A log file that can't be written must not stop the hook that logs.
            }
            catch (UnauthorizedAccessException)
            {
            }
        }
    }
}
