using System;
using System.Windows.Forms;

using _Native;

namespace Camera
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [MTAThread]
        static void Main()
        {
            // The class name is the one every .NET Compact Framework form window registers, so
            // matching it together with the form title finds an already running copy of this
            // program.
            IntPtr hwnd = _Native.Utils.FindWindow("#NETCF_AGL_BASE_",
                     Camera.Form1.title);
            if (hwnd != IntPtr.Zero)
            {
                // exit if running
                _Native.Utils.SetForegroundWindow(hwnd);
            }
            else
                Application.Run(new Form1());
        }
    }
}
