/*
 * An empty form whose title and size InitializeComponent sets.
 */
using System;
using System.Windows.Forms;

namespace Printer_Demo
{
    public partial class FrmPrinter : Form
    {
        public FrmPrinter()
        {
            InitializeComponent();
        }
    }
}
