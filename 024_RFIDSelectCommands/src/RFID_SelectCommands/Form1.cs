/*
 * Runs a single-instance form that powers on and opens an RFID reader, then starts tag inventories
 * filtered by none, one or two hex EPC masks chosen by radio button. Main looks for an existing
 * window with this form's caption and brings it forward instead of opening a second one. The
 * constructor powers on, opens and registers rfidCallbackProc, then fills the pattern, session and
 * target controls; btnInventory_Click reads those controls to configure and start a read. Results
 * arrive through the callback into the list box, and Form1_Closing closes, powers off and clears
 * the shared static reader.
 */
using System;
using System.Windows.Forms;
using NRfidApi;

namespace RFID_SelectCommands
{
    static class Program
    {
        /// <summary>
        /// 해당 응용 프로그램의 주 진입점입니다.
        /// </summary>
        [MTAThread]
        static void Main()
        {
            // The running copy is matched by the window class in NETCF_WND_CLASS_NAME plus
            // Form1.title, which the constructor assigns to Text, so the caption is what
            // identifies it.
            IntPtr ptr = _Native.Utils.FindWindow(_Native.Utils.NETCF_WND_CLASS_NAME, Form1.title);
            if (ptr != IntPtr.Zero)
            {
                _Native.Utils.SetForegroundWindow(ptr);
            }
            else
            {
                Application.Run(new Form1());
            }
        }
    }

    public partial class Form1 : Form
    {
		/// <summary>
		/// Shared reader handle; it is set to null on closing, and the callback and button handlers
		/// check for null before using it.
		/// </summary>
		public static RfidApi rfid = null;
        /// <summary>
        /// Holds the latest reader call result; btnInventory_Click reports it whenever it is not
        /// success.
        /// </summary>
        public RFID_RESULT result = RFID_RESULT.RFID_RESULT_FAIL;
		public Form1()
        {
            InitializeComponent();

            Text = title;
            MinimizeBox = false;
            MaximizeBox = false;

            // On WinCE the menu bar is removed and the panel is moved to the top-left corner.
            if (_Native.Utils.IsWinCE == true)
            {
                Menu = null;
                panel1.Location = new System.Drawing.Point(0, 0);
            }
            rfid = new RfidApi();
			//power on
			result = rfid.PowerOn();
			// On PowerOn failure the constructor stops here, so no callback is set and the radio,
			// pattern, session and target controls stay unfilled.
			if( result != RFID_RESULT.RFID_RESULT_SUCCESS )
			{
				MessageBox.Show("PowerOn : " + result);
				return ;
			}
			//open
			result = rfid.Open();
			// If Open fails, the reader is powered off again before returning, undoing the PowerOn
			// above.
			if( result != RFID_RESULT.RFID_RESULT_SUCCESS )
			{
                rfid.PowerOff();
                MessageBox.Show("Open : " + result);
                return;
			}
            // Registering the callback here is what routes tag data and replies into
            // rfidCallbackProc and from there into listBox1.
            rfid.SetCallback(new RfidCallbackProc(rfidCallbackProc));

            // Checking radioNone fires radioNone_CheckedChanged, which disables both pattern
            // boxes.
            radioNone.Checked = true;

            //masking value
            tbxPattern1.Text = "30003036192C8035074000284A0A";
            // Both defaults are 28 hex characters, which btnInventory_Click turns into 14 bytes or
            // 112 mask bits.
            tbxPattern2.Text = "3400313233340000000000000500";

            //session
            cbxSession.Items.Add(NRfidApi.SESSION_TYPE.SESSION_TYPE_0.ToString());
            cbxSession.Items.Add(NRfidApi.SESSION_TYPE.SESSION_TYPE_1.ToString());
            cbxSession.Items.Add(NRfidApi.SESSION_TYPE.SESSION_TYPE_2.ToString());
            cbxSession.Items.Add(NRfidApi.SESSION_TYPE.SESSION_TYPE_3.ToString());
            // Item order must match the index switch in getSession.
            cbxSession.SelectedIndex = 0;
            //target
            cbxTarget.Items.Add(NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_A.ToString());
            cbxTarget.Items.Add(NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_B.ToString());
            cbxTarget.Items.Add(NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_AB_DUAL.ToString());
            // Target items are added in the same order that getTarget maps indexes 0 to 2.
            cbxTarget.SelectedIndex = 0;
		}

		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Close runs before PowerOff, reversing the open order; nulling the static field makes
			// later callbacks and clicks return early.
			if( rfid != null )
			{
                rfid.Close();
                rfid.PowerOff();
				rfid = null ;
			}
		}
        /// <summary>
        /// Maps the combo index to a session; -1 (no selection) or any other unexpected index falls
        /// back to SESSION_TYPE_0.
        /// </summary>
        public SESSION_TYPE getSession()
        {
            switch (cbxSession.SelectedIndex)
            {
                case 0:
                    return NRfidApi.SESSION_TYPE.SESSION_TYPE_0;
                case 1:
                    return NRfidApi.SESSION_TYPE.SESSION_TYPE_1;
                case 2:
                    return NRfidApi.SESSION_TYPE.SESSION_TYPE_2;
                case 3:
                    return NRfidApi.SESSION_TYPE.SESSION_TYPE_3;
                default:
                    return NRfidApi.SESSION_TYPE.SESSION_TYPE_0;
            }
        }
        /// <summary>
        /// Same mapping for the target combo; an unexpected index falls back to
        /// INVENTORIED_STATE_A.
        /// </summary>
        public INVENTORIED_STATE getTarget()
        {
            switch (cbxTarget.SelectedIndex)
            {
                case 0:
                    return NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_A;
                case 1:
                    return NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_B;
                case 2:
                    return NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_AB_DUAL;
                default:
                    return NRfidApi.INVENTORIED_STATE.INVENTORIED_STATE_A;
            }
        }


