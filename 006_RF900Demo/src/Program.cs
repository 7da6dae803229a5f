/*
 * Runs the demo as a single instance. It looks for an existing window with the main form's title.
 * If none is found, it runs a new main form; otherwise it shows that window, brings it to the
 * front and exits.
 */
using System;
using System.Windows.Forms;

namespace RF900Demo
{
    /// <summary>
    /// Project中的主类
    /// </summary>
    static class Program
    {
        /// <summary>
        /// 应用程序的主入口点
        /// </summary>
        [MTAThread]
        static void Main()
        {
            frmMain.DbgMsg(" +++ Main");

            // 同一アプリケーションの二重起動を防止するために、参照中のアプリケーションがあったら終了する。
            IntPtr hWnd;

            hWnd = UnmanagedAPI.FindWindow("#NETCF_AGL_BASE_", frmMain.WindowsName);
            if (hWnd == System.IntPtr.Zero)
            {
                // WM5時用に判定
                UnmanagedAPI.isWinMB = (System.Environment.OSVersion.Version.Minor == 2);
                // Blocks until the main form closes, so the closing debug message is written only
                // after the message loop ends.
                Application.Run(new frmMain());
                frmMain.DbgMsg(" --- Main");
            }
            else
            {
                UnmanagedAPI.ShowWindow(hWnd, 5);
                UnmanagedAPI.SetForegroundWindow(hWnd);
				frmMain.DbgMsg("Already executed");
            }
        }
    }

	public class DbgMsg
	{

	}
}
