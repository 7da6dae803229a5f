/*
 * Checks the FingerPrint demo form against the scripted "fingerprint" reader data through its
 * status label, its ID count box and its buttons. Open starts the form on that data, where the
 * reader reports firmware 2B and two stored IDs, ID 3 among them. Registration, authentication and
 * a cancelled read finish later, so those tests poll the status label with Ui.WaitFor. Erase and
 * erase-all update the label and the count before the click returns. Closing the form is checked
 * to release the reader object.
 */
extern alias p012;

using System;
using System.Windows.Forms;
using Xunit;
using Form1 = p012::FingerPrint.Form1;

namespace DemoTests
{
    public class FingerPrintTests
    {
        static Form1 Open()
        {
            return Ui.Open<Form1>("fingerprint");
        }

        static string Status(Form1 form) { return Ui.Field<Label>(form, "labelStatus").Text; }
        static string Count(Form1 form) { return Ui.Field<TextBox>(form, "textBoxIdCount").Text; }
        static void Click(Form1 form, string button) { Ui.Field<Button>(form, button).PerformClick(); }

        [Fact]
        public void NoReaderSaysSo()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            // The box comes from the constructor, so the form is built inside Ui.Answering.
            Assert.Equal(new[] { "FingerPrint is not found!" }, Ui.Answering(() => form = new Form1()));
            Assert.Null(form.fingerPrint);
            form.Close();
        }

        [Fact]
        public void StartShowsFirmwareVersionAndIdCount()
        {
            Form1 form = Open();
            Assert.Equal("2B", Ui.Field<TextBox>(form, "textBoxVersion").Text);
            // The data set starts with two stored IDs.
            Assert.Equal("2", Count(form));
            form.Close();
            Assert.Null(form.fingerPrint);
        }

        [Fact]
        public void RegisteredFingerIsFoundByAuthentication()
        {
            Form1 form = Open();
            // Index 5 picks ID 5, as the success text below shows, so list index and ID number
            // match.
            Ui.Field<ComboBox>(form, "comboBoxID").SelectedIndex = 5;
            Click(form, "buttonRegist");
            // The status reads Wait... as soon as the click returns, before the reader has
            // answered.
            Assert.Equal("Wait...", Status(form));
            Assert.True(Ui.WaitFor(() => Status(form) == "Registration Success ID = 5"));
            // The new ID raises the stored count from 2 to 3.
            Assert.Equal("3", Count(form));
            Click(form, "buttonAuth");
            Assert.True(Ui.WaitFor(() => Status(form) == "Authentication Success ID = 5"));
            form.Close();
        }

        [Fact]
        public void UnknownFingerFailsAuthentication()
        {
            Form1 form = Open();
            Click(form, "buttonAuth");
            Assert.True(Ui.WaitFor(() => Status(form) == "Authentication Failed"));
            form.Close();
        }

        [Fact]
        public void EraseRemovesOneIdAndFailsOnAnEmptyOne()
        {
            Form1 form = Open();
            Ui.Field<ComboBox>(form, "comboBoxID").SelectedIndex = 3;
            Click(form, "buttonErase");
            // Erasing ID 3 lowers the count from 2 to 1; a second erase of the same ID fails and
            // leaves the count at 1.
            Assert.Equal(new[] { "Erase ID = 3 Success", "1" }, new[] { Status(form), Count(form) });
            Click(form, "buttonErase");
            Assert.Equal(new[] { "Erase ID = 3 Failed", "1" }, new[] { Status(form), Count(form) });
            form.Close();
        }

        [Fact]
        public void TheIdListRefusesTypedTextAndEraseTakesThePickedId()
        {
            Form1 form = Open();
            ComboBox ids = Ui.Field<ComboBox>(form, "comboBoxID");
            ids.SelectedIndex = 3;
            // Typed keys reach the list as WM_CHAR messages.
            foreach (char c in "abc")
                Ui.Call(ids, "WndProc", Message.Create(ids.Handle, 0x0102, (IntPtr)c, IntPtr.Zero));
            // WndProc is called directly, so each character goes through the combo's own handling;
            // its text stays 3, the picked ID.
            Assert.Equal("3", ids.Text);
            Click(form, "buttonErase");
            Assert.Equal(new[] { "Erase ID = 3 Success", "1" }, new[] { Status(form), Count(form) });
            form.Close();
        }

        [Fact]
        public void EraseAllEmptiesTheReader()
        {
            Form1 form = Open();
            Click(form, "buttonEraseAll");
            // Erase-all reports success and brings the count to 0 at once.
            Assert.Equal(new[] { "Erase All ID Success", "0" }, new[] { Status(form), Count(form) });
            form.Close();
        }

        [Fact]
        public void CancelStopsAPendingRead()
        {
            Form1 form = Open();
            Click(form, "buttonRegist");
            Click(form, "buttonCancel");
            // Cancel clears the status right away.
            Assert.Equal("", Status(form));
            // WaitFor gives false only if the status stays empty for the whole 1000 ms, so no late
            // result of the cancelled read appears.
            Assert.False(Ui.WaitFor(() => Status(form) != "", 1000));
            // The cancelled registration stored nothing.
            Assert.Equal("2", Count(form));
            form.Close();
        }
    }
}
