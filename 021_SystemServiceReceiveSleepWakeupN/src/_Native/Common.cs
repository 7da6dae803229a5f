/*
 * Holds shared Windows CE interop helpers. Utils wraps coredll.dll calls and provides the IsWinCE
 * version test, which BarcodeEmulatorInfo uses to choose paths and names. NotiMsgWindow is a
 * message-only window that hands each message it receives to subscribers before default
 * processing.
 */
using System;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.WindowsCE.Forms;

namespace _Native
{
    /// <summary>
    /// These are bit flags that are combined with bitwise OR. For example, SND_ASYNC | SND_FILENAME
    /// gives 0x20001.
    /// </summary>
    public enum PlaySoundFlags : int
    {
        SND_SYNC = 0x0,
        SND_ASYNC = 0x1,
        SND_NODEFAULT = 0x2,
        SND_MEMORY = 0x4,
        SND_LOOP = 0x8,
        SND_NOSTOP = 0x10,
        SND_NOWAIT = 0x00002000,
        SND_ALIAS = 0x00010000,
        SND_ALIAS_ID = 0x00110000,
        SND_FILENAME = 0x00020000,
        SND_RESOURCE = 0x00040004
    }

    /// <summary>
    /// Each property returns one of two fixed values, chosen by Utils.IsWinCE.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        public static string FileName
        {
            get { return Utils.IsWinCE ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe"; }
        }
        public static string WindowClass
        {
            get { return Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__"; }
        }
        public static string WindowTitle
        {
            get { return Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator"; }
        }
        public static uint CloseID
        {
            get { return Utils.IsWinCE ? (uint)40011 : (uint)40001; }
        }
    }

    public class NotiMsgWindow : MessageWindow
    {
        public delegate void OnWndMsgEventHandler(int nMessage, IntPtr wParam, IntPtr lParam);

        private OnWndMsgEventHandler OnWndMsgEvent = null;

        public event OnWndMsgEventHandler OnWndMsg
        {
            // A synchronized accessor locks the instance, so concurrent add and remove calls do
            // not lose handlers.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add { this.OnWndMsgEvent += value; }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove { this.OnWndMsgEvent -= value; }
        }
        /// <summary>
        /// Constructor
        /// </summary>
        public NotiMsgWindow() : base() { }        
        /// <summary>
        /// 메시지 처리 프로시저
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            // With no subscribers, the message goes straight to base processing. Otherwise
            // subscribers see it first, and base.WndProc still runs afterwards.
            if (this.OnWndMsgEvent != null)
            {
                this.OnWndMsgEvent(m.Msg, m.WParam, m.LParam);
            }
            base.WndProc(ref m);
        }         
    }

    public class Utils
    {
        public const uint WM_DESTROY = 0x0002;

        public const uint WM_CLOSE = 0x0010;

        public const uint WM_QUIT = 0x0012;

        public const uint WM_COMMAND = 0x0111;

        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        [DllImport("coredll.dll", EntryPoint = "SendMessage", SetLastError = true)]
        public static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, uint wParam, uint lParam);

        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        [DllImport("coredll.dll", EntryPoint = "SetForegroundWindow", SetLastError = true)]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("coredll.dll", EntryPoint = "ShowWindow", SetLastError = true)]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [DllImport("coredll.dll", EntryPoint = "PlaySound", SetLastError = true)]
        public static extern Int32 PlaySound(string szSound, IntPtr hModule, Int32 flags);
        
        public static bool PlaySound(string szSound)
        {
            // Starts playback asynchronously from a file path and returns without waiting. Any
            // positive native return counts as success; zero or below gives false.
            int ret = PlaySound(szSound, IntPtr.Zero, (int)(PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME));
            return (ret > 0);
        }

        public static bool IsWinCE
        {
            // Only the minor version number is compared, so 5.2 gives false while 5.0 or 6.0 gives
            // true.
            get { return Environment.OSVersion.Version.Minor != 2;  }
        }
    }
}
