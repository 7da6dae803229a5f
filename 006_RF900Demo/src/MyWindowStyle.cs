using System;
using System.Windows.Forms;

namespace RF900Demo
{
    public class MyWindowStyle
    {
        /// <summary>
        /// Gives the form its window title, by which Main finds a running copy.
        /// </summary>
        public static void Set(Form form, string name)
        {
            form.Text = name;
        }
    }
}
