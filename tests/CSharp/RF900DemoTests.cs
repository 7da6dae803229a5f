/*
 * Drives the UHF RFID demo's main form and its menu dialogs against named data sets, reading
 * results from the tag list view, labels and dialog list boxes. Close answers the exit
 * confirmation with Yes and pumps messages so the next test's dialogs still work. Inventory runs a
 * read until both known tags are counted twice and then stops it. Dialog selects a tag's row,
 * opens a menu item's modal dialog, runs a callback on its controls and cancels it. The reader
 * lives in the static frmMain.rfid880api, which is null once exit is confirmed.
 */
extern alias p006;

using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Xunit;
using frmMain = p006::RF900Demo.frmMain;

namespace DemoTests
{
    public class RF900DemoTests
    {
        /// <summary>
        /// EPCs as shown in the list's first column; Tag2 is the row Dialog selects unless told
        /// otherwise.
        /// </summary>
        const string Tag1 = "3000E20034120123456789ABCDEF";
        const string Tag2 = "2000ABCD000012345678";

        static frmMain Open(string data)
        {
            return Ui.Open<frmMain>(data);
        }

        static void Close(frmMain form)
        {
            Ui.Answering(() => form.Close(), (f, text) => DialogResult.Yes);
            // Takes the quit message that Application.Exit leaves, or the next dialog would end at once.
            Application.DoEvents();
        }

        static ListView List(frmMain form) { return Ui.Field<ListView>(form, "listView1"); }
        static Button Start(frmMain form) { return Ui.Field<Button>(form, "button1"); }
        static string Label(frmMain form, string name) { return Ui.Field<Label>(form, name).Text; }

        /// <summary>
        /// Returns the read count in the second column of the tag's row, or 0 when no row has that
        /// EPC, as for a killed tag.
        /// </summary>
        static int Count(frmMain form, string tag)
        {
            foreach (ListViewItem row in List(form).Items)
                if (row.Text == tag) return int.Parse(row.SubItems[1].Text);
            return 0;
        }

        /// <summary>Runs an inventory until every tag has been seen at least twice.</summary>
        static void Inventory(frmMain form)
        {
            Start(form).PerformClick();
            // The first click starts reading; the second stops it, and stopping finishes
            // asynchronously, so the button text is awaited.
            Assert.True(Ui.WaitFor(() => Count(form, Tag1) >= 2 && Count(form, Tag2) >= 2));
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
        }

        /// <summary>Selects the row of the tag and opens the dialog of the menu item; fill
        /// works the dialog's controls, and the dialog is closed after it.</summary>
        static void Dialog(frmMain form, string menu, Action<Form> fill, string tag = Tag2)
        {
            // Exactly the matching row is left selected, so the dialog acts on that tag.
            foreach (ListViewItem row in List(form).Items) row.Selected = row.Text == tag;
            Ui.Answering(() => Ui.Field<MenuItem>(form, menu).PerformClick(), (f, text) =>
            {
                fill(f);
                // Returning Cancel ends the modal dialog once the callback has finished with its
                // controls.
                return DialogResult.Cancel;
            });
        }

        static void Click(Form dialog, string button) { Ui.Field<Button>(dialog, button).PerformClick(); }
        static void Type(Form dialog, string box, string text) { Ui.Field<TextBox>(dialog, box).Text = text; }
        static List<string> Lines(Form dialog)
        {
            List<string> lines = new List<string>();
            foreach (object item in Ui.Field<ListBox>(dialog, "listBox1").Items) lines.Add(item.ToString());
            return lines;
        }

        [Fact]
        public void StartOpensTheReaderUnderTheTitleMainLooksFor()
        {
            frmMain form = Open("rf900demo");
            Assert.Equal("UHFDemo", form.Text);
            // The reader is open right after construction and is released once Close confirms
            // exit.
            Assert.True(frmMain.rfid880api.IsOpen());
            Close(form);
            Assert.Null(frmMain.rfid880api);
        }

