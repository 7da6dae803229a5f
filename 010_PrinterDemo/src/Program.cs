/*
 * Starts the program by running an FrmPrinter form as its main Windows Forms window.
 */
using System;
using System.Windows.Forms;

namespace Printer_Demo
{
    static class Program
    {
        /// <summary>
        /// 应用程序的主入口点。
        /// </summary>
        [MTAThread]
        static void Main()
        {
            // Blocks until this form closes, then Main returns.
            Application.Run(new FrmPrinter());
        }
    }
}
