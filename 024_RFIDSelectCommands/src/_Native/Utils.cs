/*
 * Wraps coredll.dll calls for window lookup, messaging, foreground switching and sound playback,
 * with message constants for SendMessage and an IsWinCE check that the form and
 * BarcodeEmulatorInfo use to choose between two platform setups.
 */
namespace _Native
{
    using System;
	using System.Runtime.InteropServices;

    public class Utils
	{		
		public const UInt32	WM_DESTROY			= 2;
		public const UInt32	WM_CLOSE			= 16;
		public const UInt32	WM_QUIT				= 18;
		public const UInt32 WM_COMMAND			= 273;

        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

		[DllImport("coredll.dll", SetLastError=true)]
		public static extern IntPtr	SendMessage( IntPtr hWnd, UInt32 Msg, UInt32 wParam, UInt32 lParam ); 

		[DllImport("coredll.dll", EntryPoint="FindWindowW", SetLastError=true)]
		public static extern IntPtr	FindWindow( string lpClassName, string lpWindowName ); 
		
		[DllImport("coredll.dll", SetLastError=true)]
		public static extern bool SetForegroundWindow( IntPtr hWnd );

		[DllImport("coredll.dll", SetLastError=true)]
		public static extern bool ShowWindow( IntPtr hWnd, int nCmdShow );
		
		[DllImport("coredll.dll", SetLastError=true)]
		public static extern int PlaySound( string szSound, IntPtr hModule, int flags );

		public static bool PlaySound( string szSound )
		{
            // Plays the named file asynchronously: SND_FILENAME plus SND_ASYNC gives 0x20001, and
            // any native result above zero counts as success.
            int flags = (int)(PlaySoundFlags.SND_FILENAME) + (int)(PlaySoundFlags.SND_ASYNC);
            int Ret = PlaySound( szSound, IntPtr.Zero, flags );
			return ( ( Ret <= 0 ) ? false : true );
		}					

        public static bool IsWinCE
        {
            // Any OS minor version other than 2 is treated as WinCE.
            get { return ((Environment.OSVersion.Version.Minor == 2) ? false : true); }
        }
    }
}
