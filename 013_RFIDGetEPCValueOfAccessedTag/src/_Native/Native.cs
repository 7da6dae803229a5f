/*
 * Interop helpers for Windows CE: coredll declarations for window lookup, messages and sound, a
 * file-based sound wrapper, and static properties whose values switch on Utils.IsWinCE.
 */
using System;
using System.Runtime.InteropServices;

namespace _Native {
	/// <summary>
	/// Each property returns one of two fixed values, chosen by Utils.IsWinCE.
	/// </summary>
	public class BarcodeEmulatorInfo {
		public static string FileName {
			get { return Utils.IsWinCE ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe"; }
		}
		public static string WindowClass {
			get { return Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__"; }
		}
		public static string WindowTitle {
			get { return Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator"; }
		}
		public static uint CloseID {
			get { return Utils.IsWinCE ? (uint)40011 : (uint)40001; }
		}
	}

	public class Utils {
		public const uint WM_DESTROY = 0x0002;
		public const uint WM_CLOSE = 0x0010;
		public const uint WM_QUIT = 0x0012;
		public const uint WM_COMMAND = 0x0111;

		/// <summary>
		/// Program.Main passes this class name to FindWindow with the form title to detect a
		/// running instance.
		/// </summary>
		public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

		[DllImport("coredll.dll", SetLastError = true)]
		public extern static IntPtr SendMessage(IntPtr hWnd, uint Msg, uint wParam, uint lParam);

		[DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true, CharSet = CharSet.Unicode)]
		public extern static IntPtr FindWindow(string lpClassName, string lpWindowName);

		[DllImport("coredll.dll", SetLastError = true)]
		public extern static bool SetForegroundWindow(IntPtr hWnd);

		[DllImport("coredll.dll", SetLastError = true)]
		public extern static bool ShowWindow(IntPtr hWnd, Int32 nCmdShow);

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern int PlaySound(string szSound, IntPtr hModule, int flags);

		public static bool PlaySound(string szSound)
		{

			// SND_FILENAME treats szSound as a file path, and SND_ASYNC returns without waiting
			// for playback. A positive result is reported as true.
			int iResult = PlaySound(szSound, IntPtr.Zero, (int)(PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME));

			return iResult > 0 ? true : false;
		}

		public static bool IsWinCE
		{
			get
			{
				// Only minor version 2 counts as not Windows CE; every other minor version reports
				// true.
				return Environment.OSVersion.Version.Minor == 2 ? false : true;
			}
		}
	}

	/// <summary>
	/// Flags are combined with bitwise OR; the PlaySound wrapper uses only SND_ASYNC and
	/// SND_FILENAME.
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
		SND_RESOURCE = 0x00040004,
	}
}
