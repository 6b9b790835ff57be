// Stand-in for Microsoft Enterprise Library's Logging block (Microsoft.Practices.EnterpriseLibrary.Logging),
// which no registry serves: only the member 004 calls. Each entry is a line of trace.log, a plain
// text file beside the program.
using System;
using System.IO;

namespace Microsoft.Practices.EnterpriseLibrary.Logging
{
    public static class Logger
    {
        private static readonly object syncRoot = new object();

        /// <summary>
        /// The log file of the program: trace.log in the program's folder.
        /// </summary>
        public static string LogFile
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "trace.log"); }
        }

        public static void Write(object message)
        {
            lock (syncRoot)
            {
                File.AppendAllText(LogFile, string.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1}{2}", DateTime.Now, message, Environment.NewLine));
            }
        }
    }
}
