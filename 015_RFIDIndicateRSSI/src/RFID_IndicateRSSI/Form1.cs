/*
 * Drives an RFID reader from a small form. The constructor powers the reader on, opens it and
 * registers rfidCallbackProc. The button starts an EPC inventory or a user-memory read, and later
 * stops it. The check box turns extended information on or off. Reader results arrive through the
 * callback and are appended to the text box, and an event result unlocks the controls again.
 * Closing the form closes the reader and powers it off.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

using NRfidApi;
using _Native;

namespace RFID_IndicateRSSI
{
    public partial class Form1 : Form
    {
        public Form1()
        {
            InitializeComponent();

            // Text for this sample app
            this.Text = title;
            MinimizeBox = false;
            MaximizeBox = false;

            // Off WinCE, meaning an OS minor version of 2, the menu is removed and the panel is
            // moved to the origin.
            if(Utils.IsWinCE == false)
            {
                Menu = null;
                panel1.Location = new Point(0, 0);
            }

            rfid = new RfidApi();

            result = rfid.PowerOn();
            if (result != RFID_RESULT.RESULT_SUCCESS)
            {
                MessageBox.Show("PowerOn : " + result.ToString());
                return;
            }

            // Open is tried only after PowerOn succeeds, and a failed Open powers the reader off
            // again; either failure returns before the callback is registered.
            result = rfid.Open();
            if (result != RFID_RESULT.RESULT_SUCCESS)
            {
                rfid.PowerOff();	
                MessageBox.Show("Open : " + result.ToString());
                return;
            }

            // Register callback procedure to NRfidApi.dll.
            rfid.SetCallback(new RfidCallbackProc(rfidCallbackProc));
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

        public void AddString(string str)
        {
            // Past 4096 characters the log is cleared before appending, so a box holding 4100
            // characters ends up with only the new line.
            if(textBox1.Text.Length > 4096)
                textBox1.Text = String.Empty;

            textBox1.Text = textBox1.Text.Insert(textBox1.Text.Length, str + "\r\n");
            textBox1.Select(textBox1.Text.Length, 1);
            textBox1.ScrollToCaret();
        }

        public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
        {
            string resultbuf = new String(new char[1024]);
			string resultstr = String.Empty;

            rfid.GetResult(resultbuf, cbData.CallbackType, cbData.wParam, cbData.lParam);
			// Keeps only the text before the first null character of the 1024-character buffer.
			resultstr = resultbuf.Substring(0, resultbuf.IndexOf('\0'));
            AddString(resultstr);

            // The callback function notifies an error of RFID.
			if (cbData.CallbackType == RFID_CALLBACK_TYPE.RFID_EVENT_CALLBACK)
            {
				// In inventory mode only the "Multi Read Stop" event ends the run, while in access
				// mode any event does; both paths restore the controls that btnInventory_Click
				// locked.
				if (radioInventory.Checked == true)
				{
					if (resultstr.Equals("Multi Read Stop"))
					{
						chkRSSI.Enabled = true;
						radioAccess.Enabled = true;
						radioInventory.Enabled = true;
						btnInventory.Text = "Start";
					}
				}
				else
				{
					chkRSSI.Enabled = true;
					radioAccess.Enabled = true;
					radioInventory.Enabled = true;
					btnInventory.Text = "Start";
				}
            }
        }

        private void btnInventory_Click(object sender, EventArgs e)
        {
            if (rfid == null)
                return;

            // To start RFID, please set parmeter below in calling ReadEpc function.
            if (btnInventory.Text.Equals("Start"))
            {
                // The button caption is the run state: "Start" clears the log, locks the mode
                // controls and starts a read, and any other caption stops the reader.
                textBox1.Text = String.Empty;

                chkRSSI.Enabled = false;
                radioAccess.Enabled = false;
                radioInventory.Enabled = false;
                btnInventory.Text = "Stop";

                if (radioInventory.Checked == true)
                    result = rfid.ReadEpc(false,
                                          RFID_READ_TYPE.READ_EPC_ANTI_COLL_EX,
                                          null);
                else
                    result = rfid.ReadMemBank(false,
                                              MEM_BANK.MEMORY_BANK_USER,
                                              2,
                                              2,
                                              false,
                                              null,
                                              null);

                // A read that fails to start restores the idle state here, plays the failure sound
                // and logs the result.
                if (result != RFID_RESULT.RESULT_SUCCESS)
                {
                    chkRSSI.Enabled = true;
                    radioAccess.Enabled = true;
                    radioInventory.Enabled = true;
                    btnInventory.Text = "Start";
					Utils.PlaySound("\\Windows\\Fail.wav");
                    AddString("ReadEpc : " + result.ToString());
                }
            }
            // To stop RFID, please call Stop function.
            else
                rfid.Stop();
        }

        private void chkRSSI_CheckStateChanged(object sender, EventArgs e)
        {
            // The box is disabled during a read, so this setting changes only while the reader is
            // idle.
            if (rfid == null)
                return;

            // To indicate RSSI, please call EnableExtendedInformation function.
            rfid.EnableExtendedInformation(chkRSSI.Checked);
        }

        // Form1 region
        public const string title = "Indicate RSSI Example";
        /// <summary>
        /// Static, so every Form1 shares one reader handle; closing sets it to null, which makes
        /// the handlers return early.
        /// </summary>
        public static RfidApi rfid = null;
		public RFID_RESULT result = RFID_RESULT.RESULT_NOT_OPENED;
    }
}
