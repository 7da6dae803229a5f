/*
 * Drives the Barcode demo form against named scanner data sets and checks what its controls and
 * trace log show. Each test opens the form on one data set, acts on private controls reached by
 * field name, waits for scan results to arrive in the list view, then closes the form. The closing
 * checks show that the form drops its scanner object. A TraceLog held open around an action
 * collects the calls the form makes on the scanner, so a test can assert their order and values.
 */
extern alias p001;

using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;
using Form1 = p001::Barcode.Form1;

namespace DemoTests
{
    public class BarcodeTests
    {
        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        static ListView List(Form1 form) { return Ui.Field<ListView>(form, "listView1"); }

        [Fact]
        public void NoScannerSaysSoAndOpensNothing()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            // The message box is raised from the constructor, so the form is built inside
            // Ui.Answering and assigned from the lambda.
            List<string> boxes = Ui.Answering(() => form = new Form1());
            Assert.Equal(new[] { "Barcode is not found!" }, boxes);
            // With no scanner found, the form keeps no scanner object.
            Assert.Null(form.barcode);
            form.Close();
        }

        [Fact]
        public void StartButtonScansARowAndClearEmptiesTheList()
        {
            Form1 form = Open("barcode");
            using (TraceLog log = new TraceLog())
            {
                Ui.Field<Button>(form, "btnStart").PerformClick();
                Assert.True(Ui.WaitFor(() => List(form).Items.Count == 1));
                ListViewItem row = List(form).Items[0];
                // Each row holds a running number starting at 1, the decoded data and the
                // symbology name.
                Assert.Equal(new[] { "1", "ABC", "CODE128" }, new[] { row.Text, row.SubItems[1].Text, row.SubItems[2].Text });
                Assert.True(Ui.WaitFor(() => log.Lines.Contains("SetVibratorEnable False")));
            }
            Ui.Field<Button>(form, "btnStop").PerformClick();
            Ui.Field<Button>(form, "btnClear").PerformClick();
            Assert.Empty(List(form).Items);
            form.Close();
            // Closing the form releases its scanner.
            Assert.False(form.barcode != null);
        }

        [Fact]
        public void ScanKeyWithRawCheckedShowsTheUtf8BytesInHex()
        {
            Form1 form = Open("barcode-utf8");
            Ui.Field<CheckBox>(form, "chkRaw").Checked = true;
            Ui.Field<CheckBox>(form, "chkVibrator").Checked = false;
            // The scan key is fed through the form's own key handlers, down then up, as a press
            // would arrive.
            Ui.Call(form, "OnKeyDown", new KeyEventArgs(Keys.F7));
            Ui.Call(form, "OnKeyUp", new KeyEventArgs(Keys.F7));
            Assert.True(Ui.WaitFor(() => List(form).Items.Count == 1));
            // Each of the seven bytes is written as two uppercase hex digits followed by a space,
            // so the text ends with a space.
            Assert.Equal("47 72 C3 BC C3 9F 65 ", List(form).Items[0].SubItems[1].Text);
            form.Close();
        }

        [Fact]
        public void LightCombosReachTheScannerOnlyWhenChanged()
        {
            Form1 form = Open("barcode");
            using (TraceLog log = new TraceLog())
            {
                Ui.Field<ComboBox>(form, "cbxLightMode").SelectedIndex = 1;
                Ui.Field<ComboBox>(form, "cbxLeaveLightOn").SelectedIndex = 1;
                // Only the two changed values are traced, in the order they were set, so unchanged
                // combos send nothing.
                Assert.Equal(new[] { "SetScanningLightsMode 1", "SetLeaveLightsOn True" }, log.Lines);
            }
            form.Close();
        }

        [Fact]
        public void NonTwoDScannerDisablesLightsAndRaw()
        {
            Form1 form = Open("barcode-1d");
            // A scanner that is not 2D leaves both the light mode combo and the raw option
            // disabled.
            Assert.False(Ui.Field<ComboBox>(form, "cbxLightMode").Enabled);
            Assert.False(Ui.Field<CheckBox>(form, "chkRaw").Enabled);
            form.Close();
        }
    }
}
