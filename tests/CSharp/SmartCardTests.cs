/*
 * Drives the smart card example form against the "smartcard" data. It checks the title, the combo
 * defaults and the arguments traced by power-on. It also checks the data, status and error fields
 * after each button, with boxes collected by Answering and compared by text. Unlike the demo form,
 * its SetParam keeps protocol T0 and its error boxes name the failing call. A failed call also
 * empties the fields, and closing releases both the reader and the system service references. With
 * no smart card module, or no reader, the constructor says so in one box and the buttons then do
 * nothing.
 */
extern alias p026;

using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;
using Form1 = p026::SmartCard.Form1;

namespace DemoTests
{
    public class SmartCardTests
    {
        static Form1 Open()
        {
            Ui.UseData("smartcard");
            Form1 form = null;
            Assert.Empty(Ui.Answering(() => form = new Form1()));
            form.Show();
            return form;
        }

        static List<string> Click(Form form, params string[] buttons)
        {
            return Ui.Answering(() => { foreach (string b in buttons) Ui.Field<Button>(form, b).PerformClick(); });
        }

        /// <summary>Data, ICC status and command error, as the form shows them.</summary>
        static string[] Shown(Form form)
        {
            return new[] { Ui.Field<TextBox>(form, "txtData").Text, Ui.Field<TextBox>(form, "tbxStatus").Text, Ui.Field<TextBox>(form, "tbxError").Text };
        }

        [Fact]
        public void StartsOnSlot0At3VoltsInIsoMode()
        {
            Form1 form = Open();
            Assert.Equal(new[] { "SmartCard Example", "Slot 0", "VOLT_3_0", "ISO_MODE" },
                new[] { form.Text, Ui.Field<ComboBox>(form, "cmbSlot").Text, Ui.Field<ComboBox>(form, "cmbVolt").Text, Ui.Field<ComboBox>(form, "cmbMode").Text });
            form.Close();
        }

        [Fact]
        public void NoReaderModuleOrNoSlotSaysSoAndButtonsDoNothing()
        {
            // Each case pairs a data folder with the one box the constructor opens: no module at
            // all, or a module whose protocol init fails.
            foreach (string[] c in new[] { new[] { "nothing", "SmartCard is not found!" }, new[] { "smartcard-noreader", "ProtocolInit : SCARD_E_OTHERS" } })
            {
                Ui.UseData(c[0]);
                Form1 form = null;
                Assert.Equal(new[] { c[1] }, Ui.Answering(() => form = new Form1()));
                form.Show();
                // No button opens a box and the fields keep their starting text, so the buttons
                // reach no reader at all.
                Assert.Empty(Click(form, "btnSlotStatus", "btnFwVersion"));
                Assert.Equal(new[] { "textBox1", "", "" }, Shown(form));
                form.Close();
            }
        }

        [Fact]
        public void SlotStatusShowsTheCardUnpowered()
        {
            Form1 form = Open();
            Click(form, "btnSlotStatus");
            Assert.Equal(new[] { "", "ICC_INACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void PowerOnUsesTheChosenVoltageAndModeAndShowsTheAtr()
        {
            Form1 form = Open();
            // Index 3 of the voltage list gives VOLT_5_0 here.
            Ui.Field<ComboBox>(form, "cmbVolt").SelectedIndex = 3;
            Ui.Field<ComboBox>(form, "cmbMode").SelectedIndex = 0;
            using (TraceLog log = new TraceLog())
            {
                Click(form, "btnPowerOn");
                Assert.Equal(new[] { "PowerOn 0 VOLT_5_0 EMV_MODE" }, log.Lines);
            }
            Assert.Equal(new[] { "ATR : 3B 02 45 4D ", "ICC_ACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void PowerOffLeavesTheCardUnpowered()
        {
            Form1 form = Open();
            using (TraceLog log = new TraceLog())
            {
                Click(form, "btnPowerOn", "btnPowerOff");
                Assert.Contains("PowerOff 0", log.Lines);
            }
            Assert.Equal(new[] { "", "ICC_INACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void SetParamThenGetParamShowsT0AndFiDi18()
        {
            Form1 form = Open();
            Click(form, "btnSetParam", "btnGetParam");
            // Here SetParam keeps protocol T0, and only FiDi changes, to 18.
            Assert.Equal(new[] { "Protocol=CARD_PROTOCOL_T0, FiDi=18", "ICC_INACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void DefaultBringsBackFiDi11()
        {
            Form1 form = Open();
            // Default brings FiDi back to 11, and the protocol stays T0 throughout.
            Click(form, "btnSetParam", "btnDefault", "btnGetParam");
            Assert.Equal("Protocol=CARD_PROTOCOL_T0, FiDi=11", Shown(form)[0]);
            form.Close();
        }

        [Fact]
        public void TxBlockSendsSelectPseAndShowsTheAnswer()
        {
            Form1 form = Open();
            Click(form, "btnPowerOn", "btnTxBlock");
            Assert.Equal(new[] { "RxData : 6F 10 84 0E 31 50 41 59 2E 53 59 53 2E 44 44 46 30 31 90 00 ", "ICC_ACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void FwVersionShowsLibraryAndFirmware()
        {
            Form1 form = Open();
            Click(form, "btnFwVersion");
            Assert.Equal("Library(2.1) Firmware(1.4)", Shown(form)[0]);
            form.Close();
        }

        [Fact]
        public void CloseReleasesTheReader()
        {
            Form1 form = Open();
            form.Close();
            // Closing sets the reader field and the system service reference to null.
            Assert.Null(Ui.Field<object>(form, "smartCard"));
            Assert.Null(form.sysService);
        }

        [Fact]
        public void EmptySlotShowsNoCardAndPowerOnFindsItMute()
        {
            Form1 form = Open();
            // Slot 1 holds no card, so power-on finds it mute and the status reads NO_ICC.
            Ui.Field<ComboBox>(form, "cmbSlot").SelectedIndex = 1;
            Click(form, "btnPowerOn");
            Assert.Equal(new[] { "", "NO_ICC", "ICC_MUTE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void ReaderAndCardErrorsShowStatusAndError()
        {
            Form1 form = Open();
            Click(form, "btnTxBlock");
            Assert.Equal(new[] { "", "ICC_INACTIVE", "ICC_MUTE" }, Shown(form));
            Ui.Field<ComboBox>(form, "cmbSlot").SelectedIndex = 4;
            // The box names the failing call, and the fields are emptied instead of showing NO_ICC
            // and BAD_SLOT.
            Assert.Equal(new[] { "GetSlotStatus : SCARD_E_OTHERS" }, Click(form, "btnSlotStatus"));
            Assert.Equal(new[] { "", "", "" }, Shown(form));
            Assert.Equal(new[] { "GetFWVersion : SCARD_E_OTHERS" }, Click(form, "btnFwVersion"));
            form.Close();
        }
    }
}
