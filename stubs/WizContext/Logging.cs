// Stand-in for the host program's logging library (namespace WKFS.Wiz.Logging). It writes each entry as a
// line to "<category>.<yyyy-MM-dd>.log" in the program's folder, the file name the mapping program's log
// watcher looks for.
using System;
using System.IO;

namespace WKFS.Wiz.Logging
{
    public static class LogWriterInstances
    {
        /// <summary>
        /// The category names the log file; set it before the first entry is written.
        /// </summary>
        public static string ApplicationLogCategory { get; set; }

        public static LogWriter ApplicationLogWriter { get; } = new LogWriter();
    }

    public class LogWriter
    {
        private readonly object fileLock = new object();

        public void WriteMessage(string message)
        {
            DateTime now = DateTime.Now;
            string fileName = string.Format("{0}.{1:yyyy-MM-dd}.log", LogWriterInstances.ApplicationLogCategory, now);
            lock (fileLock)
            {
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName),
                    string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1}{2}", now, message, Environment.NewLine));
            }
        }

        public void LogError(Exception exception)
        {
            WriteMessage("Error: " + exception);
        }
    }
}
