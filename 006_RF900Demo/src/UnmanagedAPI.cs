using System;
using System.Runtime.InteropServices;

namespace RF900Demo
{
    public class UnmanagedAPI
    {
        public const int SND_SYNC   = 0x0000;
        public const int SND_MEMORY = 0x0004;

        // Set by Main: true on Windows Mobile (OS minor version 2).
        public static bool isWinMB = false;

        [DllImport(@"coredll.dll", SetLastError = true, EntryPoint = @"FindWindowW", CharSet = CharSet.Unicode)]
        public static extern System.IntPtr FindWindow(
            string lpClassName,
            string lpWindowName);

        [DllImport(@"coredll.dll", SetLastError = true, EntryPoint = @"SetForegroundWindow")]
        public static extern bool SetForegroundWindow(
            System.IntPtr hWnd);

        [DllImport(@"coredll.dll", SetLastError = true, EntryPoint = @"ShowWindow")]
        public static extern bool ShowWindow(
            System.IntPtr hWnd,
            int nCmdShow);

        [DllImport(@"coredll.dll", SetLastError = true, EntryPoint = @"PlaySound")]
        public static extern int PlaySound(
            byte[] pszSound,
            System.IntPtr hModule,
            int flags);

        public static bool PlaySound(byte[] sound)
        {
            // The wave is played from memory and the call returns when it ends, so the array
            // stays alive while it plays.
            return (PlaySound(sound, IntPtr.Zero, SND_MEMORY | SND_SYNC) > 0);
        }
    }
}