        /// <summary>
        /// Selecting the new last item scrolls the list so the latest line stays visible.
        /// </summary>
        public void AddString(string str)
        {
            listBox1.Items.Add(str);
            listBox1.SelectedIndex = listBox1.Items.Count - 1;
        }
        public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
        {
            // GetResult receives a 1024-character string of nulls, and the text before the first
            // null is taken as the result.
            string str = new string('\0',1024);
            string ResultStr = string.Empty;

            if (rfid == null) return;
            rfid.GetResult(str, cbData.CallbackType, cbData.wParam, cbData.lParam);
            ResultStr = str.Substring(0, str.IndexOf('\0'));

            // Data callbacks carry inventoried tags and are always listed; other callbacks are
            // shown as "Reply : ..." unless the text is exactly "Success" or "OK".
            if (cbData.CallbackType == RFID_CALLBACK_TYPE.RFID_CALLBACK_TYPE_DATA)
            {
                //Add inventoried tags.
                AddString(ResultStr);
            }
            else
            {
                if (!(ResultStr.Equals("Success") || ResultStr.Equals("OK")))
                    AddString("Reply : " + ResultStr);
            }
        }
        /// <summary>
        /// True only for a non-empty, even-length string whose every two-character pair parses as a
        /// hex byte, e.g. "3A0F" is true and "3A0", "3G" or "3 " is false.
        /// </summary>
        public static bool IsHexString(string str)
        {
            bool success = false;
            if (string.IsNullOrEmpty(str)) return false;
            if (str.Length % 2 != 0) return false;

            int ncnt = str.Length / 2;
            int hstart = 0;
            string hstr = string.Empty;

            for (int i = 0; i < ncnt; i++)
            {
                try
                {
                    hstr = str.Substring(hstart, 2);
                    // A pair that is not hex throws, and the catch turns that into false and stops
                    // the loop.
                    byte result = byte.Parse(hstr, System.Globalization.NumberStyles.AllowHexSpecifier);
                    hstart += 2;
                    success = true;
                }
                catch (Exception exception)
                {
                    System.Diagnostics.Debug.WriteLine(exception.Message);
                    success = false;
                    break;
                }
            }

            return success;
        }

