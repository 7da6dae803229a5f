/*
 * Drives an RFID reader from one form. The constructor powers on and opens the reader, registers
 * rfidCallbackProc and fills the read-parameter lists. btnAccess_Click reads a memory bank. In
 * sync mode it blocks and reads the result from a buffer. In async mode it starts the read, and
 * the result arrives in the callback, with the button label tracking whether a read is running.
 * The static rfid is null whenever setup failed or the form closed, and each handler checks it
 * first.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

using NRfidApi;
using _Native;

namespace RFID_GetEPCValueOfAccessedTag {
	public partial class Form1 : Form {
		public const string title = "Get accessed EPC Example";
		/// <summary>
		/// Last status returned by a reader call, shared by the constructor and the synchronous
		/// read path.
		/// </summary>
		public RFID_RESULT result = RFID_RESULT.RFID_RESULT_FAILED;
		public static RfidApi rfid = null;
		/// <summary>
		/// Mirrors radioSync.Checked; radioAsync starts checked in the designer, so this begins
		/// false.
		/// </summary>
		public bool isSync = false;
		public Form1()
		{
			InitializeComponent();
			this.Text = title;
			MinimizeBox = false;
			MaximizeBox = false;
			int i;
			if (Utils.IsWinCE)
			{
				Menu = null;
				panel1.Location = new Point(0, 0);
			}
			rfid = new RfidApi();
			// Power on reader-module
			result = rfid.PowerOn();
			// On failure rfid is set to null so every later handler returns early; an Open failure
			// also calls PowerOff to undo the earlier PowerOn.
			if (result != RFID_RESULT.RFID_RESULT_SUCCESS)
			{
				MessageBox.Show("PowerOn : " + result.ToString());
				rfid = null;
				return;
			}
			result = rfid.Open();
			if (result != RFID_RESULT.RFID_RESULT_SUCCESS)
			{
				rfid.PowerOff();
				MessageBox.Show("Open : " + result.ToString());
				rfid = null;
				return;
			}
			// The callback is registered only once the reader is powered on and opened; if either
			// step fails rfid is null and the lists stay empty.
			rfid.SetCallback(rfidCallbackProc);
			// Item order must match the switch in btnAccess_Click (0 RESERVED, 1 EPC, 2 TID, 3
			// USER); index 1 selects EPC by default.
			cbxMemBank.Items.Add("RESERVED");
			cbxMemBank.Items.Add("EPC");
			cbxMemBank.Items.Add("TID");
			cbxMemBank.Items.Add("USER");
			cbxMemBank.SelectedIndex = 1;
			// Word pointer items run 0 to 255, so index 2 selects pointer 2.
			for (i = 0; i <= 255; i++) cbxWordPtr.Items.Add(i.ToString());
			cbxWordPtr.SelectedIndex = 2;
			// Word count items start at 1, so index 1 selects a count of 2.
			for (i = 1; i <= 255; i++) cbxWordCnt.Items.Add(i.ToString());
			cbxWordCnt.SelectedIndex = 1;
			isSync = radioSync.Checked;
			Debug.WriteLine("isSync : " + isSync.ToString());
		}

		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (rfid != null)
			{
				// Close runs before PowerOff, the reverse of the setup order.
				rfid.Close();
				rfid.PowerOff();
				rfid = null;
			}
		}

		public void AddString(string str)
		{
			listBox1.Items.Add(str);
			// Selecting the newest item keeps it scrolled into view.
			listBox1.SelectedIndex = listBox1.Items.Count - 1;
		}

		public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
		{
			// The reader writes its text into this 1024-character buffer, which is then read back
			// up to the first '\0'.
			string buf = new string(new char[1024]);
			string resultStr = string.Empty;
			if (rfid == null) return;
			rfid.GetResult(buf, cbData.CallbackType, cbData.wParam, cbData.lParam);
			resultStr = buf.Substring(0, buf.IndexOf('\0'));
			// Any callback while the label reads "Stop" ends that async read, so the button
			// returns to its start label.
			if(btnAccess.Text.Equals("Stop")) btnAccess.Text = "Access(Read)";
			// Async results carry tag data. Other callback types are replies, listed only when
			// they are neither "Success" nor "OK".
			if (cbData.CallbackType == RFID_CALLBACK_TYPE.RFID_CALLBACK_ASYNC_RESULT)
			{
				AddString("AccessedData : " + resultStr);
				if (chkGetEPC.Checked)
				{
					rfid.GetAccessedEPC(buf);
					resultStr = buf.Substring(0, buf.IndexOf('\0'));
					AddString("AccessedEPC : " + resultStr);
				}
			}
			else
			{
				if ((resultStr.Equals("Success") || resultStr.Equals("OK")) == false)
					AddString("Reply : " + resultStr);
			}
		}

		private void btnAccess_Click(object sender, EventArgs e)
		{
			if (rfid == null) return;
			MEM_BANK enMemBank = MEM_BANK.MEM_BANK_EPC;
			uint uiWordPtr = 0;
			uint uiWordCnt = 0;

			string temp = string.Empty;
			string buf = new string(new char[1024]);

			// An index outside 0 to 3 leaves the EPC default.
			switch (cbxMemBank.SelectedIndex)
			{
				case 0: enMemBank = MEM_BANK.MEM_BANK_RESERVED; break;
				case 1: enMemBank = MEM_BANK.MEM_BANK_EPC; break;
				case 2: enMemBank = MEM_BANK.MEM_BANK_TID; break;
				case 3: enMemBank = MEM_BANK.MEM_BANK_USER; break;
			}
			uiWordPtr = Convert.ToUInt32(cbxWordPtr.SelectedItem.ToString());
			uiWordCnt = Convert.ToUInt32(cbxWordCnt.SelectedItem.ToString());
			if (isSync)
			{
				// The button stays disabled during the blocking call. OperationTime is 2 for that
				// call only and is reset to 0 afterwards.
				btnAccess.Enabled = false;
				Cursor.Current = Cursors.WaitCursor;
				rfid.OperationTime = 2;
				result = rfid.ReadMemBank(isSync, enMemBank, uiWordPtr, uiWordCnt,
					false, null, buf);
				rfid.OperationTime = 0;
				if (result == RFID_RESULT.RFID_RESULT_SUCCESS)
				{
					temp = buf.Substring(0, buf.IndexOf('\0'));
					AddString("AccessedData : " + temp);
					if (chkGetEPC.Checked)
					{
						rfid.GetAccessedEPC(buf);
						temp = buf.Substring(0, buf.IndexOf('\0'));
						AddString("AccessedEPC : " + temp);
					}
				}
				else
				{
					AddString(result.ToString());
				}
				Cursor.Current = Cursors.Default;
				btnAccess.Enabled = true;
			}
			else
			{
				// The button text holds the async state: "Access(Read)" starts a read with no
				// buffer, with results delivered to rfidCallbackProc, and "Stop" cancels it. A
				// failed start restores the label.
				if (btnAccess.Text.Equals("Access(Read)"))
				{
					btnAccess.Text = "Stop";
					result = rfid.ReadMemBank(isSync, enMemBank, uiWordPtr, uiWordCnt,
						false, null, null);
					if (result != RFID_RESULT.RFID_RESULT_SUCCESS)
					{
						Utils.PlaySound(@"\Windows\Fail.wav");
						AddString("ReadMemBank : " + result.ToString());
						btnAccess.Text = "Access(Read)";
					}
				}
				else
					rfid.Stop();
			}
		}

		private void radioSync_CheckedChanged(object sender, EventArgs e)
		{
			isSync = radioSync.Checked;
		}
	}
}
