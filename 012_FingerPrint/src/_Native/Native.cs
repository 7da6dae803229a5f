using System;
using System.Runtime.InteropServices;  //DLLImport

namespace _Native
{
    /// <summary>
    /// Each property returns the Windows CE value or the other platform's value, chosen by
    /// Utils.IsWinCE.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        public static String FileName
        {
            get
            {
                if (Utils.IsWinCE)
                {
                    return @"\Windows\DEMO_ScanEmulator.exe";
                }
                else
                {
                    return @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe";
                }
            }
        }

        public static String WindowClass
        {
            get
            {
                if (Utils.IsWinCE)
                {
                    return "ScanEmul";
                }
                else
                {
                    return "__DRADERIO__BARCODE__EMULATOR__";
                }
            }
        }

        public static String WindowTitle
        {
            get
            {
                if (Utils.IsWinCE)
                {
                    return "ScanEmul";
                }
                else
                {
                    return "BarcodeEmulator";
                }
            }
        }

        /// <summary>
        /// These are the menu command IDs that close the emulator window, sent with WM_COMMAND. The
        /// value differs by platform.
        /// </summary>
        public static UInt32 CloseID
        {
            get
            {
                if (Utils.IsWinCE)
                {
                    return 40011;     //IDM_CLOSE
                }
                else
                {
                    return 40001;     //IDM_CLOSE
                }
            }
        }
    }

    public class Utils
    {
        public const UInt32 WM_DESTROY = 0x0002;
        public const UInt32 WM_CLOSE = 0x0010;
        public const UInt32 WM_QUIT = 0x0012;
        public const UInt32 WM_COMMAND = 0x0111;
       
        /// <summary>
        /// This is the window class of .NET CF forms. Program.Main passes the same string as a
        /// literal, so the two must stay equal.
        /// </summary>
        public const String NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        //LRESULT SendMessage(
        //    HWND hWnd,	    // handle to destination window
        //    UINT Msg,	    // message
        //    WPARAM wParam,	// first message parameter
        //    LPARAM lParam 	// second message parameter
        //    );

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern IntPtr SendMessage(IntPtr hWnd, UInt32 Msg, UInt32 wParam, UInt32 lParam);
       
        //HWND FindWindow(
        //    LPCTSTR lpClassName,	// pointer to class name
        //    LPCTSTR lpWindowName 	// pointer to window name
        //   );
        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern IntPtr FindWindow(
            [MarshalAs(UnmanagedType.LPTStr)]String lpClassName,
            [MarshalAs(UnmanagedType.LPTStr)]String lpWindowName);

        //BOOL SetForegroundWindow(
        //    HWND hWnd 	// handle to window that should be activated
        //   );
        [DllImport("coredll.dll", SetLastError = true)]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        //BOOL ShowWindow(
        //    HWND hWnd, 	// handle to window
        //    int nCmdShow 	// show state
        //    );
        [DllImport("coredll.dll", SetLastError = true)]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        //BOOL PlaySound(
        //    LPCTSTR pszSound,	// Specifies the sound to play.
        //    HMODULE hmod,	    // Handle to the executable file that contains the resource to be loaded. This parameter must be NULL unless SND_RESOURCE is specified so that PlaySound can load an .rc file.
        //    DWORD fdwSound 	// Specifies how to play the sound.
        //    );
        [DllImport("coredll.dll", SetLastError = true)]
        public static extern int PlaySound(
            [MarshalAs(UnmanagedType.LPTStr)]String szSound,
            IntPtr hModule,
            int flags);

        /// <summary>
        /// The call is asynchronous with a file name, so it returns before the sound finishes. Any
        /// nonzero result from the native call is reported as true.
        /// </summary>
        public static bool PlaySound(String szSound)
        {
            return (PlaySound(szSound, IntPtr.Zero, (int)(PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME)) > 0 ? true : false);
        }

        /// <summary>
        /// Any OS whose version minor number is not 2 counts as Windows CE. Only minor 2 selects
        /// the non-CE values in BarcodeEmulatorInfo and keeps the form menu.
        /// </summary>
        public static bool IsWinCE
        {
            get
            {
                return Environment.OSVersion.Version.Minor == 2 ? false : true;
            }
        }
    }

    public enum PlaySoundFlags : int
    {
        SND_SYNC = 0x0,    // play synchronously
        SND_ASYNC = 0x0001,/* play asynchronously */
        SND_NODEFAULT = 0x0002,/* silence (!default) if sound not found */
        SND_MEMORY = 0x0004,/* pszSound points to a memory file */
        SND_LOOP = 0x0008,/* loop the sound until next sndPlaySound */
        SND_NOSTOP = 0x0010,/* don't stop any currently playing sound */
        SND_NOWAIT = 0x00002000,    /* don't wait if the driver is busy */
        SND_ALIAS = 0x00010000,/* name is a registry alias */
        /// <summary>
        /// This value includes the SND_ALIAS bit (0x00010000), so testing a flags value for
        /// SND_ALIAS also matches SND_ALIAS_ID.
        /// </summary>
        SND_ALIAS_ID = 0x00110000,    /* alias is a predefined ID */
        SND_FILENAME = 0x00020000,    /* name is file name */
        /// <summary>
        /// This value includes the SND_MEMORY bit (0x0004), so the two overlap in bit tests.
        /// </summary>
        SND_RESOURCE = 0x00040004,    /* name is resource name or atom */
    }
}
