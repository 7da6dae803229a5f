/*
 * Runs the select-command form's inventory in each masking mode against the "uhf" data, which
 * lists two tags, and checks which tags appear. Inventory picks a mode radio button and one or two
 * hex patterns, then starts the run while answering any box. It lets the run list lines for up to
 * half a second, stops it and returns the distinct lines, since repeated rounds list the same tag
 * again. Each start clears the list, so every call sees only its own run. A pattern that is not
 * whole hex bytes is listed as invalid, and no stop reply follows it.
 */
extern alias p024;

using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using NRfidApi;
using Xunit;
using Form1 = p024::RFID_SelectCommands.Form1;

namespace DemoTests
{
    public class RFIDSelectCommandsTests
    {
        /// <summary>
        /// Each tag is listed as its EPC and then its TID; the mask patterns below agree with the
        /// leading digits of these EPCs.
        /// </summary>
        const string Tag1 = "30001111222233334444AAAABBBB TID:E2001111222233334444";
        const string Tag2 = "30005555666677778888CCCCDDDD TID:E2005555666677778888";
        const string Stopped = "Reply : Multi Read Stop";

        static Form1 Open()
        {
            return Ui.Open<Form1>("uhf");
        }

        static List<string> Lines(Form1 form)
        {
            return Ui.Field<ListBox>(form, "listBox1").Items.Cast<string>().ToList();
        }

        /// <summary>Runs an inventory in the given mode for a few rounds, stops it and returns
        /// the distinct lines listed.</summary>
        static List<string> Inventory(Form1 form, string radio, string pattern1 = "", string pattern2 = "")
        {
            Ui.Field<RadioButton>(form, radio).Checked = true;
            Ui.Field<TextBox>(form, "tbxPattern1").Text = pattern1;
            Ui.Field<TextBox>(form, "tbxPattern2").Text = pattern2;
            Ui.Answering(() => Ui.Field<Button>(form, "btnInventory").PerformClick());
            // Four or more lines means a tag has been seen more than once. The cap keeps filtered
            // runs, which may list one tag or none, from waiting the full default five seconds.
            // The result is not checked.
            Ui.WaitFor(() => Lines(form).Count >= 4, 500);
            Ui.Field<Button>(form, "btnStop").PerformClick();
            return Lines(form).Distinct().ToList();
        }

        [Fact]
        public void InventoryWithoutMaskListsEveryTag()
        {
            Form1 form = Open();
            Assert.Equal(new[] { Tag1, Tag2, Stopped }, Inventory(form, "radioNone"));
            form.Close();
            Assert.Null(Form1.rfid);
        }

        [Fact]
        public void InventoryWithAMaskListsOnlyTheMatchingTag()
        {
            Form1 form = Open();
            // 30005555 begins only Tag2's EPC, while 3000FFFF begins neither, which leaves just
            // the stop reply.
            Assert.Equal(new[] { Tag2, Stopped }, Inventory(form, "radioMask", "30005555"));
            Assert.Equal(new[] { Stopped }, Inventory(form, "radioMask", "3000FFFF"));
            form.Close();
        }

        [Fact]
        public void InventoryWithAnExtendedMaskListsTheMatchingTag()
        {
            Form1 form = Open();
            Assert.Equal(new[] { Tag2, Stopped }, Inventory(form, "radioMaskEx", "3000555566"));
            form.Close();
        }

        [Fact]
        public void InventoryWithTwoSelectMasksListsTheTagMatchingBoth()
        {
            Form1 form = Open();
            Ui.Field<ComboBox>(form, "cbxSession").SelectedIndex = 2;
            Ui.Field<ComboBox>(form, "cbxTarget").SelectedIndex = 1;
            // 3000 matches both EPCs and 30001111 matches only Tag1's, so only Tag1 passes both
            // masks.
            Assert.Equal(new[] { Tag1, Stopped }, Inventory(form, "radioSelMask", "3000", "30001111"));
            // Combo indexes 2 and 1 set the reader's session and inventoried target, which are
            // read back from the static reader after the run.
            Assert.Equal(SESSION_TYPE.SESSION_TYPE_2, Form1.rfid.Session);
            Assert.Equal(INVENTORIED_STATE.INVENTORIED_STATE_B, Form1.rfid.InventoryTarget);
            form.Close();
        }

        [Fact]
        public void APatternThatIsNotHexBytesIsRejected()
        {
            Form1 form = Open();
            Assert.Equal(new[] { "invalid masking pattern" }, Inventory(form, "radioMaskEx", "30G0"));
            // Three digits are not whole bytes, so the second pattern is refused even though the
            // first one is valid.
            Assert.Equal(new[] { "invalid masking pattern" }, Inventory(form, "radioSelMask", "3000", "300"));
            // A blank inside a pair is no hex digit either.
            Assert.Equal(new[] { "invalid masking pattern" }, Inventory(form, "radioMaskEx", "300 3036"));
            form.Close();
        }

        [Fact]
        public void ASelectMaskReadThatFailsIsReported()
        {
            Form1 form = Open();
            // An inventory started and left running, followed by a select-mask inventory on top of
            // it, makes the select-mask read list a ReadEpcEx failure.
            Ui.Field<Button>(form, "btnInventory").PerformClick();
            Ui.Field<RadioButton>(form, "radioSelMask").Checked = true;
            Ui.Answering(() => Ui.Field<Button>(form, "btnInventory").PerformClick());
            List<string> lines = Lines(form);
            Ui.Field<Button>(form, "btnStop").PerformClick();
            form.Close();
            // The assert runs after the form is closed, so a failure still leaves no form open.
            Assert.StartsWith("ReadEpcEx : ", lines[0]);
        }
    }
}
