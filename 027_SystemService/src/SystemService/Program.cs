/*
 * Starts Form1 unless a window of class #NETCF_AGL_BASE_ with Form1's title already exists, in
 * which case that window is brought to the front instead.
 */
using System;
using System.Windows.Forms;

namespace SystemService
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [MTAThread]
        static void Main()
        {
            IntPtr hWndFirst = _Native.Utils.FindWindow("#NETCF_AGL_BASE_", Form1.title);
            if (hWndFirst != IntPtr.Zero)
            {
                _Native.Utils.SetForegroundWindow(hWndFirst);
            }
            else
                Application.Run(new Form1());
        }
    }
}
