/*
 * Drives the smart card demo form against the "smartcard" data. Each test opens a fresh form whose
 * constructor opens no box, then clicks buttons while collecting the text of any box they open. It
 * then compares what the data, status and error text boxes show. Slot, voltage and mode come from
 * combo boxes, and a trace log records the arguments that power-on passes. Reader errors show in a
 * box that holds only the result name, and the status and error fields still fill in.
 */
extern alias p005;

using System.Collections.Generic;
using System.Windows.Forms;
using NSmartCardApi;
using Xunit;
using FrmSmartCard = p005::SmartCard_Demo.FrmSmartCard;

namespace DemoTests
{
    public class SmartCardDemoTests
    {
        static FrmSmartCard Open()
        {
            Ui.UseData("smartcard");
            FrmSmartCard form = null;
            Assert.Empty(Ui.Answering(() => form = new FrmSmartCard()));
            form.Show();
            return form;
        }

        static List<string> Click(Form form, params string[] buttons)
        {
            // All buttons are clicked within one Answering call, so the boxes from every click
            // come back together, in click order.
            return Ui.Answering(() => { foreach (string b in buttons) Ui.Field<Button>(form, b).PerformClick(); });
        }

        /// <summary>Data, ICC status and command error, as the form shows them.</summary>
        static string[] Shown(Form form)
        {
            return new[] { Ui.Field<TextBox>(form, "txtData").Text, Ui.Field<TextBox>(form, "textBox2").Text, Ui.Field<TextBox>(form, "textBox3").Text };
        }

        [Fact]
        public void StartsOnSlot0At3VoltsInIsoMode()
        {
            FrmSmartCard form = Open();
            Assert.Equal(new[] { "Slot 0", "VOLT_3_0", "ISO_MODE" },
                new[] { Ui.Field<ComboBox>(form, "cmbSlot").Text, Ui.Field<ComboBox>(form, "cmbVolt").Text, Ui.Field<ComboBox>(form, "cmbMode").Text });
            form.Close();
        }

        [Fact]
        public void SlotStatusShowsTheCardUnpowered()
        {
            FrmSmartCard form = Open();
            Click(form, "btnSlotStatus");
            Assert.Equal(new[] { "", "ICC_INACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void PowerOnUsesTheChosenVoltageAndModeAndShowsTheAtr()
        {
            FrmSmartCard form = Open();
            // Index 1 of the voltage list and index 0 of the mode list give VOLT_1_8 and EMV_MODE
            // in the traced call for slot 0.
            Ui.Field<ComboBox>(form, "cmbVolt").SelectedIndex = 1;
            Ui.Field<ComboBox>(form, "cmbMode").SelectedIndex = 0;
            using (TraceLog log = new TraceLog())
            {
                Click(form, "btnPowerOn");
                Assert.Equal(new[] { "PowerOn 0 VOLT_1_8 EMV_MODE" }, log.Lines);
            }
            Assert.Equal(new[] { "ATR : 3B 02 45 4D ", "ICC_ACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void PowerOffLeavesTheCardUnpowered()
        {
            FrmSmartCard form = Open();
            using (TraceLog log = new TraceLog())
            {
                Click(form, "btnPowerOn", "btnPowerOff");
                Assert.Contains("PowerOff 0", log.Lines);
            }
            Assert.Equal(new[] { "", "ICC_INACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void SetParamThenGetParamShowsT1AndFiDi18()
        {
            FrmSmartCard form = Open();
            Click(form, "btnSetParam", "btnGetParam");
            // This form's SetParam picks protocol T1 with FiDi 18, and since the card is not
            // powered the status stays ICC_INACTIVE.
            Assert.Equal(new[] { "Protocol=TX_T1, FiDi=18", "ICC_INACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void DefaultBringsBackT0AndFiDi11()
        {
            FrmSmartCard form = Open();
            Click(form, "btnSetParam", "btnDefault", "btnGetParam");
            Assert.Equal("Protocol=CARD_PROTOCOL_T0, FiDi=11", Shown(form)[0]);
            form.Close();
        }

        [Fact]
        public void TxBlockSendsSelectPseAndShowsTheAnswer()
        {
            FrmSmartCard form = Open();
            Click(form, "btnPowerOn", "btnTxBlock");
            Assert.Equal(new[] { "RxData : 6F 10 84 0E 31 50 41 59 2E 53 59 53 2E 44 44 46 30 31 90 00 ", "ICC_ACTIVE", "NONE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void FwVersionShowsLibraryAndFirmware()
        {
            FrmSmartCard form = Open();
            Click(form, "btnFwVersion");
            Assert.Equal("Library(2.1) Firmware(1.4)", Shown(form)[0]);
            form.Close();
        }

        [Fact]
        public void CloseEndsTheReaderSession()
        {
            FrmSmartCard form = Open();
            form.Close();
            STATUS_CODE state = 0;
            ERROR_CODE error = 0;
            // The reader field is still there after the close, but a status query through it now
            // fails with SCARD_E_OTHERS.
            Assert.Equal(SCARD_RESULT.SCARD_E_OTHERS, Ui.Field<SmartCardApi>(form, "sc").GetSlotStatus(0, ref state, ref error));
        }

        [Fact]
        public void EmptySlotShowsNoCardAndPowerOnFindsItMute()
        {
            FrmSmartCard form = Open();
            // Slot 1 holds no card, so power-on reports ICC_MUTE and the status reads NO_ICC.
            Ui.Field<ComboBox>(form, "cmbSlot").SelectedIndex = 1;
            Click(form, "btnPowerOn");
            Assert.Equal(new[] { "", "NO_ICC", "ICC_MUTE" }, Shown(form));
            form.Close();
        }

        [Fact]
        public void ReaderAndCardErrorsShowStatusAndError()
        {
            FrmSmartCard form = Open();
            // Without a power-on first, the block send finds the card mute.
            Click(form, "btnTxBlock");
            Assert.Equal(new[] { "", "ICC_INACTIVE", "ICC_MUTE" }, Shown(form));
            // The reader refuses slot index 4: a box shows the bare result, then the fields read
            // NO_ICC and BAD_SLOT.
            Ui.Field<ComboBox>(form, "cmbSlot").SelectedIndex = 4;
            Assert.Equal(new[] { "SCARD_E_OTHERS" }, Click(form, "btnSlotStatus"));
            Assert.Equal(new[] { "", "NO_ICC", "BAD_SLOT" }, Shown(form));
            Assert.Equal(new[] { "SCARD_E_OTHERS" }, Click(form, "btnFwVersion"));
            form.Close();
        }
    }
}
