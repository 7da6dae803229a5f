/*
 * Tests the RSSI demo on the "uhf" data set. One button starts and stops either an inventory or an
 * access read, chosen with radio buttons. Tag lines are appended to textBox1, and chkRSSI adds the
 * signal strength to each line. Lines arrive asynchronously, so the tests poll with Ui.WaitFor.
 * One test also uses a TraceLog to check what happens after the form closes mid-run.
 */
extern alias p015;

using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Form1 = p015::RFID_IndicateRSSI.Form1;

namespace DemoTests
{
    public class RFIDIndicateRSSITests
    {
        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        static List<string> Log(Form1 form)
        {
            // Log splits on CRLF and drops empty entries, so counts are whole lines.
            return Ui.Field<TextBox>(form, "textBox1").Text.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries).ToList();
        }

        static Button Start(Form1 form) { return Ui.Field<Button>(form, "btnInventory"); }

        [Fact]
        public void InventoryLogsTheTagsUntilStop()
        {
            Form1 form = Open("uhf");
            Start(form).PerformClick();
            Assert.Equal("Stop", Start(form).Text);
            // Four lines means each of the two tags has been logged at least twice. Distinct keeps
            // the order of first appearance.
            Assert.True(Ui.WaitFor(() => Log(form).Count >= 4));
            Assert.Equal(new[] { "30001111222233334444AAAABBBB", "30005555666677778888CCCCDDDD" }, Log(form).Distinct());
            Start(form).PerformClick();
            // A condition that is never true makes WaitFor a fixed pause, which lets the stop
            // reply arrive.
            Ui.WaitFor(() => false, 300);
            Assert.Equal("Multi Read Stop", Log(form).Last());
            Assert.Equal("Start", Start(form).Text);
            // chkRSSI is enabled again only after the stop.
            Assert.True(Ui.Field<CheckBox>(form, "chkRSSI").Enabled);
            form.Close();
        }

        [Fact]
        public void IndicateRssiAddsTheSignalStrengthUntilTurnedOff()
        {
            Form1 form = Open("uhf");
            CheckBox rssi = Ui.Field<CheckBox>(form, "chkRSSI");
            rssi.CheckState = CheckState.Checked;
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Log(form).Count >= 2));
            Start(form).PerformClick();
            // With RSSI on, " RSSI:-40" is appended to the EPC line.
            Assert.Equal("30001111222233334444AAAABBBB RSSI:-40", Log(form)[0]);
            rssi.CheckState = CheckState.Unchecked;
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Log(form).Count >= 2));
            Start(form).PerformClick();
            Assert.Equal("30001111222233334444AAAABBBB", Log(form)[0]);
            form.Close();
        }

        [Fact]
        public void AccessReadLogsTheUserWordsAndEnds()
        {
            Form1 form = Open("uhf");
            // radioAccess switches to an access read, which logs the user words and "OK" and then
            // ends by itself.
            Ui.Field<RadioButton>(form, "radioAccess").Checked = true;
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
            Assert.Equal(new[] { "05060708", "OK" }, Log(form));
            form.Close();
        }

        [Fact]
        public void ClosingDuringAnInventoryPowersOffAndNoCallbackFollows()
        {
            Form1 form = Open("uhf");
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Log(form).Count > 0));
            using (TraceLog log = new TraceLog())
            {
                form.Close();
                Ui.WaitFor(() => false, 300);
                // Closing mid-run powers the reader off, and no tag line is traced after it.
                Assert.Equal(new[] { "RFID PowerOff" }, log.Lines);
            }
            Assert.Null(Form1.rfid);
        }

        [Fact]
        public void NoReaderShowsTheOpenFailureAndStartFails()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            List<string> boxes = Ui.Answering(() => form = new Form1());
            Assert.Single(boxes);
            Assert.StartsWith("Open : ", boxes[0]);
            form.Show();
            Start(form).PerformClick();
            // Without a reader, Start logs one ReadEpc error and the button stays at "Start".
            Assert.Single(Log(form));
            Assert.StartsWith("ReadEpc : ", Log(form)[0]);
            Assert.Equal("Start", Start(form).Text);
            form.Close();
        }
    }
}
