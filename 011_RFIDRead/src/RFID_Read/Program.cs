using System;
using System.Windows.Forms;
using _Native;

namespace RFID_Read
{

	static class Program
	{
		/// <summary>
		/// Looks for a window with the form's title in the .NET Compact Framework window class; if
		/// one exists, that instance is raised instead of starting a second.
		/// </summary>
		[MTAThread]
		static void Main()
		{
			// Bring the existing window to front if it is already running
			IntPtr hTargetWindow = Utils.FindWindow(Utils.NETCF_WND_CLASS_NAME, Form1.title);
			if(hTargetWindow != IntPtr.Zero)
			{
				Utils.SetForegroundWindow(hTargetWindow);
			}
			else
				Application.Run(new Form1());
		}
	}
}
