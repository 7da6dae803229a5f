using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace _Native
{
    public class Utils
    {
        public const UInt32 WM_DESTROY = 0x0002;
        public const UInt32 WM_CLOSE = 0x0010;
        public const UInt32 WM_QUIT = 0x0012;
        public const UInt32 WM_COMMAND = 0x0111;
        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern IntPtr SendMessage(IntPtr hWnd, UInt32 Msg, UInt32 wParam, UInt32 lParam);
        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);
        [DllImport("coredll.dll", SetLastError = true )]
        public static extern bool SetForegroundWindow(IntPtr hWnd);
        [DllImport("coredll.dll", SetLastError = true)]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern Int32 PlaySound(String szSound, IntPtr hModule, Int32 flags);
        /// <summary>
        /// Starts the file playing asynchronously, so the caller is not blocked; returns true only
        /// when the native call returns a positive value.
        /// </summary>
        public static bool PlaySound(String szSound)
        {
            int retVal = PlaySound(szSound, IntPtr.Zero,
                            (int)(PlaySoundFlags.SND_FILENAME | PlaySoundFlags.SND_ASYNC));
            return ( retVal > 0 ) ? true : false;
        }
        /// <summary>
        /// Treated as not Windows CE only when the OS minor version is exactly 2; every other minor
        /// version counts as CE.
        /// </summary>
        public static bool IsWinCE
        {
            get { return (System.Environment.OSVersion.Version.Minor == 2) ? false : true; }
        }

    }

    public enum PlaySoundFlags : int
    {
        SND_SYNC = 0x0000,  /* play synchronously (default) */
        SND_ASYNC = 0x0001,  /* play asynchronously */
        SND_NODEFAULT = 0x0002,  /* silence (!default) if sound not found */
        SND_MEMORY = 0x0004,  /* pszSound points to a memory file */
        SND_LOOP = 0x0008,  /* loop the sound until next sndPlaySound */
        SND_NOSTOP = 0x0010,  /* don't stop any currently playing sound */
        SND_NOWAIT = 0x00002000, /* don't wait if the driver is busy */
        SND_ALIAS = 0x00010000, /* name is a registry alias */
        SND_ALIAS_ID = 0x00110000, /* alias is a predefined ID */
        SND_FILENAME = 0x00020000, /* name is file name */
        /// <summary>
        /// This value also includes the SND_MEMORY bit (0x0004).
        /// </summary>
        SND_RESOURCE = 0x00040004, /* name is resource name or atom */
    }
}
