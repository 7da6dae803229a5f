using System;
using System.Windows.Forms;
using _Native;

namespace RFID_EPCLengthControl
{
    /// <summary>
    /// Entry point; only one copy of this form is kept running on the device.
    /// </summary>
    internal static class Program
    {
        [MTAThread]
        private static void Main()
        {
            {
                // The title searched for must match the title constant set on Form1, or a second
                // copy starts instead of the first coming forward.
                IntPtr hWnd = Utils.FindWindow(Utils.NETCF_WND_CLASS_NAME, "EPC length control Example");
                if (hWnd != IntPtr.Zero)
                {
                    Utils.SetForegroundWindow(hWnd);
                }
                else
                    Application.Run(new Form1());
            }
        }
    }
}
