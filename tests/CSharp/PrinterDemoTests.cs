/*
 * Checks that the printer demo's main window shows with the title "Printer Demo" and is disposed
 * once closed.
 */
extern alias p010;

using Xunit;
using FrmPrinter = p010::Printer_Demo.FrmPrinter;

namespace DemoTests
{
    public class PrinterDemoTests
    {
        [Fact]
        public void MainWindowOpensAndCloses()
        {
            FrmPrinter form = new FrmPrinter();
            form.Show();
            Assert.True(form.Visible);
            Assert.Equal("Printer Demo", form.Text);
            form.Close();
            Assert.True(form.IsDisposed);
        }
    }
}