        [Fact]
        public void NoReaderSaysRfidInitFailed()
        {
            Ui.UseData("nothing");
            frmMain form = null;
            // The init failure is reported in a single box, yet the form is built and still needs
            // closing.
            Assert.Equal(new[] { "rfid init failed" }, Ui.Answering(() => form = new frmMain()));
            Close(form);
        }

        [Fact]
        public void StartAndStopListTagsWithCountsEventsAndTime()
        {
            frmMain form = Open("rf900demo");
            Start(form).PerformClick();
            Assert.Equal("Stop", Start(form).Text);
            // While reading, the clear button (button3) is disabled.
            Assert.False(Ui.Field<Button>(form, "button3").Enabled);
            Assert.True(Ui.WaitFor(() => Count(form, Tag1) >= 2 && Label(form, "lbElapsedTime") == "1 Secs"));
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
            Assert.Equal(2, List(form).Items.Count);
            Assert.Equal("2", Label(form, "lbNumberOfTags"));
            // The events label counts every read, so it equals the sum of both rows' counts.
            Assert.Equal((Count(form, Tag1) + Count(form, Tag2)).ToString(), Label(form, "lbNumberOfEvents"));
            Close(form);
        }

        [Fact]
        public void TriggerKeyReadsWhileHeld()
        {
            frmMain form = Open("rf900demo");
            // Ui.Call invokes the form's key handlers directly: holding F7 reads tags, and
            // releasing it stops reading and clears DoInventory.
            Ui.Call(form, "OnKeyDown", new KeyEventArgs(Keys.F7));
            Assert.True(Ui.WaitFor(() => Count(form, Tag2) >= 1));
            Ui.Call(form, "OnKeyUp", new KeyEventArgs(Keys.F7));
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
            Assert.False(form.DoInventory);
            Close(form);
        }

        [Fact]
        public void ClearEmptiesTheListAndCounters()
        {
            frmMain form = Open("rf900demo");
            Inventory(form);
            Ui.Field<Button>(form, "button3").PerformClick();
            Assert.Empty(List(form).Items);
            // Clearing resets the tag count, event count and elapsed time labels.
            Assert.Equal(new[] { "0", "0", "0 Secs" },
                new[] { Label(form, "lbNumberOfTags"), Label(form, "lbNumberOfEvents"), Label(form, "lbElapsedTime") });
            Close(form);
        }

        [Fact]
        public void SortByEpcKeepsCountsAndLaterReadsCountTheRightRow()
        {
            frmMain form = Open("rf900demo");
            Inventory(form);
            Assert.Equal(Tag1, List(form).Items[0].Text);
            Dialog(form, "menuItem5", dialog =>
            {
                // Tag2 is killed first, so later reads can add to Tag1 alone, and Tag2's count
                // must not move.
                Type(dialog, "tbxKillPassword", "12345678");
                Click(dialog, "btnKill");
            });
            int tag1 = Count(form, Tag1), tag2 = Count(form, Tag2);
            // The handler for column 0 sorts by EPC as text, putting Tag2 ("2000…") ahead of Tag1
            // ("3000…").
            Ui.Call(form, "listView1_ColumnClick", List(form), new ColumnClickEventArgs(0));
            Assert.Equal(new[] { Tag2, Tag1 }, new[] { List(form).Items[0].Text, List(form).Items[1].Text });
            Assert.Equal(new[] { tag1, tag2 }, new[] { Count(form, Tag1), Count(form, Tag2) });
            Start(form).PerformClick();
            // Tag1 must gain at least two more reads, which now land on its row at index 1.
            Assert.True(Ui.WaitFor(() => Count(form, Tag1) > tag1 + 1));
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
            Assert.Equal(tag2, Count(form, Tag2));
            Close(form);
        }

