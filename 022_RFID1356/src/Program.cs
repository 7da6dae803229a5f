/*
 * Starts the RFID program only once. A window with Form1's title and the framework's form class is
 * brought to the front instead, and otherwise Form1 runs.
 */
using System;
using System.Windows.Forms;

namespace RFID_1356
{
    static class Program
    {
        // MTAThread
        [MTAThread]
        static void Main()
        {
            // Run Only One
            IntPtr FormHandle = _Native.Utils.FindWindow(_Native.Utils.NETCF_WND_CLASS_NAME, Form1.title);
            if (FormHandle != IntPtr.Zero)
            {
                _Native.Utils.SetForegroundWindow(FormHandle);
                return;
            }
            Application.Run(new Form1());
        }
    }
}
