using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace modemControl
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [MTAThread]
        static void Main()
        {
            Application.Run(new fmMain());
        }

        /// <summary>
        /// The folder the program runs from, without a trailing separator.
        /// </summary>
        public static string FullAppPath()
        {
            return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        }
    }
}
