/*
 * Starts Form1 unless a .NET Compact Framework window with the form's title already exists, in
 * which case that window is brought forward.
 */
using System;
using _Native;
using RFID_ExtendedInformation;
using NSysSvcApi;
using NRfidApi;

namespace RFID_ExtendedInformation
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [MTAThread]
        static void Main()
        {
			// The title string matches Form1.title, so at most one form runs.
			IntPtr hwnd = Utils.FindWindow("#NETCF_AGL_BASE_", "Extended Information Example");
			if (hwnd != System.IntPtr.Zero)
			{
				Utils.SetForegroundWindow(hwnd);
			}
			else
				System.Windows.Forms.Application.Run(new Form1());
        }
    }
}
