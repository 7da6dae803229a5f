/*
 * Tests the demo that reads a memory bank and can also report the EPC of the tag that was
 * accessed. Read sets the bank, the sync or async mode and the Get EPC option, then clicks Access.
 * Results appear as lines in listBox1. Synchronous reads fill the list before the click returns.
 * Asynchronous reads fill it later from a callback, so those tests wait. In async mode the button
 * shows "Stop" while the read runs.
 */
extern alias p013;

using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Form1 = p013::RFID_GetEPCValueOfAccessedTag.Form1;

namespace DemoTests
{
    public class RFIDGetEPCValueOfAccessedTagTests
    {
        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        static List<string> Lines(Form1 form)
        {
            return Ui.Field<ListBox>(form, "listBox1").Items.Cast<string>().ToList();
        }

        /// <summary>
        /// Settings are applied before the click because the access reads them when it starts.
        /// </summary>
        static void Read(Form1 form, int bank, bool sync, bool getEpc)
        {
            Ui.Field<ComboBox>(form, "cbxMemBank").SelectedIndex = bank;
            Ui.Field<RadioButton>(form, sync ? "radioSync" : "radioAsync").Checked = true;
            Ui.Field<CheckBox>(form, "chkGetEPC").Checked = getEpc;
            Ui.Field<Button>(form, "btnAccess").PerformClick();
        }

        [Fact]
        public void SynchronousReadShowsTheDataAndTheAccessedEpc()
        {
            Form1 form = Open("uhf");
            Read(form, 3, true, true);
            // Bank 3 gives 05060708. With Get EPC checked, a second line gives the full PC+EPC.
            Assert.Equal(new[] { "AccessedData : 05060708", "AccessedEPC : 30001111222233334444AAAABBBB" }, Lines(form));
            form.Close();
            Assert.Null(Form1.rfid);
        }

        [Fact]
        public void SynchronousReadWithoutGetEpcShowsOnlyTheData()
        {
            Form1 form = Open("uhf");
            Read(form, 2, true, false);
            Assert.Equal(new[] { "AccessedData : 22223333" }, Lines(form));
            form.Close();
        }

        [Fact]
        public void AsynchronousReadShowsTheDataFromTheCallback()
        {
            Form1 form = Open("uhf");
            Read(form, 1, false, true);
            // Async lines come from the callback after the click returns, so the test waits for
            // both lines.
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 2));
            Assert.Equal(new[] { "AccessedData : 11112222", "AccessedEPC : 30001111222233334444AAAABBBB" }, Lines(form));
            Assert.Equal("Access(Read)", Ui.Field<Button>(form, "btnAccess").Text);
            form.Close();
        }

        [Fact]
        public void StopEndsAnAsynchronousReadThatFindsNoTag()
        {
            Form1 form = Open("uhf-empty");
            Read(form, 1, false, false);
            Button access = Ui.Field<Button>(form, "btnAccess");
            // On "uhf-empty" no tag answers, so the short wait ends with the list still empty and
            // the read still running.
            Ui.WaitFor(() => Lines(form).Count > 0, 300);
            Assert.Equal("Stop", access.Text);
            access.PerformClick();
            // Stopping logs only the reader's stop reply.
            Assert.Equal(new[] { "Reply : Multi Read Stop" }, Lines(form));
            Assert.Equal("Access(Read)", access.Text);
            form.Close();
        }

        [Fact]
        public void LockedPasswordsNeedTheAccessPassword()
        {
            Form1 form = Open("uhf");
            Read(form, 0, true, false);
            Ui.Field<ComboBox>(form, "cbxWordPtr").SelectedIndex = 0;
            Ui.Field<ComboBox>(form, "cbxWordCnt").SelectedIndex = 3;
            Ui.Field<Button>(form, "btnAccess").PerformClick();
            // Bank 0 fails without the access password: one line for the first click and another
            // after the word pointer and count change.
            Assert.Equal(new[] { "RFID_ERROR_WRONG_PASSWORD", "RFID_ERROR_WRONG_PASSWORD" }, Lines(form));
            form.Close();
        }

        [Fact]
        public void NoReaderShowsTheOpenFailureAndAccessDoesNothing()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            List<string> boxes = Ui.Answering(() => form = new Form1());
            Assert.Single(boxes);
            Assert.StartsWith("Open : ", boxes[0]);
            form.Show();
            Ui.Field<Button>(form, "btnAccess").PerformClick();
            // Without a reader, Access adds no lines.
            Assert.Empty(Lines(form));
            form.Close();
        }

        [Fact]
        public void AFailedAsynchronousReadLeavesTheButtonReadyForTheNext()
        {
            Form1 form = Open("uhf");
            Read(form, 0, false, false);
            // An async read that fails at once logs the ReadMemBank error and puts the button back
            // at once, so the next read at 548 still works.
            Assert.Equal(new[] { "ReadMemBank : RFID_ERROR_WRONG_PASSWORD" }, Lines(form));
            Assert.Equal("Access(Read)", Ui.Field<Button>(form, "btnAccess").Text);
            Read(form, 1, false, false);
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 2));
            Assert.Equal("AccessedData : 11112222", Lines(form)[1]);
            form.Close();
        }
    }
}
