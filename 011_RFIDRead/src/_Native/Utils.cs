using System;
using System.Runtime.InteropServices ;

namespace _Native
{
	public enum PlaySoundFlags : int
	{
        SND_SYNC        = 0x0000,  /* play synchronously (default) */
        SND_ASYNC       = 0x0001,  /* play asynchronously */
        SND_NODEFAULT   = 0x0002,  /* silence not default, if sound not found */
        SND_MEMORY      = 0x0004,  /* pszSound points to a memory file */
        SND_LOOP        = 0x0008,  /* loop the sound until next sndPlaySound */
        SND_NOSTOP      = 0x0010,  /* don't stop any currently playing sound */
        SND_NOWAIT      = 0x00002000, /* don't wait if the driver is busy */
        SND_ALIAS       = 0x00010000, /* name is a registry alias */
        SND_ALIAS_ID    = 0x00110000, /* alias is a predefined id */
        SND_FILENAME    = 0x00020000, /* name is file name */
        SND_RESOURCE    = 0x00040004  /* name is resource name or atom */
	}

	public class Utils
	{
		public const uint WM_DESTROY = 0x0002 ;

		public const uint WM_CLOSE        = 0x0010;
        public const uint WM_QUIT         = 0x0012;
		public const uint WM_COMMAND	  = 0x0111;		

		public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_" ;

		////////////////////////////////////////////////////////////////////////////
		// Native User32 API
		///////////////////////////////////////////////////////////////////////////
		[DllImport("coredll.dll", SetLastError = true)] 
		public static extern IntPtr SendMessage(
			IntPtr hWnd,
			UInt32 Msg,
			UInt32 wParam,
			UInt32 lParam
		);		

		[DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)] 
		public static extern IntPtr FindWindow(
			string lpClassName,
			string lpWindowName
		);

		[DllImport("coredll.dll", SetLastError = true)] 
		public static extern bool SetForegroundWindow(
			IntPtr hWnd
		);

		[DllImport("coredll.dll", SetLastError = true)] 
		public static extern bool ShowWindow(
			IntPtr hWnd,
			int nCmdShow
		);

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern int PlaySound( 
			string szSound, 
			IntPtr hModule, 
			int flags
		);

		/// <summary>
		/// Plays a file asynchronously; a positive return from the native call counts as success.
		/// </summary>
		public static bool PlaySound( string szSound)
		{
			int nRet = PlaySound( szSound, IntPtr.Zero, (int)(PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME));

			return nRet > 0;
		}

		public static bool IsWinCE
		{
			get
			{
				// Treats any OS version whose minor number is not 2 as plain Windows CE.
				return Environment.OSVersion.Version.Minor != 2;
			}
		}
	}
	
	public class BarcodeEmulatorInfo
	{
		public static string FileName
		{
			get
			{
				// Each property picks the value for the CE build or the other platform by the same
				// IsWinCE test.
				return Utils.IsWinCE ?
								"\\Windows\\DEMO_ScanEmulator.exe" :
								"\\Program Files\\DRADERIO_DemoApps\\BarcodeEmulatorWM.exe";
			}
		}

		public static string WindowClass
		{
			get
			{
				return Utils.IsWinCE ?
								"ScanEmul" :
								"__DRADERIO__BARCODE__EMULATOR__";
			}
		}
		public static string WindowTitle
		{
			get
			{
				return Utils.IsWinCE ?
								"ScanEmul" :
								"BarcodeEmulator";
			}
		}
		/// <summary>
		/// Command identifier for closing the emulator window, differing between the two platforms.
		/// </summary>
		public static uint CloseID
		{
			get
			{
				return Utils.IsWinCE ? (uint)40011 : (uint)40001;
			}
		
		}
	}
}
