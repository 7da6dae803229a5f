/*
 * Drives the RFID read form through its synchronous and asynchronous read buttons against the
 * "uhf" data and checks the lines it lists for each memory bank. A line is either "sync data : "
 * or "async data : " plus the hex words read, or a "ReadMemBank : " failure. Each test opens a
 * fresh form and sets the bank check boxes and the word pointer and count spinners. It then clicks
 * a button and pumps the UI until the expected line count appears and the static isRunning flag
 * has cleared. Close runs last in each test, because it puts the shared bank choices back for the
 * next form.
 */
extern alias p011;

using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Form1 = p011::RFID_Read.Form1;

namespace DemoTests
{
    public class RFIDReadTests
    {
        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        static List<string> Lines(Form1 form)
        {
            return Ui.Field<ListBox>(form, "listBox1").Items.Cast<string>().ToList();
        }

        /// <summary>Closes the form, leaving the bank choices (statics) as a new form expects.</summary>
        static void Close(Form1 form)
        {
            // Lets a read that is still running finish before the boxes are reset; the wait's
            // result is not checked here.
            Ui.WaitFor(() => !Form1.isRunning);
            foreach (string box in new[] { "chkTID", "chkEPC", "chkUSER" })
                Ui.Field<CheckBox>(form, box).CheckState = CheckState.Checked;
            form.Close();
        }

        [Fact]
        public void SynchronousReadListsEachCheckedBank()
        {
            Form1 form = Open("uhf");
            Ui.Field<Button>(form, "btnSynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 3));
            Assert.Equal(new[] { "sync data : E2001111", "sync data : 1111222233334444AAAABBBB", "sync data : 0102030405060708" }, Lines(form));
            Close(form);
            // Closing the form also clears the static reader reference.
            Assert.Null(Form1.rfid);
        }

        [Fact]
        public void AsynchronousReadListsEachBankFromItsCallback()
        {
            Form1 form = Open("uhf");
            Ui.Field<Button>(form, "btnAsynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 3 && !Form1.isRunning));
            Assert.Equal(new[] { "async data : E2001111", "async data : 1111222233334444AAAABBBB", "async data : 0102030405060708" }, Lines(form));
            Close(form);
        }

        [Fact]
        public void UncheckedBanksAreSkippedAndPointerAndCountChooseTheWords()
        {
            Form1 form = Open("uhf");
            Ui.Field<CheckBox>(form, "chkTID").CheckState = CheckState.Unchecked;
            Ui.Field<CheckBox>(form, "chkEPC").CheckState = CheckState.Unchecked;
            // The user bank reads as the words 0102 0304 0506 0708, so pointer 1 with count 2
            // picks 0304 and 0506, giving 03040506.
            Ui.Field<NumericUpDown>(form, "nudUserPtr").Value = 1;
            Ui.Field<NumericUpDown>(form, "nudUserCount").Value = 2;
            Ui.Field<Button>(form, "btnSynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 1 && !Form1.isRunning));
            Assert.Equal("sync data : 03040506", Lines(form)[0]);
            Close(form);
        }

        [Fact]
        public void ReadPastTheEndOfABankReportsTheFailure()
        {
            Form1 form = Open("uhf");
            Ui.Field<CheckBox>(form, "chkTID").CheckState = CheckState.Unchecked;
            Ui.Field<CheckBox>(form, "chkEPC").CheckState = CheckState.Unchecked;
            // Nine words is more than the four that the full user read shows, so the bank read
            // fails and its error line takes the place of data.
            Ui.Field<NumericUpDown>(form, "nudUserCount").Value = 9;
            Ui.Field<Button>(form, "btnSynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 1 && !Form1.isRunning));
            Assert.StartsWith("ReadMemBank : ", Lines(form)[0]);
            Close(form);
        }

        [Fact]
        public void AFailedCallbackReadIsListedAndTheNextBankAndClickGoOn()
        {
            Form1 form = Open("uhf");
            // The EPC read shows six words (24 hex digits), so asking for eight fails; that
            // failure sits at index 1, while the user bank at index 2 still reads.
            Ui.Field<NumericUpDown>(form, "nudEpcCount").Value = 8;
            Ui.Field<Button>(form, "btnAsynchronousRead").PerformClick();
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 3 && !Form1.isRunning));
            Assert.StartsWith("ReadMemBank : ", Lines(form)[1]);
            Assert.Equal("async data : 0102030405060708", Lines(form)[2]);
            Ui.Field<Button>(form, "btnAsynchronousRead").PerformClick();
            // A second click adds to the list instead of clearing it, hence six lines.
            Assert.True(Ui.WaitFor(() => Lines(form).Count == 6 && !Form1.isRunning));
            Close(form);
        }
    }
}
