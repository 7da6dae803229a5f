/*
 * Tests the extended information demo on the "uhf-unit" data set. Its button starts an inventory
 * or access read, chosen in cbxCommand, and lines are appended to textBox1. The checkboxes add
 * RSSI, phase or frequency to each tag line. The Inventory helper starts a run, waits for a given
 * tag line, and stops it, checking that the command choice is locked only while the run is active.
 */
extern alias p008;

using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;
using Form1 = p008::RFID_ExtendedInformation.Form1;

namespace DemoTests
{
    public class RFIDExtendedInformationTests
    {
        static Form1 Open()
        {
            return Ui.Open<Form1>("uhf-unit");
        }

        static string Log(Form1 form)
        {
            return Ui.Field<TextBox>(form, "textBox1").Text;
        }

        /// <summary>Starts an inventory, waits for the tag line, stops it; returns the log.</summary>
        static string Inventory(Form1 form, string tagLine)
        {
            // The same button starts and stops. cbxCommand is disabled for the whole run and
            // enabled again after the stop.
            Button start = Ui.Field<Button>(form, "btnInventory");
            start.PerformClick();
            Assert.False(Ui.Field<ComboBox>(form, "cbxCommand").Enabled);
            // The trailing CRLF is included so the helper waits for a complete line, not one that
            // is still being written.
            Assert.True(Ui.WaitFor(() => Log(form).Contains(tagLine + "\r\n")));
            start.PerformClick();
            Assert.Equal("Start", start.Text);
            Assert.True(Ui.Field<ComboBox>(form, "cbxCommand").Enabled);
            return Log(form);
        }

        [Fact]
        public void AUnitWithoutUhfSaysRfidIsNotFound()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            Assert.Equal(new[] { "RFID is not found!" }, Ui.Answering(() => form = new Form1()));
            // With no UHF unit, the static reader handle stays null.
            Assert.Null(Form1.rfid);
            form.Close();
        }

        [Fact]
        public void InventoryLogsTheTagUntilStop()
        {
            Form1 form = Open();
            // Stopping appends "Multi Read Stop" right after the last tag line.
            Assert.EndsWith("3000AAAA5555AAAA5555AAAA5555\r\nMulti Read Stop\r\n", Inventory(form, "3000AAAA5555AAAA5555AAAA5555"));
            form.Close();
            Assert.Null(Form1.rfid);
        }

        [Fact]
        public void AccessReadLogsTheEpcWordsAndEndsByItself()
        {
            Form1 form = Open();
            // Command index 1 is an access read. It ends by itself, so the test waits for the
            // button to show "Start" again instead of clicking Stop.
            Ui.Field<ComboBox>(form, "cbxCommand").SelectedIndex = 1;
            Button start = Ui.Field<Button>(form, "btnInventory");
            start.PerformClick();
            Assert.True(Ui.WaitFor(() => start.Text == "Start"));
            Assert.Equal("AAAA5555\r\nOK\r\n", Log(form));
            form.Close();
        }

        [Fact]
        public void CheckedExtrasAreAddedToTheTagText()
        {
            Form1 form = Open();
            Ui.Field<CheckBox>(form, "chkRSSI").CheckState = CheckState.Checked;
            Ui.Field<CheckBox>(form, "chkFreq").CheckState = CheckState.Checked;
            // Extras follow the EPC in a fixed order: RSSI before FREQ, and PHASE before FREQ.
            Inventory(form, "3000AAAA5555AAAA5555AAAA5555 RSSI:-62 FREQ:918100");
            Ui.Field<CheckBox>(form, "chkRSSI").CheckState = CheckState.Unchecked;
            Ui.Field<CheckBox>(form, "chkPhase").CheckState = CheckState.Checked;
            Inventory(form, "3000AAAA5555AAAA5555AAAA5555 PHASE:45 FREQ:918100");
            form.Close();
        }
    }
}
