/*
 * Declares the Windows entry points the service calls: opening a process for limited querying,
 * reading its full image path, closing the handle, and asking wininet whether the machine is
 * online.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace WhitelistCloudService
{
    /// <summary>The Windows calls that the service makes.</summary>
    internal static class NativeMethods
    {
        [Flags]
        internal enum ProcessAccessRight : uint
        {
            PROCESS_QUERY_LIMITED_INFORMATION = 0x1000
        }

        /// <summary>
        /// Returns IntPtr.Zero on failure; SetLastError lets Marshal.GetLastWin32Error report why.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern IntPtr OpenProcess(ProcessAccessRight dwDesiredAccess, bool bInheritHandle, int dwProcessId);

        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        internal static extern bool QueryFullProcessImageName(IntPtr hProcess, int dwFlags, StringBuilder lpExeName, out int lpdwSize);

        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern bool CloseHandle(IntPtr hObject);

        [DllImport("wininet.dll")]
        internal static extern bool InternetGetConnectedState(ref int lpdwFlags, int dwReserved);
    }
}
