using System;
using System.Runtime.InteropServices;

namespace _Native
{ 

    public enum PlaySoundFlags
    {
        /// <summary>Play synchronously (default).</summary>
        SND_SYNC = 0x0000,
        /// <summary>Play asynchronously.</summary>
        SND_ASYNC = 0x0001,
        /// <summary>Silence (!default) if sound not found.</summary>
        SND_NODEFAULT = 0x0002,
        /// <summary>pszSound points to a memory file.</summary>
        SND_MEMORY = 0x0004,
        /// <summary>Loop the sound until next sndPlaySound.</summary>
        SND_LOOP = 0x0008,
        /// <summary>Don't stop any currently playing sound.</summary>
        SND_NOSTOP = 0x0010,
        /// <summary>Don't wait if the driver is busy.</summary>
        SND_NOWAIT = 0x00002000,
        /// <summary>Name is a registry alias.</summary>
        SND_ALIAS = 0x00010000,
        /// <summary>Alias is a predefined ID</summary>
        SND_ALIAS_ID = 0x00110000,
        /// <summary>Name is file name.</summary>
        SND_FILENAME = 0x00020000,
        /// <summary>Name is resource name or atom.</summary>
        SND_RESOURCE = 0x00040004
    }

	public class Utils
	{
		public const uint WM_DESTROY = 0x0002;
		public const uint WM_CLOSE   = 0x0010;
		public const uint WM_QUIT    = 0x0012;
		public const uint WM_COMMAND = 0x0111;

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, uint wParam, uint lParam);
		[DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
		public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);
		[DllImport("coredll.dll", SetLastError = true)]
		public static extern bool SetForegroundWindow(IntPtr hWnd);
		[DllImport("coredll.dll", SetLastError = true)]
		public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

		[DllImport("coredll.dll", SetLastError = true)]
		public static extern int PlaySound(string szSound, IntPtr hModule, int flags);

		public static bool PlaySound( string szSound ) {
		    // Async plays in the background; SND_FILENAME makes szSound a file path. A positive
		    // return counts as success.
		    int ret = PlaySound(szSound, IntPtr.Zero, (int)PlaySoundFlags.SND_FILENAME|(int)PlaySoundFlags.SND_ASYNC);
		    return ret > 0;
		}

		public static bool IsWinCE {
			// Treats any OS minor version other than 2 as Windows CE.
			get { return (Environment.OSVersion.Version.Minor == 2) ? false : true; }
		}

		/// <summary>
		/// Window class the .NET CF gives its forms; Main uses it with the form title to find a
		/// running copy.
		/// </summary>
		public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";
	}
}
