/*
 * Declares coredll.dll functions through P/Invoke for finding, messaging and raising windows and
 * for playing sound files, along with window message constants and a platform test. Form1 pairs
 * FindWindow with SendMessage and WM_COMMAND to close the barcode emulator; Program uses
 * FindWindow with the form title to raise an instance that is already running.
 */
using System;
using System.Runtime.InteropServices;

namespace _Native
{
	public class Utils
	{
		public const uint WM_DESTROY = 0x02;
		public const uint WM_CLOSE = 0x0010;
		public const uint WM_QUIT = 0x0012;
		public const uint WM_COMMAND = 0x0111;
		public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

		[DllImport("coredll.dll", EntryPoint = "SendMessage", SetLastError = true)]
		public static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, uint wParam, uint lParam);

		[DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
		public static extern IntPtr FindWindow(
			string lpClassName,  // class name
			string lpWindowName   // window name
			);

		[DllImport("coredll.dll", EntryPoint = "SetForegroundWindow", SetLastError = true)]
		public static extern bool SetForegroundWindow(
			IntPtr hWnd          // handle to window
			);

		[DllImport("coredll.dll", EntryPoint = "ShowWindow", SetLastError = true)]
		public static extern bool ShowWindow(
			IntPtr hWnd,	// handle to window			        
			int nCmdShow	// show state			  
			);

		[DllImport("coredll.dll", EntryPoint = "PlaySound", SetLastError = true)]
		public static extern int PlaySound(
			string szSound,	// sound path
			IntPtr hModule,	// resource module
			int flags		// flags control
			);

		public static bool PlaySound(string szSound)
		{
			// The flags value is fixed for every call through this overload; only a positive
			// return counts as success.
			int ret = PlaySound(szSound, IntPtr.Zero, 0x00020001);
			return (ret > 0) ? true : false;
		}

		public static bool IsWinCE
		{
			get
			{
				// Returns false only when the OS minor version is exactly 2, and true for every
				// other minor version.
				return System.Environment.OSVersion.Version.Minor == 2 ? false : true;
			}
		}
	}
}
