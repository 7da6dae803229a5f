using System;
using System.Collections;
using System.Windows.Forms;
using NRfidApi;
using _Native;
using System.Drawing;
using System.ComponentModel;
using System.Diagnostics;

namespace RFID_EPCLengthControl
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Units for EPC lengths: the combo box and PC word work in 16-bit words, shown to the user
        /// as bits.
        /// </summary>
        const int BITS_PER_BYTE = 8;
        const int BYTES_PER_WORD = 2;
        /// <summary>
        /// Target text and mask pattern are cut to this many hex characters.
        /// </summary>
        const int MAX_MASK_LENGTH = 64;
        const int OPERATING_SECONDS = 2;
        public const string title = "EPC length control Example";

        /// <summary>
        /// Left null when power-on fails, so handlers check it before touching the reader.
        /// </summary>
        public RfidApi rfid = null;
        public RFID_RESULT result = RFID_RESULT.RFID_ERROR_TIMEOUT;
        public ArrayList Tags = null;
        /// <summary>
        /// Hex text of the PC word of the chosen tag, set by list selection or Read; Write builds
        /// the new PC from it.
        /// </summary>
        public string oldPC = string.Empty;

        public Form1()
        {
            InitializeComponent();
            this.Text = title;
            this.MinimizeBox = false;
            this.MaximizeBox = false;
            if (Utils.IsWinCE)
            {
                this.Menu = null;
                this.panel1.Location = new System.Drawing.Point(0, 0);
            }
            // Thirty-two choices, 0 to 31 words, shown in bits: 0, 16, ... 496, since the PC
            // length field holds five bits.
            for (int i = 0; i < ((1 << 5)); i++)
            {
                cbxLength.Items.Add(Convert.ToString(i * BITS_PER_BYTE * BYTES_PER_WORD));
            }
            cbxLength.SelectedIndex = 0;

            Tags = new ArrayList();
            rfid = new NRfidApi.RfidApi();
            result = rfid.PowerOn();
            if (result != RFID_RESULT.RFID_ERROR_SUCCESS)
            {
                MessageBox.Show("PowerOn : " + result.ToString());
                // Returning here leaves no callback set.
                return;
            }

            result = rfid.Open();
            if (result != RFID_RESULT.RFID_ERROR_SUCCESS)
            {
                // Power is dropped again so a failed open does not leave the module on.
                rfid.PowerOff();
                MessageBox.Show("Open : " + result.ToString());
                return;
            }

            rfid.SetCallback(new RfidCallbackProc(this.rfidCallbackProc));
        }

        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (rfid != null)
            {
                rfid.Close();
                rfid.PowerOff();
                rfid = null;
            }
        }
        /// <summary>
        /// Called by the reader for each tag and for status events; tag text is kept once in Tags
        /// and its row count is raised on repeats.
        /// </summary>
        public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
        {
            // for Check the received data
            string dest = new string(new char[1024]);
            string data = String.Empty;
            rfid.GetResult(dest, cbData.CallbackType, cbData.wParam, cbData.lParam);
            // The result is a zero-terminated buffer; only the text before the first zero is kept.
            data = dest.Substring(0, dest.IndexOf('\0'));

            if (cbData.CallbackType == RFID_CALLBACK_TYPE.RFID_CALLBACK_TYPE_TAG)
            {
                if (Tags.Contains(data))
                {
                    foreach (ListViewItem item in listView1.Items)
                    {
                        if (item.SubItems[0].Text.Equals(data))
                        {
                            // The Count column holds the read count, starting at "1".
                            item.SubItems[1].Text = Convert.ToString(Convert.ToInt32(item.SubItems[1].Text) + 1);
                            break;
                        }
                    }//foreach (ListViewItem item in listView1.Items)
                }
                else
                {
                    ListViewItem item = new ListViewItem(data);
                    item.SubItems.Add("1");                    

                    listView1.Items.Add(item);
                    Tags.Add(data);                    
                }
            }
            else
            {
                // A stop event puts the button back so the next press starts a new inventory.
                if (data.Equals("Multi Read Stop"))
                    btnInventory.Text = "Inventory";
            }
        }

        /// <summary>
        /// Returns the EPC length in bits from a four-hex-digit PC word, or -1 if the text is not
        /// four characters or the first byte is not hex. The top five bits of the first byte are
        /// the length in words: "3000" gives 0x30 &gt;&gt; 3 = 6 words, 96 bits.
        /// </summary>
        public int GetEpcLength(string PC)
        {
            byte byte1 = 0;
            byte byte2 = 0;
            int nRtn = 0;

            if (!(PC.Length == (BYTES_PER_WORD * 2))) return nRtn = -1;

            try
            {
                byte1 = Convert.ToByte(PC.Substring(0, 2), 16);
            }
            catch (System.Exception Ex)
            {
                MessageBox.Show(Ex.Message);
                return nRtn = -1;
            }

            byte2 = (byte)(byte1 >> 3);
            nRtn = byte2 * BYTES_PER_WORD * BITS_PER_BYTE;

            Debug.WriteLine(String.Format("nRtn : {0}bits ", nRtn));

            return nRtn;
        }

        /// <summary>
        /// Builds a new PC word with the length field set to Length bits (rounded down to whole
        /// words) while the low three bits of the first byte and all of the second byte are kept.
        /// Example: old "3000", 128 bits gives 8 words, 8 &lt;&lt; 3 = 0x40, new PC "4000".
        /// </summary>
        public bool SetEpcLength(string OldPC, int Length, ref string NewPC)
        {
            byte byte1 = 0;
            byte byte2 = 0;
            byte byte3 = 0;

            byte PC0_BIT0 = 0x04; //4
            byte PC0_BIT1 = 0x02; //2
            byte PC0_BIT2 = 0x01; //1

            int LuiBit0 = 0;
            int LuiBit1 = 0;
            int LuiBit2 = 0;

            int MuiLowWordCount = 0;

            if (!(OldPC.Length == (BYTES_PER_WORD * 2))) return false;
            // 496 bits is 31 words, the largest value five bits can hold, so the shifted count
            // still fits in one byte.
            if (Length < 0 || Length > (31 * BITS_PER_BYTE * BYTES_PER_WORD)) return false;

            try
            {
                byte1 = Convert.ToByte(OldPC.Substring(0, 2), 16);
                byte2 = Convert.ToByte(OldPC.Substring(2, 2), 16);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return false;
            }

            // These three bits lie below the length field and are carried over unchanged.
            if ((byte1 & PC0_BIT0) == PC0_BIT0)
                LuiBit0 = PC0_BIT0;

            if ((byte1 & PC0_BIT1) == PC0_BIT1)
                LuiBit1 = PC0_BIT1;

            if ((byte1 & PC0_BIT2) == PC0_BIT2)
                LuiBit2 = PC0_BIT2;

            MuiLowWordCount = Length / BITS_PER_BYTE / BYTES_PER_WORD;

            byte3 = Convert.ToByte((MuiLowWordCount = MuiLowWordCount << 3) | LuiBit0 | LuiBit1 | LuiBit2);

            NewPC = String.Format("{0:X2}{1:X2}", byte3, byte2);
            return true;
        }

        private void listView1_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (listView1.SelectedIndices.Count > 0)
            {
                int index = listView1.SelectedIndices[0];
                ListViewItem lvItem = listView1.Items[index];
                string item = lvItem.Text;
                string targetEPC = string.Empty;

                // Rows of four characters or fewer hold only a PC word and give no EPC to target.
                if (item.Length <= 4)
                    return;

                // The first four hex characters are the PC word, the rest is the EPC.
                oldPC = item.Substring(0, 4);
                targetEPC = item.Substring(4, item.Length - 4);

                if (targetEPC.Length > MAX_MASK_LENGTH)
                    targetEPC = targetEPC.Substring(0, MAX_MASK_LENGTH);

                tbxTarget.Text = targetEPC;
            }
        }

        private void btnInventory_Click(object sender, EventArgs e)
        {
            if (rfid == null)
                return;

            // The button text itself marks whether an inventory is running.
            if (btnInventory.Text.Equals("Inventory"))
            {
                // Zero operating time lets the inventory run until Stop is pressed.
                rfid.OperationTime = 0;
                result = rfid.ReadEpc(false, RFID_READ_TYPE.RFID_READ_EPC_AND_USER, null);
                if (result == RFID_RESULT.RFID_ERROR_SUCCESS)
                    btnInventory.Text = "Stop";
                else
                    MessageBox.Show("ReadEpc : " + result.ToString());
            }
            else
            {
                result = rfid.Stop();
                if (result != RFID_RESULT.RFID_ERROR_SUCCESS)
                    MessageBox.Show("Stop : " + result.ToString());
            }
        }

        private void btnClear_Click(object sender, EventArgs e)
        {
            Tags.Clear();
            listView1.Items.Clear();
            tbxTarget.Text = String.Empty;
            tbxPassword.Text = String.Empty;
            cbxLength.SelectedIndex = 0;
        }

        public void EnableControl(bool enable)
        {
            Cursor.Current = (enable) ? Cursors.Default : Cursors.WaitCursor;
            btnClear.Enabled = enable;
            btnInventory.Enabled = enable;
            tbxTarget.Enabled = enable;
            tbxPassword.Enabled = enable;
            cbxLength.Enabled = enable;
            btnWrite.Enabled = enable;
            btnRead.Enabled = enable;
        }

        /// <summary>
        /// With a row selected, the length comes from that row's PC text and the reader is not
        /// used; with none, the PC word is read from a tag in the field.
        /// </summary>
        private void btnRead_Click(object sender, EventArgs e)
        {
            string epc = new string(new char[256 * 2]);
            string pc = String.Empty;
            string pwd = String.Empty;
            int nRead = 0;
            string itemPC = String.Empty;

            // Get item data in list view item
            if (listView1.SelectedIndices.Count > 0)
            {
                int index = listView1.SelectedIndices[0];
                ListViewItem lvItem = listView1.Items[index];
                string item = lvItem.Text;

                if (item.Length < (BYTES_PER_WORD * 2))
                {
                    _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                    MessageBox.Show("Invalid data : " + item);
                    return;
                }
                else
                {
                    itemPC = item.Substring(0, 4);
                    nRead = GetEpcLength(itemPC);
                    cbxLength.SelectedItem = nRead.ToString();
                    _Native.Utils.PlaySound("\\Windows\\Success.wav");
                }
                return;
            }

            // Get target data in read text box
            if (rfid == null)
                return;

            pc = null;
            if (!string.IsNullOrEmpty(tbxPassword.Text))
                pwd = tbxPassword.Text.Trim();

            if (rfid == null)
            {
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                MessageBox.Show("rfid is null");
                return;
            }

            EnableControl(false);

            rfid.OperationTime = OPERATING_SECONDS;
            // Reads one word at word offset 1 of the EPC bank, which is the PC word.
            result = rfid.ReadMemBank(true, MEM_BANK.MEM_EPC, 1, 1, false, pwd, epc);
            if (result != RFID_RESULT.RFID_ERROR_SUCCESS)
            {
                EnableControl(true);
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                MessageBox.Show("ReadMemBank : " + result.ToString());
                return;
            }

            rfid.OperationTime = 0;
            // The PC text is kept so a later Write builds on this tag's PC.
            pc = epc.Substring(0, epc.IndexOf('\0'));
            oldPC = pc;
            nRead = GetEpcLength(pc);

            rfid.GetAccessedEPC(epc);
            // The accessed EPC starts with the PC word, so its first four characters are skipped.
            tbxTarget.Text = epc.Substring(4, Math.Max(0, epc.IndexOf('\0') - 4));
            cbxLength.SelectedItem = nRead.ToString();

            EnableControl(true);
            _Native.Utils.PlaySound("\\Windows\\Success.wav");
        }

        private void btnWrite_Click(object sender, EventArgs e)
        {
            string buffer = new string(new char[256 * 2]);
            string target = string.Empty;
            string newPC = string.Empty;
            string pwd = string.Empty;
            RFIDMASKPARAMS param = new RFIDMASKPARAMS();
            int nWrite = 0;

            if (rfid == null)
            {
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                MessageBox.Show("rfid is null");
                return;
            }

            if (string.IsNullOrEmpty(tbxTarget.Text))
            {
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                MessageBox.Show("Specify the EPC to write EPC length");
                tbxTarget.Focus();
                tbxTarget.SelectAll();               
                return;
            }

            // The combo box holds bit counts in text, so this is the wanted length in bits.
            nWrite = Convert.ToInt32(cbxLength.SelectedItem.ToString());

            if (!SetEpcLength(oldPC, nWrite, ref newPC))
            {
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                MessageBox.Show("SetEpcLength failed!");
                return;
            }

            target = tbxTarget.Text.Trim();
            if (target.Length > MAX_MASK_LENGTH)
                target = target.Substring(0, MAX_MASK_LENGTH);

            // The mask starts at bit 8 of the EPC bank with the target EPC, so only the tag with
            // that EPC is written.
            param.nOffSet = 8;
            param.MemBank = MEM_BANK.MEM_EPC;
            param.MaskPattern = target;
            pwd = tbxPassword.Text.Trim();

            EnableControl(false);

            rfid.OperationTime = OPERATING_SECONDS;
            // Writes one word at word offset 1 of the EPC bank, which replaces the PC word.
            result = rfid.WriteMemBank(true, MEM_BANK.MEM_EPC, 1, newPC, false, pwd, ref param);
            if (result == RFID_RESULT.RFID_ERROR_SUCCESS)
            {
                EnableControl(true);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else if (result == RFID_RESULT.RFID_ERROR_WRONG_PASSWORD)
            {
                // Read access password in Tag
                result = rfid.ReadMemBank(true, MEM_BANK.MEM_RESERVED, 2, 2, false, null, ref param, buffer);
                if (result == RFID_RESULT.RFID_ERROR_SUCCESS)
                {
                    // Two words read give eight hex characters, the access password, which is
                    // shown and used for the retry.
                    pwd = buffer.Substring(0, ((BYTES_PER_WORD * 2) * 2));
                    tbxPassword.Text = pwd;

                    // Write EPC length
                    result = rfid.WriteMemBank(true, MEM_BANK.MEM_EPC, 1, newPC, false, pwd, ref param);

                    if (result == RFID_RESULT.RFID_ERROR_SUCCESS)
                    {
                        EnableControl(true);
                        _Native.Utils.PlaySound("\\Windows\\Success.wav");
                    }
                    else
                    {
                        EnableControl(true);
                        _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                        MessageBox.Show(result.ToString());
                    }
                }
                else
                {
                    EnableControl(true);
                    _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                    MessageBox.Show(result.ToString());
                }
            }
            else
            {
                EnableControl(true);
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                MessageBox.Show(result.ToString());
            }
        }
    }
}