        [Fact]
        public void ReadWriteReadsAndWritesTheSelectedTag()
        {
            frmMain form = Open("rf900demo");
            Inventory(form);
            List<string> lines = null;
            Dialog(form, "menuItem2", dialog =>
            {
                Assert.Equal("ABCD000012345678", Ui.Field<TextBox>(dialog, "tbxTargetTag").Text);
                // Memory bank 3 is read from word 0 for 2 words, giving 8 hex digits. Writing
                // "BEEF" replaces the first word, so CAFEF00D reads back as BEEFF00D, and access
                // password 00000000 is refused.
                Ui.Field<ComboBox>(dialog, "cbxMemBank").SelectedIndex = 3;
                Ui.Field<NumericUpDown>(dialog, "nudWordPtr").Value = 0;
                Ui.Field<NumericUpDown>(dialog, "nudWordCnt").Value = 2;
                Click(dialog, "btnRead");
                Type(dialog, "tbxData", "BEEF");
                Type(dialog, "tbxAccessPassword", "87654321");
                Click(dialog, "btnWrite");
                Click(dialog, "btnRead");
                Type(dialog, "tbxAccessPassword", "00000000");
                Click(dialog, "btnWrite");
                lines = Lines(dialog);
            });
            string ok = NRfidApi.RFID_RESULT.RFID_RESULT_SUCCESS.ToString();
            Assert.Equal(new[] { "Read : CAFEF00D", "Write : " + ok, "Read : BEEFF00D", "Write : RFID_ERROR_WRONG_PASSWORD" }, lines);
            Close(form);
        }

