/*
 * Keeps a single instance. If a .NET Compact Framework window titled Form1.title already exists,
 * it is brought to the front; otherwise a new Form1 runs.
 */
using _Native;
using System.Windows.Forms;

namespace MSR {
    static class Program {
        // The main entry point for the application.
        [System.MTAThread]
        static void Main() {
            var hWnd = Utils.FindWindow(Utils.NETCF_WND_CLASS_NAME, Form1.title);
            if (hWnd != System.IntPtr.Zero) {
                Utils.SetForegroundWindow(hWnd);
            }
            else {
                Application.Run(new Form1());
            }
        }
    }
}
