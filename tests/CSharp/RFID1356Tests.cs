/*
 * Tests the 13.56 MHz reader demo through its form. Each test builds a Form1 on the "rfid1356"
 * data set, clicks buttons, and checks the last line written to the tbxResponse log. Do is the
 * core helper: it clicks a button, then reads back the log line that click added. Several tests
 * rely on the order of clicks, for example loading a key before reading a block or locking a block
 * before writing it again. The ISO-15693 tests run their clicks inside a second dialog that
 * OnIso15693 opens and closes. One test calls the Rfid1356Api library directly, with no form.
 */
extern alias p022;

using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using Xunit;
using Form1 = p022::RFID_1356.Form1;
using HF_RESULT = NRfid1356Api.HF_RESULT;

namespace DemoTests
{
    public class RFID1356Tests : IDisposable
    {
        /// <summary>
        /// The log writes each call's result as the HF_RESULT member name, so expected lines are
        /// built from the same names, such as "Open: " + Ok.
        /// </summary>
        static readonly string Ok = HF_RESULT.HF_RESULT_SUCCESS.ToString(), Fail = HF_RESULT.HF_RESULT_FAILURE.ToString();

        /// <summary>
        /// xUnit creates a new instance of this class for each test, so every test has its own
        /// form, and Dispose closes it afterwards.
        /// </summary>
        Form1 form;

        public void Dispose()
        {
            if (form != null)
                form.Close();
        }

        /// <summary>
        /// The data set is chosen before Form1 is constructed, because the constructor looks for
        /// the reader. Pass false to test the buttons while the reader is still closed.
        /// </summary>
        void Open(bool openReader = true)
        {
            Ui.UseData("rfid1356");
            form = new Form1();
            form.Show();
            if (openReader)
                Do(form, "btnOpen");
        }

