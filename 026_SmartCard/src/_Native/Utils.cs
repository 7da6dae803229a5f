/*
 * Declares coredll.dll functions with small managed helpers: window lookup and activation, used
 * for the single-instance start, plus message constants, sound playback and an OS check.
 * BarcodeEmulatorInfo returns a file path, window class, title and command number, each picked
 * from two fixed sets according to Utils.IsWinCE.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace _Native
{
    public class Utils
    {
        [DllImport("coredll.dll", SetLastError = true)]
        extern public static IntPtr SendMessage(IntPtr hWnd,
            uint Msg,
            uint wParam,
            uint lParam);

        /// <summary>
        /// Window message numbers for use with SendMessage.
        /// </summary>
        public const uint WM_DESTROY = 0x0002;
        public const uint WM_CLOSE = 0x0010;
        public const uint WM_QUIT = 0x0012;
        public const uint WM_COMMAND = 0x0111;

        /// <summary>
        /// This is the same string that Program.Main passes literally to FindWindow.
        /// </summary>
        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        // Additional APIS
        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        extern public static IntPtr FindWindow(string lpClassName, string lpWindowName);

        [DllImport("coredll.dll", SetLastError = true)]
        extern public static bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("coredll.dll", SetLastError = true)]
        extern public static bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [DllImport("coredll.dll", SetLastError=true)]
        extern public static Int32 PlaySound(
            string szSound,
            IntPtr hModule,
            int flags);

        /// <summary>
        /// Plays a sound file without waiting, since SND_ASYNC | SND_FILENAME gives 0x00020001; it
        /// returns true only when the native call returns a positive value.
        /// </summary>
        public static bool PlaySound(string szSound)
        {
            int ret = PlaySound(szSound, IntPtr.Zero,
                (int)(PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME));
            return (ret > 0) ? true : false;
        }

        public static bool IsWinCE
        {
            get
            {
                // True for any OS minor version other than 2 and false when it equals 2; the major
                // version is not checked.
                return (Environment.OSVersion.Version.Minor == 2) ? false : true;
            }
        }
    }

    /// <summary>
    /// Some members share bits: SND_RESOURCE 0x00040004 contains SND_MEMORY 0x0004, and
    /// SND_ALIAS_ID 0x00110000 contains SND_ALIAS 0x00010000, so a bit test for the smaller flag
    /// also matches the larger one.
    /// </summary>
    [Flags]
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
        SND_ALIAS_ID = 0x00110000, /* alias is a predefined sample ** WinCE only */
        SND_FILENAME = 0x00020000, /* name is file name */
        SND_RESOURCE = 0x00040004  /* name is resource name or atom */
    }

    /// <summary>
    /// Each property reads Utils.IsWinCE on every access and returns one of two fixed values;
    /// nothing is cached.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        public static string FileName
        {
            get { return Utils.IsWinCE ?
                @"\Windows\DEMO_ScanEmulator.exe" :
                @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe";
            }
        }

        public static string WindowClass
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" :
                    "__DRADERIO__BARCODE__EMULATOR__";
            }
        }

        public static string WindowTitle
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" :
                    "BarcodeEmulator";
            }
        }

        public static uint CloseID
        {
            get
            {
                return (uint)(Utils.IsWinCE ? 40011 : 40001);
            }
        }
    }
}
