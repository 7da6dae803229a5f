/*
 * Exposes Windows CE window, message and sound functions from coredll.dll through P/Invoke,
 * together with window-message constants and a platform check. IsWinCE is what BarcodeEmulatorInfo
 * consults to choose between its two sets of paths, window names and close command IDs.
 */
using System;
using System.Runtime.InteropServices;

namespace _Native
{
    public class Utils
    {
        public const uint WM_DESTROY    = 0x0002;
        public const uint WM_CLOSE      = 0x0010;
        public const uint WM_QUIT       = 0x0012;
        public const uint WM_COMMAND    = 0x0111;

        public const string NETCF_WND_CLASS_NAME = @"#NETCF_AGL_BASE_";

        [DllImport(@"coredll.dll", SetLastError = true, EntryPoint = @"SendMessage")]
        public static extern System.IntPtr SendMessage(
            System.IntPtr hWnd,
            uint Msg,
            uint wParam,
            uint lParam);

        [DllImport(@"coredll.dll", SetLastError = true, EntryPoint = @"FindWindowW")]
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
            string szSound,
            System.IntPtr hModule,
            int flags);

        public static bool PlaySound(string szSound)
        {
            // The flags combine PlaySound's file-name and asynchronous options, so szSound is
            // treated as a file path and the call returns without waiting for playback.
            int v = PlaySound(szSound, IntPtr.Zero, 0x0020001);
            // Any result of zero or below reports false.
            return (v > 0);
        }

        public static bool IsWinCE
        {
            // Only a minor version of exactly 2 yields false; for example, 5.1 or 5.0 yields true.
            get { return (Environment.OSVersion.Version.Minor != 2); }
        }
    }
}