        [Fact]
        public void LockKillLocksAndKillsTheSelectedTag()
        {
            frmMain form = Open("rf900demo");
            Inventory(form);
            List<string> lines = null;
            Dialog(form, "menuItem5", dialog =>
            {
                // With access password 87654321, lock, unlock and permalock succeed on field 4,
                // and a lock after permalock fails.
                Ui.Field<ComboBox>(dialog, "cbxField").SelectedIndex = 4;
                Type(dialog, "tbxAccessPassword", "87654321");
                Click(dialog, "btnLock");
                Click(dialog, "btnUnLock");
                Click(dialog, "btnPermalock");
                Click(dialog, "btnLock");
                // Kill password 00000000 is refused, and 12345678 kills the tag.
                Type(dialog, "tbxKillPassword", "00000000");
                Click(dialog, "btnKill");
                Type(dialog, "tbxKillPassword", "12345678");
                Click(dialog, "btnKill");
                lines = Lines(dialog);
            });
            string ok = NRfidApi.RFID_RESULT.RFID_RESULT_SUCCESS.ToString();
            string fail = NRfidApi.RFID_RESULT.RFID_RESULT_FAIL.ToString();
            Assert.Equal(new[] { "Lock : " + ok, "UnLock : " + ok, "Permalock : " + ok, "Lock : " + fail,
                "Kill : RFID_ERROR_WRONG_PASSWORD", "Kill : " + ok }, lines);
            Ui.Field<Button>(form, "button3").PerformClick();
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Count(form, Tag1) >= 2));
            Start(form).PerformClick();
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
            // After clearing, a new inventory finds Tag1 but never Tag2 again.
            Assert.Equal(0, Count(form, Tag2));
            Close(form);
        }

        [Fact]
        public void OptionsShowAndSetTheReaderSettings()
        {
            frmMain form = Open("rf900demo");
            Dialog(form, "menuItem3", dialog =>
            {
                // The dialog opens showing the reader's current settings before they are changed.
                Assert.Equal(25, Ui.Field<NumericUpDown>(dialog, "nudPower").Value);
                Assert.Equal("S1", Ui.Field<ComboBox>(dialog, "cbxSession").Text);
                Assert.Equal("A", Ui.Field<ComboBox>(dialog, "cbxTarget").Text);
                Assert.Equal(4, Ui.Field<NumericUpDown>(dialog, "nudQValue").Value);
                Ui.Field<NumericUpDown>(dialog, "nudPower").Value = 20;
                Ui.Field<ComboBox>(dialog, "cbxSession").SelectedIndex = 2;
                Ui.Field<ComboBox>(dialog, "cbxTarget").SelectedIndex = 2;
                Ui.Field<NumericUpDown>(dialog, "nudQValue").Value = 7;
                Click(dialog, "btnOK");
            });
            NRfidApi.RfidApi rfid = frmMain.rfid880api;
            // Session and target index 2 map to S2 and AB, Q is 7, and the power set as 20 in the
            // dialog is read back as 10.
            Assert.Equal(new object[] { 10u, NRfidApi.SESSION_TYPE.S2, NRfidApi.INVENTORIED_STATE.AB, 7u },
                new object[] { rfid.PowerLevel, rfid.Session, rfid.InventoryTarget, rfid.QValue });
            Close(form);
        }

        [Fact]
        public void VersionShowsTheFirmwareVersion()
        {
            frmMain form = Open("rf900demo");
            string shown = null;
            Dialog(form, "menuItem7", dialog => shown = Ui.Field<Label>(dialog, "lbVersion").Text);
            Assert.Equal("RF900 3.1.4", shown);
            Close(form);
        }

        [Fact]
        public void LbtChStateShowsTheHoppingMode()
        {
            frmMain form = Open("rf900demo");
            List<string> lines = null;
            Dialog(form, "menuItem8", dialog => lines = Lines(dialog));
            // The dialog lists the hopping mode and the maximum power.
            Assert.Equal(new[] { "Hopping Mode : HOPPING_MODE_JPN_LBT", "Max Power : 300" }, lines);
            Close(form);
        }

        [Theory]
        [InlineData("rf900demo", true)]
        [InlineData("rf900demo-nolbt", false)]
        [InlineData("rf900demo-mac", false)]
        public void LbtChStateMenuOnlyInJapaneseOrKoreanLbt(string data, bool enabled)
        {
            frmMain form = Open(data);
            // The LBT menu item is enabled only for the first data set; the other two leave it
            // disabled.
            Assert.Equal(enabled, Ui.Field<MenuItem>(form, "menuItem8").Enabled);
            Close(form);
        }

        [Fact]
        public void ResultsSaveWritesEveryEpcToAFlashDiskFile()
        {
            // The file is written under \Flash Disk, so the folder must exist first.
            Directory.CreateDirectory(@"\Flash Disk");
            frmMain form = Open("rf900demo");
            Inventory(form);
            // With no answer callback, two boxes appear: the save question, then a message with
            // the saved path.
            List<string> boxes = Ui.Answering(() => Ui.Field<MenuItem>(form, "menuItem10").PerformClick());
            Assert.Equal("Save on .txt?", boxes[0]);
            Assert.StartsWith(@"2 EPC Saved on \Flash Disk\", boxes[1]);
            // The file path is the text following the fixed prefix of the second box.
            string file = boxes[1].Substring("2 EPC Saved on ".Length);
            // Each tag is written as its row number, a tab and its EPC, in list order.
            Assert.Equal(new[] { "1\t" + Tag1, "2\t" + Tag2 }, File.ReadAllLines(file));
            File.Delete(file);
            Close(form);
        }

        [Fact]
        public void ExitAndCloseBoxAskFirstAndReleaseTheReaderOnYes()
        {
            frmMain form = Open("rf900demo");
            Start(form).PerformClick();
            // Answering No to exit still stops the running inventory, but the reader stays open.
            List<string> boxes = Ui.Answering(() => Ui.Field<MenuItem>(form, "menuItem4").PerformClick(), (f, text) => DialogResult.No);
            Assert.Equal(new[] { "Exit to Window?" }, boxes);
            Assert.True(Ui.WaitFor(() => Start(form).Text == "Start"));
            Assert.True(frmMain.rfid880api.IsOpen());
            // Refusing the close box keeps the form open.
            Ui.Answering(() => form.Close(), (f, text) => DialogResult.No);
            Assert.True(form.Visible);
            // Yes on the exit menu releases the reader and disposes the form.
            boxes = Ui.Answering(() => Ui.Field<MenuItem>(form, "menuItem4").PerformClick(), (f, text) => DialogResult.Yes);
            Assert.Equal(new[] { "Exit to Window?" }, boxes);
            Assert.Null(frmMain.rfid880api);
            Assert.True(form.IsDisposed);
            Close(form);
        }
    }
}
