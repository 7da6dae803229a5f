/*
 * Brings an already running window with this form's title to the front and exits; otherwise runs
 * Form1.
 */
using System;
using System.Windows.Forms;
using _Native;

namespace RFID_GetEPCValueOfAccessedTag {
	static class Program {
		[MTAThread]
		static void Main()
		{
			IntPtr PrevHwnd;
			PrevHwnd = Utils.FindWindow(Utils.NETCF_WND_CLASS_NAME, Form1.title);

			if (PrevHwnd != IntPtr.Zero)
			{
				Utils.SetForegroundWindow(PrevHwnd);
				return;
			}
			Application.Run(new Form1());
		}
	}
}
