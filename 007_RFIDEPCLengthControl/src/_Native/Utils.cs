using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using NRfidApi;


namespace _Native
{
    /// <summary>
    /// Path, window class, title and close command id of the scan emulator, with one set for
    /// Windows CE and one for other builds.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        public static string FileName
        {
            get
            {
                return Utils.IsWinCE ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe";
            }
        }
        public static string WindowClass
        {
            get
            {
                return Utils.IsWinCE ? @"ScanEmul" : @"__DRADERIO__BARCODE__EMULATOR__";
            }
        }
        public static string WindowTitle
        {
            get
            {
                return Utils.IsWinCE ? @"ScanEmul" : @"BarcodeEmulator";
            }
        }
        public static uint CloseID
        {
            get
            {
                // Command id sent with WM_COMMAND to close the emulator; it differs between the
                // two builds.
                return Utils.IsWinCE ? (uint)40011 : (uint)40001;
            }
        }
    }

    public class Utils
    {
        #region For WinCE P/Invokes
        public const uint WM_DESTROY = 0x0002;
        public const uint WM_CLOSE = 0x0010u;
        public const uint WM_QUIT = 0x0012u;
        public const uint WM_COMMAND = 0x0111u;

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern IntPtr SendMessage
            (
                IntPtr hWnd,
                uint Msg,
                uint wParam,
                uint lParam
            );

        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern IntPtr FindWindow
            (
                String lpClassName,
                String lpWindowName
            );

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [DllImport("coredll.dll", EntryPoint = "PlaySound", SetLastError = true)]
        public static extern int PlaySound(string szSound, IntPtr hModule, int flags);
        /// <summary>
        /// Window class of .NET Compact Framework forms, used with the title to find a running
        /// copy.
        /// </summary>
        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        /// <summary>
        /// Plays a wave file without blocking; true when the native call returns above zero.
        /// </summary>
        public static bool PlaySound(string szSound)
        {
            // SND_FILENAME makes the string a file path, and SND_ASYNC returns before the sound
            // ends.
            int ret = PlaySound(szSound, IntPtr.Zero, (int)PlaySoundFlags.SND_ASYNC | (int)PlaySoundFlags.SND_FILENAME);
            return ((ret > 0) ? true : false);
        }
        #endregion

        /// <summary>
        /// Any OS minor version other than 2 is taken as Windows CE.
        /// </summary>
        public static bool IsWinCE
        {
            get
            {
                return Environment.OSVersion.Version.Minor != 2;
            }
        }
    }//public class Utils

    /// <summary>
    /// Flags for the native PlaySound call; they can be combined with bitwise OR.
    /// </summary>
    public enum PlaySoundFlags : int
    {
        SND_SYNC = 0x0000,
        SND_ASYNC = 0x0001,
        SND_NODEFAULT = 0x0002,
        SND_MEMORY = 0x0004,
        SND_LOOP = 0x0008,
        SND_NOSTOP = 0x0010,
        SND_NOWAIT = 0x00002000,
        SND_ALIAS = 0x00010000,
        SND_ALIAS_ID = 0x00110000,
        SND_FILENAME = 0x00020000,
        SND_RESOURCE = 0x00040004
    }

}
