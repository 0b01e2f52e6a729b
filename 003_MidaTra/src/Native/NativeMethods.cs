/*
 * Declares the kernel32 calls that load a native library at run time, find an exported function in
 * it by name, and free it. Each call records the Win32 error for Marshal.GetLastWin32Error.
 */
using System.Runtime.InteropServices;

namespace MidaTra.Native
{
    internal static class NativeMethods
    {
        [DllImport("kernel32", SetLastError = true, CharSet = CharSet.Unicode)]
        internal static extern IntPtr LoadLibrary(string lpFileName);

        [DllImport("kernel32", SetLastError = true, CharSet = CharSet.Ansi)]
        internal static extern IntPtr GetProcAddress(IntPtr hModule, string procName);

        [DllImport("kernel32", SetLastError = true)]
        internal static extern bool FreeLibrary(IntPtr hModule);
    }
}
