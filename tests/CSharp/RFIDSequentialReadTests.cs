/*
 * Tests a second RFID read form whose type has the same name as another assembly's form, hence its
 * own extern alias. Tests click the read buttons against the "uhf", "uhf-empty" or "nothing" data.
 * Each then waits for three lines, one per checked bank in bank order, and a cleared isRunning
 * flag. Unlike the other read form, each click here clears the list first.
 */
extern alias p025;

using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Form1 = p025::RFID_Read.Form1;

namespace DemoTests
{
    public class RFIDSequentialReadTests
    {
        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        static List<string> Lines(Form1 form)
        {
            return Ui.Field<ListBox>(form, "listBox1").Items.Cast<string>().ToList();
        }

        [Fact]
        public void BlockingReadListsEachCheckedBank()
        {
            Form1 form = Open("uhf");
            Ui.Field<Button>(form, "btnSynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 3 && !Form1.isRunning));
            Assert.Equal(new[] { "sync data : E2001111", "sync data : 1111222233334444AAAABBBB", "sync data : 0102030405060708" }, Lines(form));
            form.Close();
            Assert.Null(Form1.rfid);
        }

        [Fact]
        public void AsynchronousReadWaitsForEachBanksResult()
        {
            Form1 form = Open("uhf");
            Ui.Field<CheckBox>(form, "chkEPC").CheckState = CheckState.Unchecked;
            // The TID words run E200 1111 2222 3333, so pointer 2 with the two-word count of the
            // default read gives 22223333.
            Ui.Field<NumericUpDown>(form, "nudTidPtr").Value = 2;
            Ui.Field<Button>(form, "btnAsynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 2 && !Form1.isRunning));
            Assert.Equal(new[] { "async data : 22223333", "async data : 0102030405060708" }, Lines(form));
            // Set back to checked before closing, which is the state the other tests start from.
            Ui.Field<CheckBox>(form, "chkEPC").CheckState = CheckState.Checked;
            form.Close();
        }

        [Fact]
        public void AsynchronousReadOfAnEmptyFieldGoesOnWhenTheOperationTimeEnds()
        {
            Form1 form = Open("uhf-empty");
            // With no tag in the field, each bank read ends only when this operation time runs
            // out, so the wait allows eight seconds for all three banks.
            Ui.Field<NumericUpDown>(form, "nudOperationTime").Value = 1;
            Ui.Field<Button>(form, "btnAsynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 3 && !Form1.isRunning, 8000));
            // Each bank that timed out lists the stop reply in place of data.
            Assert.All(Lines(form), line => Assert.Equal("async data : Multi Read Stop", line));
            form.Close();
        }

        [Fact]
        public void NoReaderShowsTheOpenFailureAndReadsNothing()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            // The constructor opens just one box, reporting the failed open, and the form is still
            // built and shown.
            List<string> boxes = Ui.Answering(() => form = new Form1());
            Assert.Single(boxes);
            Assert.StartsWith("Open : ", boxes[0]);
            form.Show();
            Ui.Field<Button>(form, "btnSynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 3 && !Form1.isRunning));
            // Reads go on without a reader, and each of the three banks lists its own ReadMemBank
            // failure.
            Assert.All(Lines(form), line => Assert.StartsWith("ReadMemBank : ", line));
            form.Close();
        }

        [Fact]
        public void AFailedAsynchronousReadIsListedAndTheNextBankAndClickGoOn()
        {
            Form1 form = Open("uhf");
            // Eight words is more than the six that the EPC read shows, so the EPC line, second in
            // bank order, is a failure.
            Ui.Field<NumericUpDown>(form, "nudEpcCount").Value = 8;
            // Each click clears the list and reads again.
            for (int click = 0; click < 2; click++)
            {
                Ui.Field<Button>(form, "btnAsynchronousRead").PerformClick();
                Assert.True(Ui.WaitFor(() => Lines(form).Count == 3 && !Form1.isRunning));
                Assert.StartsWith("ReadMemBank : ", Lines(form)[1]);
                Assert.Equal("async data : 0102030405060708", Lines(form)[2]);
            }
            form.Close();
        }
    }
}