        /// <summary>
        /// Reads the pattern boxes, session and target, then starts one read according to the
        /// checked radio; an invalid pattern aborts before any reader call with a fail sound and a
        /// list message.
        /// </summary>
        private void btnInventory_Click(object sender, EventArgs e)
        {
            RFIDMASKPARAMS MaskParams;
            RFIDMASKPARAMS_EX MaskParamsEx;
            RFIDSELMASKPARAMS_EX[] SelMaskParams;

            string errName = string.Empty;

            string pat1 = tbxPattern1.Text.Trim();
            string pat2 = tbxPattern2.Text.Trim();

            // Trimmed patterns are cut to 64 characters, at most 32 bytes, so they fit the 32-byte
            // MaskPattern arrays built below.
            int valid_len = 64;
            if (pat1.Length > valid_len) pat1 = pat1.Substring(0, valid_len);
            if (pat2.Length > valid_len) pat2 = pat2.Substring(0, valid_len);

            if (rfid == null) return;

            // The list is cleared and InventoryTarget and Session are set on every run, before
            // whichever branch starts the read.
            listBox1.Items.Clear();
            rfid.InventoryTarget = getTarget();
            rfid.Session = getSession();

            if (radioNone.Checked == true)
            {
                errName = "ReadEpc : ";
                result = rfid.ReadEpc(false, RFID_READ_TYPE.RFID_READ_TYPE_TID, null);
            }
            if (radioMask.Checked == true)
            {
                errName = "ReadEpc : ";

                if (IsHexString(pat1) == false)
                {
                    _Native.Utils.PlaySound(@"\Windows\Fail.wav");
                    AddString("invalid masking pattern");
                    return;
                }

                MaskParams = new RFIDMASKPARAMS();
                MaskParams.MemBank = MEM_BANK.MEM_BANK_EPC;
                // This path passes the hex text itself rather than bytes, with offset 4, after
                // IsHexString has checked it.
                MaskParams.nOffSet = 4;
                MaskParams.MaskPattern = pat1;

                result = rfid.ReadEpc(false, RFID_READ_TYPE.RFID_READ_TYPE_TID, ref MaskParams, null);
            }
            if (radioMaskEx.Checked == true)
            {
                errName = "ReadEpcEx : ";

                if (IsHexString(pat1) == false)
                {
                    _Native.Utils.PlaySound(@"\Windows\Fail.wav");
                    AddString("invalid masking pattern");
                    return;
                }

                MaskParamsEx = new RFIDMASKPARAMS_EX();
                MaskParamsEx.MemBank = MEM_BANK.MEM_BANK_EPC;
                // Bit count is the byte count times 8, e.g. the default 28-character pattern gives
                // 14 bytes and 112 bits; unused array bytes stay zero.
                MaskParamsEx.nBits = (uint)((pat1.Length / 2) * 8);  //the number of bit
                MaskParamsEx.nOffSet = 16;  //The starting bit following the 'Stored CRC' and the 'Stored PC'. EPC Class1 Generation2
                MaskParamsEx.MaskPattern = new byte[32];
                for (int i = 0; i < pat1.Length / 2; i++)
                {
                    MaskParamsEx.MaskPattern[i] = Convert.ToByte(pat1.Substring(i * 2, 2), 16);
                }

                result = rfid.ReadEpcEx(false, RFID_READ_TYPE.RFID_READ_TYPE_TID, ref MaskParamsEx, null);
            }
            if (radioSelMask.Checked == true)
            {
                int i;
                errName = "ReadEpcEx : ";

                if (IsHexString(pat1) == false || IsHexString(pat2) == false)
                {
                    _Native.Utils.PlaySound(@"\Windows\Fail.wav");
                    AddString("invalid masking pattern");
                    return;
                }

                // Two select entries are built, from pattern 1 and pattern 2, with the same bank,
                // target and 16-bit offset; they differ only in action code, and both patterns
                // must pass IsHexString first.
                SelMaskParams = new RFIDSELMASKPARAMS_EX[2];
                SelMaskParams[0].ActionCode = SELECT_ACTION.SELECT_ACTION_ON_TAG_WITHIN_CG_ELSE_NOTON;
                SelMaskParams[0].SelectTarget = SELECT_TARGET.SELECT_TARGET_C1G2SLFLAG;
                SelMaskParams[0].MemBank = MEM_BANK.MEM_BANK_EPC;
                SelMaskParams[0].Bits = (uint)((pat1.Length / 2) * 8);
                SelMaskParams[0].OffSet = 16;
                SelMaskParams[0].MaskPattern = new byte[32];
                for (i = 0; i < pat1.Length / 2; i++)
                {
                    SelMaskParams[0].MaskPattern[i] = Convert.ToByte(pat1.Substring(i * 2, 2), 16);
                }

                SelMaskParams[1].ActionCode = SELECT_ACTION.SELECT_ACTION_ON_TAG_ELSE_NOTON;
                SelMaskParams[1].SelectTarget = SELECT_TARGET.SELECT_TARGET_C1G2SLFLAG;
                SelMaskParams[1].MemBank = MEM_BANK.MEM_BANK_EPC;
                SelMaskParams[1].Bits = (uint)((pat2.Length / 2) * 8);
                SelMaskParams[1].OffSet = 16;
                SelMaskParams[1].MaskPattern = new byte[32];
                for (i = 0; i < pat2.Length / 2; i++)
                {
                    SelMaskParams[1].MaskPattern[i] = Convert.ToByte(pat2.Substring(i * 2, 2), 16);
                }

                // Set before the array overload of ReadEpcEx, which also receives the entry count,
                // 2.
                rfid.Selects = 1; //Usw Select Mask.

                result = rfid.ReadEpcEx(false, RFID_READ_TYPE.RFID_READ_TYPE_TID, SelMaskParams, (uint)SelMaskParams.Length, null);
            }

            // errName records which call ran, so a failure shows for example "ReadEpcEx : "
            // followed by the result name.
            if (result != RFID_RESULT.RFID_RESULT_SUCCESS)
            {
                _Native.Utils.PlaySound(@"\Windows\Fail.wav");
                AddString(errName + result.ToString());
            }
        }

        private void btnStop_Click(object sender, EventArgs e)
        {
            if (rfid == null) return;
            rfid.Stop();
        }

        /// <summary>
        /// Shared by all four radio buttons: None disables both pattern boxes, the two single-mask
        /// modes enable only pattern 1, and the select-mask mode enables both.
        /// </summary>
        private void radioNone_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radioNone.Checked == true)
            {
                this.tbxPattern1.Enabled = false;
                this.tbxPattern2.Enabled = false;
            }
            else if (this.radioMask.Checked == true || this.radioMaskEx.Checked == true)
            {
                this.tbxPattern1.Enabled = true;
                this.tbxPattern2.Enabled = false;
            }
            else
            {

                this.tbxPattern1.Enabled = true;
                this.tbxPattern2.Enabled = true;
            }
        }
    }
}
