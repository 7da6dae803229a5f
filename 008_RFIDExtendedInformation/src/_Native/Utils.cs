using System;
using System.Runtime.InteropServices;

namespace _Native
{
	/// <summary>
	/// Summary description for Utils.
	/// </summary>
	public class Utils
	{
		// SendMessage messages
		public const UInt32 WM_DESTROY = 0x0002;
		public const UInt32 WM_CLOSE = 0x0010;
		public const UInt32 WM_QUIT = 0x0012;
		public const UInt32 WM_COMMAND = 0x0111;

		/// <summary>
		/// Class name of top-level .NET Compact Framework forms, used with FindWindow to locate a
		/// running instance of this program.
		/// </summary>
		public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

		[DllImport("coredll.dll", EntryPoint = "SendMessage", SetLastError = true)]
		public static extern IntPtr SendMessage(IntPtr hWnd, UInt32 Msg, UInt32 wParam, UInt32 lParam);

		[DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
		public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

		[DllImport("coredll.dll", EntryPoint = "SetForegroundWindow", SetLastError = true)]
		public static extern bool SetForegroundWindow(IntPtr hWnd);

		[DllImport("coredll.dll", EntryPoint = "ShowWindow", SetLastError = true)]
		public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

		[DllImport("coredll.dll", EntryPoint = "PlaySound", SetLastError = true)]
		public extern static int PlaySound(string szSound, IntPtr hModule, int flags);
		public static bool PlaySound(string szSound) 
		{
			// Returns at once because of SND_ASYNC; SND_FILENAME makes szSound a file path. A
			// nonzero return maps to true.
			int result = PlaySound(szSound, IntPtr.Zero, (int)PlaySoundFlags.SND_ASYNC | (int)PlaySoundFlags.SND_FILENAME);
			return result > 0 ? true : false;
		}

		public static bool IsWinCE
		{
			get
			{
				// Minor version 2 is treated as Windows Mobile and anything else as Windows CE, so
				// an unexpected minor version also counts as CE.
				return Environment.OSVersion.Version.Minor == 2 ? false : true;
			}
		}
	}

	// PlaySond flags bits
	public enum PlaySoundFlags : int
	{
		SND_SYNC = 0x0000, // play synchronously
		SND_ASYNC = 0x0001, // play asynchronously
		SND_NODEFAULT = 0x0002, // silence, not error, if sound not found
		SND_MEMORY = 0x0004, // playing soundfile from memory image
		SND_LOOP = 0x0008, // loop continuously until PlaySound(0,0,0)
		SND_NOSTOP = 0x0010, // Don't stop any currently playing sound.
		SND_NOWAIT = 0x00002000, // Return immediately if sound driver is busy
		SND_ALIAS = 0x00010000, // Data pointer is a system sound alias
		SND_ALIAS_ID = 0x00110000, // Data pointer is a predefined sound identifier
		/// <summary>
		/// Combined with SND_ASYNC in the PlaySound(string) overload.
		/// </summary>
		SND_FILENAME = 0x00020000, // Data pointer is a filename
		SND_RESOURCE = 0x00040004, // Data pointer is a resource in a WAVE section
	}

}
