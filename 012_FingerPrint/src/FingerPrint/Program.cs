/*
 * Starts the form only if no window with the Compact Framework class and Form1's title exists;
 * otherwise it brings the running instance to the front.
 */
using System;
using System.Windows.Forms;

namespace FingerPrint
{
    static class Program
    {
        /// <summary>

        /// The main entry point for the application.

        /// </summary>

        [MTAThread]
        static void Main()
        {
            IntPtr hWnd = _Native.Utils.FindWindow("#NETCF_AGL_BASE_", Form1.title);
            if (hWnd == IntPtr.Zero)
            {
                Application.Run(new Form1());
            }
            else
            {
                _Native.Utils.SetForegroundWindow(hWnd);
            }
        }
    }
}
