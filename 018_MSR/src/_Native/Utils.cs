/*
 * Platform-invoke declarations over coredll.dll for finding, foregrounding, showing and messaging
 * windows and for playing sounds, plus an OS check. Program uses FindWindow with the .NET Compact
 * Framework class name and SetForegroundWindow to keep a single instance. The form plays WAV files
 * through the PlaySound wrapper. IsWinCE selects platform-specific values in the form and in
 * BarcodeEmulatorInfo.
 */
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace _Native {
    public class Utils {
        /* Windows API */
        //=============================================

        // for Process APIs
        //=============================================
        public const uint WM_DESTROY = 0x0002;
        public const uint WM_CLOSE = 0x0010;
        public const uint WM_QUIT = 0x0012;
        public const uint WM_COMMAND = 0x0111;

        [DllImport("coredll.dll", EntryPoint = "SendMessage", SetLastError = true)]
        public static extern System.IntPtr SendMessage(
            System.IntPtr hWnd,
            uint Msg,
            uint wParam,
            uint lParam);

        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern System.IntPtr FindWindow(
            string lpClassName,
            string lpWindowName
            );

        [DllImport("coredll.dll", EntryPoint = "SetForegroundWindow", SetLastError = true)]
        public static extern bool SetForegroundWindow(
            System.IntPtr hWnd
            );

        [DllImport("coredll.dll", EntryPoint = "ShowWindow", SetLastError = true)]
        public static extern bool ShowWindow(
            System.IntPtr hWnd,
            int nCmdShow
            );

        // for Sound APIs
        //=============================================
        [DllImport("coredll.dll", EntryPoint = "PlaySound", SetLastError = true)]
        public static extern int PlaySound(
            string szSound,
            System.IntPtr hModule,
            int flags
            );
        public static bool PlaySound(string szSound)
        {
            // Plays the named file asynchronously, so the call returns without waiting for the
            // sound to end. A positive native result gives true; zero or below gives false.
            int ret = PlaySound(szSound, System.IntPtr.Zero, (int)(PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME));

            if (ret > 0)
                return true;

            return false;
        }

        public static bool IsWinCE
        {
            get
            {
                // True for every OS version whose minor number is not 2, and false only when it is
                // 2.
                return System.Environment.OSVersion.Version.Minor == 2 ? false : true;
            }
        }
    }
}
