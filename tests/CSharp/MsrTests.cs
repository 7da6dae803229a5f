/*
 * Tests the card reader demo form against the "msr" data set, or "nothing" for no reader. Clicking
 * the single Start/Cancel button arms a read; the swiped tracks fill the data box, and the button
 * text shows what the next click does. The last test calls the program's Main by reflection while
 * a form is already open, to check that no second form appears.
 */
extern alias p018;

using System.Reflection;
using System.Windows.Forms;
using Xunit;
using Form1 = p018::MSR.Form1;

namespace DemoTests
{
    public class MsrTests
    {
        static Form1 Open()
        {
            return Ui.Open<Form1>("msr");
        }

        /// <summary>
        /// This one button toggles between arming and cancelling a read, and its text is checked
        /// after each click.
        /// </summary>
        static Button StartCancel(Form1 form) { return Ui.Field<Button>(form, "btnStartCancel"); }

        [Fact]
        public void NoReaderSaysSo()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            Assert.Equal(new[] { "MSR is not found!" }, Ui.Answering(() => form = new Form1()));
            // Without a reader, the msr field stays null after the not-found box.
            Assert.Null(form.msr);
            form.Close();
        }

        [Fact]
        public void SwipedCardShowsItsTracks()
        {
            Form1 form = Open();
            StartCancel(form).PerformClick();
            TextBox data = Ui.Field<TextBox>(form, "tbxData");
            Assert.True(Ui.WaitFor(() => data.Text != ""));
            // Each track gets a header line, its data and a blank line; Track3 has no data here.
            Assert.Equal("[Track1] \r\n%B6011000990139424^SMITH/ANN^2512101?\r\n\r\n[Track2] \r\n;6011000990139424=2512101?\r\n\r\n[Track3] \r\n", data.Text);
            Assert.Equal("StartRead", StartCancel(form).Text);
            form.Close();
            Assert.Null(form.msr);
        }

        [Fact]
        public void CancelReadDisarmsAWaitingReader()
        {
            Form1 form = Open();
            StartCancel(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Ui.Field<TextBox>(form, "tbxData").Text != ""));
            // A finished read lets the button arm again (CancelRead), and the next click disarms
            // it (StartRead).
            StartCancel(form).PerformClick();
            Assert.Equal("CancelRead", StartCancel(form).Text);
            StartCancel(form).PerformClick();
            Assert.Equal("StartRead", StartCancel(form).Text);
            form.Close();
        }

        [Fact]
        public void SecondStartOpensNoForm()
        {
            Form1 form = Open();
            bool opened = false;
            // A second form that Main would open is closed again, so its Application.Run returns.
            Timer guard = new Timer();
            // Every 500 ms the timer checks for a new form while Main runs on this thread.
            guard.Interval = 500;
            guard.Tick += delegate
            {
                // The last open form is taken as the one Main would have opened; closing it makes
                // Main return.
                Form last = Application.OpenForms[Application.OpenForms.Count - 1];
                if (last != form) { opened = true; last.Close(); }
            };
            guard.Start();
            // Main is static and non-public, so it is found by reflection and invoked with no
            // arguments; the finally block disposes the timer even if Main throws.
            try { typeof(Form1).Assembly.GetType("MSR.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic).Invoke(null, null); }
            finally { guard.Dispose(); }
            Assert.False(opened);
            form.Close();
        }
    }
}
