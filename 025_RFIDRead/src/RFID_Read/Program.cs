/*
 * Before starting Form1, it looks for a .NET CF window with the form's title; if one exists, it
 * brings that window forward instead of opening a second copy.
 */
using System;
using System.Windows.Forms;
using _Native;

namespace RFID_Read
{
    internal static class Program
    {
        [MTAThread]
        static void Main()
        {
			IntPtr hwnd = Utils.FindWindow(Utils.NETCF_WND_CLASS_NAME, Form1.title);
			if (hwnd != IntPtr.Zero)
				Utils.SetForegroundWindow(hwnd);
			else 
				Application.Run(new Form1());
		}
    }
}
