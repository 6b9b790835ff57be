using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;

namespace MapWiz.Utility
{
    /// <summary>
    /// Finds the process that started this one: on Windows from the process's basic information, under
    /// Mono on Linux from /proc.
    /// </summary>
    public static class ParentProcessUtilities
    {
        [StructLayout(LayoutKind.Sequential)]
        private struct ProcessBasicInformation
        {
            public IntPtr ExitStatus;
            public IntPtr PebBaseAddress;
            public IntPtr AffinityMask;
            public IntPtr BasePriority;
            public IntPtr UniqueProcessId;
            public IntPtr InheritedFromUniqueProcessId;
        }

        [DllImport("ntdll.dll")]
        private static extern int NtQueryInformationProcess(IntPtr processHandle, int processInformationClass,
            ref ProcessBasicInformation processInformation, int processInformationLength, out int returnLength);

        /// <summary>
        /// The parent of the current process. Throws if the parent has already exited.
        /// </summary>
        public static Process GetParentProcess()
        {
            return Process.GetProcessById(GetParentProcessId());
        }

        private static int GetParentProcessId()
        {
            if (Environment.OSVersion.Platform == PlatformID.Unix)
            {
                // /proc/self/stat is "pid (name) state ppid ..."; the name may hold spaces or brackets,
                // so the fields are read after its last ')'.
                string stat = File.ReadAllText("/proc/self/stat");
                string[] fields = stat.Substring(stat.LastIndexOf(')') + 2).Split(' ');
                return int.Parse(fields[1]);
            }

            ProcessBasicInformation information = new ProcessBasicInformation();
            int returnLength;
            int status = NtQueryInformationProcess(Process.GetCurrentProcess().Handle, 0, ref information,
                Marshal.SizeOf(information), out returnLength);
            if (status != 0)
            {
                throw new InvalidOperationException("NtQueryInformationProcess failed with status 0x" + status.ToString("X8"));
            }
            return information.InheritedFromUniqueProcessId.ToInt32();
        }
    }
}
