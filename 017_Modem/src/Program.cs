using System;
using System.Windows.Forms;

using _Native;

namespace Modem
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [MTAThread]
        static void Main()
        {
            // A window of the Compact Framework's form class with this form's title is a copy of
            // this program that is already running; it is brought to the front instead.
            IntPtr hwnd = Utils.FindWindow(Utils.NETCF_WND_CLASS_NAME, Form1.title);
            if (hwnd != IntPtr.Zero)
            {
                // exit if running
                Utils.SetForegroundWindow(hwnd);
            }
            else
                Application.Run(new Form1());
        }
    }
}
