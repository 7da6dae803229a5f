/*
 * Tests the EPC length control demo on the "uhf" data set. An inventory fills listView1 with each
 * tag's PC+EPC and a read count. Picking a row fills the target and the EPC length from that tag.
 * Read and Write act on the target, and Write can change the length bits of the tag's PC word.
 * Click returns the message texts a button raises, so an empty list means the action succeeded
 * quietly.
 */
extern alias p007;

using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using Form1 = p007::RFID_EPCLengthControl.Form1;

namespace DemoTests
{
    public class RFIDEPCLengthControlTests
    {
        static Form1 Open()
        {
            // Ui.Open builds and shows the form on the given data set, so the reader is open at
            // the start of each test.
            return Ui.Open<Form1>("uhf");
        }

        static List<string> Click(Form1 form, string button)
        {
            return Ui.Answering(() => Ui.Field<Button>(form, button).PerformClick());
        }

        /// <summary>Runs an inventory until each tag is counted twice, then stops it.</summary>
        static List<string> Inventory(Form1 form)
        {
            // The inventory button toggles: the first click starts the run and renames the button
            // "Stop", and the second click stops it. The wait lasts until both tags are listed and
            // neither count in column 1 is still "1".
            ListView list = Ui.Field<ListView>(form, "listView1");
            Click(form, "btnInventory");
            Assert.Equal("Stop", Ui.Field<Button>(form, "btnInventory").Text);
            Assert.True(Ui.WaitFor(() => list.Items.Count == 2 && list.Items.Cast<ListViewItem>().All(i => i.SubItems[1].Text != "1")));
            Click(form, "btnInventory");
            // Each row's first column holds the PC word followed by the EPC.
            return list.Items.Cast<ListViewItem>().Select(i => i.Text).ToList();
        }

        static string Text(Form1 form, string name)
        {
            return Ui.Field<Control>(form, name).Text;
        }

        [Fact]
        public void InventoryListsEachTagOnceWithItsCountUntilStop()
        {
            Form1 form = Open();
            Assert.Equal(new[] { "30001111222233334444AAAABBBB", "30005555666677778888CCCCDDDD" }, Inventory(form));
            Assert.Equal("Inventory", Text(form, "btnInventory"));
            form.Close();
            // Closing the form clears its instance reader field.
            Assert.Null(form.rfid);
        }

        [Fact]
        public void PickingARowShowsItsEpcAndReadTakesTheLengthFromItsPc()
        {
            Form1 form = Open();
            Inventory(form);
            Ui.Field<ListView>(form, "listView1").Items[1].Selected = true;
            // The target shows the EPC without the leading PC word.
            Assert.Equal("5555666677778888CCCCDDDD", Text(form, "tbxTarget"));
            Ui.Field<ComboBox>(form, "cbxLength").SelectedIndex = 2;
            Assert.Empty(Click(form, "btnRead"));
            // Read sets the length from the PC word. 0x3000 >> 11 = 6 words, which is 96 bits,
            // overriding the index 2 picked before.
            Assert.Equal("96", Text(form, "cbxLength"));
            form.Close();
        }

        [Fact]
        public void ClearEmptiesTheListAndTheFields()
        {
            Form1 form = Open();
            Inventory(form);
            Ui.Field<ListView>(form, "listView1").Items[0].Selected = true;
            Ui.Field<TextBox>(form, "tbxPassword").Text = "12345678";
            Click(form, "btnClear");
            Assert.Empty(Ui.Field<ListView>(form, "listView1").Items);
            Assert.Equal(new[] { "", "", "0" }, new[] { Text(form, "tbxTarget"), Text(form, "tbxPassword"), Text(form, "cbxLength") });
            form.Close();
        }

        [Fact]
        public void WriteChangesTheLengthThatReadFindsInTheTag()
        {
            Form1 form = Open();
            Assert.Empty(Click(form, "btnRead"));
            // With no row selected, Read targets the first tag it finds.
            Assert.Equal("1111222233334444AAAABBBB", Text(form, "tbxTarget"));
            Assert.Equal("96", Text(form, "cbxLength"));
            Ui.Field<ComboBox>(form, "cbxLength").SelectedItem = "128";
            Assert.Empty(Click(form, "btnWrite"));
            Ui.Field<ComboBox>(form, "cbxLength").SelectedIndex = 0;
            Assert.Empty(Click(form, "btnRead"));
            // The read after the write shows 128 bits, which is 8 words in the PC length field.
            Assert.Equal("128", Text(form, "cbxLength"));
            form.Close();
        }

        [Fact]
        public void AWrongPasswordIsReadFromTheTagAndTheWriteRetried()
        {
            Form1 form = Open();
            Inventory(form);
            // The second tag's access password can be read: it is shown and the write is retried.
            Ui.Field<ListView>(form, "listView1").Items[1].Selected = true;
            Ui.Field<TextBox>(form, "tbxPassword").Text = "12345678";
            Ui.Field<ComboBox>(form, "cbxLength").SelectedItem = "64";
            // The typed password is wrong, but this tag's access password can be read. The form
            // shows it (00000000) and retries the write.
            Assert.Empty(Click(form, "btnWrite"));
            Assert.Equal("00000000", Text(form, "tbxPassword"));
            Click(form, "btnClear");
            // After the write the PC is 2000: 0x2000 >> 11 = 4 words = 64 bits, so the EPC is cut
            // to 5555666677778888.
            Assert.Contains("20005555666677778888", Inventory(form));
            // The first tag's access password is locked: the failure is shown.
            Ui.Field<ListView>(form, "listView1").Items[0].Selected = true;
            Ui.Field<TextBox>(form, "tbxPassword").Text = "12345678";
            Assert.Equal(new[] { "RFID_ERROR_WRONG_PASSWORD" }, Click(form, "btnWrite"));
            // When the write fails, the typed password is left as it was.
            Assert.Equal("12345678", Text(form, "tbxPassword"));
            form.Close();
        }

        [Fact]
        public void NoReaderShowsTheOpenFailureAndClearStillClears()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            Assert.StartsWith("Open : ", Assert.Single(Ui.Answering(() => form = new Form1())));
            form.Show();
            Ui.Field<ComboBox>(form, "cbxLength").SelectedIndex = 2;
            Assert.Empty(Click(form, "btnClear"));
            // Clear resets the length to "0" even though no reader is open.
            Assert.Equal("0", Text(form, "cbxLength"));
            form.Close();
        }
    }
}