        static string[] Log(Form form)
        {
            // The log box is split on CRLF and empty pieces are dropped, so trailing line breaks
            // add no empty entries.
            return Ui.Field<TextBox>(form, "tbxResponse").Text.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>Clicks the button and returns the line it logged.</summary>
        static string Do(Form form, string button)
        {
            Ui.Field<Button>(form, button).PerformClick();
            string[] log = Log(form);
            // The last line is the one the click just wrote, since each click checked here appends
            // exactly one line.
            return log[log.Length - 1];
        }

        static void Type(Form form, string box, string text) { Ui.Field<Control>(form, box).Text = text; }

        static void LoadKey(Form1 form, string key)
        {
            Type(form, "tbxKeyData", key);
            // Loading the key is asserted here, so a later read failure points to the key type or
            // set and not to a failed load.
            Assert.Equal("MifareKeyLoad: " + Ok, Do(form, "btnKeyLoad"));
        }

        /// <summary>Opens the ISO-15693 screen from Form1, runs the jobs on it, closes it and
        /// returns its log.</summary>
        static string[] OnIso15693(Form1 form, Action<Form> jobs)
        {
            string[] log = null;
            // The handler gets the dialog the button opens. The log is copied inside the handler,
            // while the dialog is still up, because returning Cancel closes it.
            Ui.Answering(() => Ui.Field<Button>(form, "btnIso15693").PerformClick(), (dialog, text) =>
            {
                jobs(dialog);
                log = Log(dialog);
                return DialogResult.Cancel;
            });
            return log;
        }

        [Fact]
        public void NoHfModuleSaysSoAndLeavesTheButtonsIdle()
        {
            Ui.UseData("nothing");
            // Only one message is raised while the form is built, and the static reader handle
            // stays null.
            Assert.Equal(new[] { "RFID 13.56Mhz is not found!" }, Ui.Answering(() => form = new Form1()));
            Assert.Null(Form1.rfid);
            form.Show();
            // With no module the button reports the null handle, not "not opened.".
            Assert.Equal("rfid is NULL", Do(form, "btnUid"));
        }

        [Fact]
        public void ButtonsBeforeOpenSayNotOpened()
        {
            Open(false);
            Assert.Equal("not opened.", Do(form, "btnVer"));
            Assert.Equal("not opened.", Do(form, "btnClose"));
        }

        [Fact]
        public void OpenShowsTheCardTypeSettingAndCloseEndsIt()
        {
            Open();
            Assert.Equal("Open: " + Ok, Log(form)[0]);
            // Opening selects card type index 1. With index 1 the UID line carries no type. Index
            // 0 adds " S50", as the next test shows.
            Assert.Equal(1, Ui.Field<ComboBox>(form, "cbxCardType").SelectedIndex);
            Assert.Equal("already opened.", Do(form, "btnOpen"));
            Assert.Equal("Close: " + Ok, Do(form, "btnClose"));
            Assert.Equal("not opened.", Do(form, "btnUid"));
        }

        [Fact]
        public void FirmwareVersionIsShown()
        {
            Open();
            Assert.Equal("TEST FW 9.9", Do(form, "btnVer"));
        }

        [Fact]
        public void AntennaOff()
        {
            Open();
            Assert.Equal("AntennaOff: " + Ok, Do(form, "btnAntOff"));
        }

        [Fact]
        public void ReadUidAppendsTheCardTypeOnlyWhenOn()
        {
            Open();
            Assert.Equal("11223344", Do(form, "btnUid"));
            Ui.Field<ComboBox>(form, "cbxCardType").SelectedIndex = 0;
            Assert.Equal("11223344 S50", Do(form, "btnUid"));
        }

        [Fact]
        public void BlocksOpenOnlyWithTheLoadedKeyOfTheirTypeAndSet()
        {
            Open();
            // Before any key is loaded, the block read fails.
            Assert.Equal("MifareReadBlock: " + Fail, Do(form, "btnReadBlock"));
            LoadKey(form, "A0A1A2A3A4A5A6A7");
            // This is a MIFARE value block: 2C010000 is 300 in little-endian, D3FEFFFF is its
            // inverse, 300 is stored again, and 00FF00FF are the address bytes.
            Assert.Equal("2C010000D3FEFFFF2C01000000FF00FF", Do(form, "btnReadBlock"));
            Ui.Field<ComboBox>(form, "cbxKeySet").SelectedIndex = 1;
            // Key set 1 has no key loaded, so the read fails even though key A is loaded in set 0.
            Assert.Equal("MifareReadBlock: " + Fail, Do(form, "btnReadBlock"));
            Ui.Field<ComboBox>(form, "cbxKeyType").SelectedIndex = 1;
            Ui.Field<ComboBox>(form, "cbxKeySet").SelectedIndex = 0;
            // Key type B in set 0 needs its own key. Once it is loaded, the same block reads back.
            LoadKey(form, "B0B1B2B3B4B5B6B7");
            Assert.Equal("2C010000D3FEFFFF2C01000000FF00FF", Do(form, "btnReadBlock"));
        }

        [Fact]
        public void WriteBlockStoresWhatReadBlockGives()
        {
            Open();
            // Block index 5 is used for the write-read test.
            Ui.Field<ComboBox>(form, "cbxBlock").SelectedIndex = 5;
            LoadKey(form, "A0A1A2A3A4A5A6A7");
            Type(form, "tbxWriteData", "00112233445566778899AABBCCDDEEFF");
            Assert.Equal("MifareWriteBlock: " + Ok, Do(form, "btnWriteBlock"));
            Assert.Equal("00112233445566778899AABBCCDDEEFF", Do(form, "btnReadBlock"));
        }

        [Fact]
        public void IncrementAndDecrementChangeTheValueBlock()
        {
            Open();
            LoadKey(form, "A0A1A2A3A4A5A6A7");
            Assert.Equal("MifareIncrement: " + Ok, Do(form, "btnInc"));
            // The value rises from 300 to 400 (0x190 is 90010000, inverse 6FFEFFFF), so the
            // default increment is 100.
            Assert.Equal("90010000" + "6FFEFFFF" + "90010000" + "00FF00FF", Do(form, "btnReadBlock"));
            Type(form, "tbxIncDecValue", "150");
            Assert.Equal("MifareDecrement: " + Ok, Do(form, "btnDec"));
            // 400 - 150 = 250, which is 0xFA, giving FA000000.
            Assert.StartsWith("FA000000", Do(form, "btnReadBlock"));
            Type(form, "tbxIncDecValue", "ten");
            // A non-numeric amount is rejected with "invalid data", and the value stays at 250.
            Assert.Equal("invalid data", Do(form, "btnInc"));
            Assert.StartsWith("FA000000", Do(form, "btnReadBlock"));
        }

        [Fact]
        public void ApduGivesTheCardsReply()
        {
            Open();
            Type(form, "tbxWriteData", "00A4040000");
            // The reply ends in 9000, the ISO 7816 status word for success.
            Assert.Equal("6F009000", Do(form, "btnApdu"));
        }

        [Fact]
        public void LibraryApduAndUltralightCallsAnswerFromTheCards()
        {
            Ui.UseData("rfid1356");
            NRfid1356Api.Rfid1356Api rfid = new NRfid1356Api.Rfid1356Api();
            // The library writes its output into these StringBuilders instead of returning it.
            StringBuilder reply = new StringBuilder(64), pages = new StringBuilder(64);
            Assert.Equal(HF_RESULT.HF_RESULT_SUCCESS, rfid.Open());
            Assert.Equal(HF_RESULT.HF_RESULT_SUCCESS, rfid.Iso14443APDU("00A4040000", reply));
            Assert.Equal(HF_RESULT.HF_RESULT_SUCCESS, rfid.MifareUltraWriteBlock("04112233445566", "05", "CAFEBABE"));
            // Reading two pages from page 04 gives page 4 (01020304) followed by page 5, which was
            // just written with CAFEBABE.
            Assert.Equal(HF_RESULT.HF_RESULT_SUCCESS, rfid.MifareUltraReadBlock("04112233445566", "04", "02", pages));
            // A UID that is not the Ultralight card's UID fails. The final assert shows that pages
            // still holds the earlier two-page read.
            Assert.Equal(HF_RESULT.HF_RESULT_FAILURE, rfid.MifareUltraReadBlock("11223344", "04", "01", pages));
            rfid.Close();
            Assert.Equal("6F009000", reply.ToString());
            Assert.Equal("01020304CAFEBABE", pages.ToString());
        }

        [Fact]
        public void Iso15693ScreenReadsWritesAndLocksBlocks()
        {
            Open();
            string[] log = OnIso15693(form, dialog =>
            {
                Do(dialog, "btnUid");
                // Count index 1 reads two 4-byte blocks per click, so each read logs 8 bytes.
                Ui.Field<ComboBox>(dialog, "cbxCount").SelectedIndex = 1;
                Do(dialog, "btnReadBlock");
                Ui.Field<ComboBox>(dialog, "cbxBlock").SelectedIndex = 1;
                Type(dialog, "tbxWriteData", "CAFEBABE");
                Do(dialog, "btnWriteBlock");
                // After the lock, the next write to block 1 fails and the block keeps CAFEBABE.
                Do(dialog, "btnLockBlock");
                Type(dialog, "tbxWriteData", "00000000");
                Do(dialog, "btnWriteBlock");
                Do(dialog, "btnReadBlock");
                // A two-block read starting at index 3 is logged as a failure.
                Ui.Field<ComboBox>(dialog, "cbxBlock").SelectedIndex = 3;
                Do(dialog, "btnReadBlock");
            });
            // One line per click, in click order: the UID, block 0 and 1 before the write, write
            // ok, lock ok, write failed, blocks 1 and 2, and the failed read.
            Assert.Equal(new[] { "E0040100AABBCCDD", "0102030400000000", "Iso15693WriteBlock: " + Ok, "Iso15693LockBlock: " + Ok,
                "Iso15693WriteBlock: " + Fail, "CAFEBABE00000000", "Iso15693ReadBlock: " + Fail }, log);
        }

        [Fact]
        public void Iso15693ScreenWritesAndLocksAfiAndDsfid()
        {
            Open();
            string[] log = OnIso15693(form, dialog =>
            {
                // The card starts with AFI 07 and DSFID 05.
                Do(dialog, "btnReadAfi");
                Type(dialog, "tbxAfi", "A5");
                Type(dialog, "tbxDsfid", "3C");
                Do(dialog, "btnWriteAfi");
                Do(dialog, "btnWriteDsfid");
                Do(dialog, "btnLockAfi");
                Do(dialog, "btnLockDsfid");
                // Once both are locked, writing 00 fails and the final read still shows A5 and 3C.
                Type(dialog, "tbxAfi", "00");
                Type(dialog, "tbxDsfid", "00");
                Do(dialog, "btnWriteAfi");
                Do(dialog, "btnWriteDsfid");
                Do(dialog, "btnReadAfi");
            });
            Assert.Equal(new[] { "AFI: 07, DSFID: 05", "Iso15693WriteAfi: " + Ok, "Iso15693WriteDsfid: " + Ok,
                "Iso15693LockAfi: " + Ok, "Iso15693LockDsfid: " + Ok, "Iso15693WriteAfi: " + Fail,
                "Iso15693WriteDsfid: " + Fail, "AFI: A5, DSFID: 3C" }, log);
        }
    }
}
