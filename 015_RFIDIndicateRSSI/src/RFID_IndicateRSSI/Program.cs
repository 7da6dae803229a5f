/*
 * Starts the form unless a .NET CF window titled "Indicate RSSI Example" already exists; in that
 * case it brings that window forward and exits.
 */
using System;
using System.Windows.Forms;
using _Native;

namespace RFID_IndicateRSSI
{
    static class Program
    {
        [MTAThread]
        static void Main()
        {
            IntPtr hwnd = Utils.FindWindow("#NETCF_AGL_BASE_", "Indicate RSSI Example");
            if (hwnd != IntPtr.Zero)
            {
                Utils.SetForegroundWindow(hwnd);
                return;
            }
            Application.Run(new Form1());
        }
    }
}
