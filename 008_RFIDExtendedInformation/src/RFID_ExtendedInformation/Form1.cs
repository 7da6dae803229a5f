/*
 * Drives a UHF RFID reader from a single form. The constructor checks the hardware options, powers
 * on and opens the reader, and registers rfidCallbackProc; the closing handler undoes this. The
 * Start/Stop button begins either an EPC inventory or a read of the EPC memory bank, depending on
 * the command box, and the button's own text holds the running state. Each reader callback becomes
 * a line in the log box, and a Complete callback re-enables the controls. The checkboxes switch
 * the RSSI, phase and frequency extended fields on the reader.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using _Native;

using NSysSvcApi;
using NRfidApi;

namespace RFID_ExtendedInformation
{
	/// <summary>
	/// Main Form.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{		
		public const string title = "Extended Information Example";
		private System.Windows.Forms.MainMenu mainMenu1;
        private Panel panel1;
        private TextBox textBox1;
        private Button btnInventory;
        private Label label2;
        private Label label1;
        private CheckBox chkPhase;
        private CheckBox chkRSSI;
        private ComboBox cbxCommand;
        private CheckBox chkFreq;

		public Form1()
		{
			InitializeComponent();
			Text = title;
			MinimizeBox = false;
			MaximizeBox = false;

			if (Utils.IsWinCE == false)
			{
				Menu = null;
				panel1.Location = new Point(0, 0);
			}

			sysService = new SysSvcApi();
			HW_OPTIONS options = new HW_OPTIONS();
			sysService.GetHardwareOptions(ref options);
			// With no UHF module the constructor returns early and leaves rfid null. The click and
			// checkbox handlers check for this and do nothing, and the command box stays empty.
			if (options.UHF == HW_TYPE_UHF.UHF_NO_EXIST)
			{	
				sysService.Dispose();
				sysService = null;
				MessageBox.Show("RFID is not found!");
				return;
			}
			else
			{
				rfid = new RfidApi();
				result = rfid.PowerOn();
				// A failed PowerOn or Open also leaves rfid null. After a failed Open the reader
				// is powered off again.
				if (result != RFID_RESULT.RESULT_SUCCESS)
				{
					rfid = null;
					MessageBox.Show("PowerOn : " + result.ToString());
					return;
				}
				result = rfid.Open();
				if (result != RFID_RESULT.RESULT_SUCCESS)
				{
					rfid.PowerOff();
					rfid = null;
					MessageBox.Show("Open : " + result.ToString());
					return;
				}
				rfid.SetCallback(new RfidCallbackProc(rfidCallbackProc));

				cbxCommand.Items.Add("Inventory");
				cbxCommand.Items.Add("Access(read)");
				cbxCommand.SelectedIndex = 0;
			}
		}
		
		
		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (sysService != null)
			{
				sysService.Dispose();
				sysService = null;
			}
			if (rfid != null)
			{
				// A running read is stopped before Close and PowerOff, which reverses the
				// constructor's setup order.
				if (rfid.IsRunning())
					rfid.Stop();
				rfid.Close();
				rfid.PowerOff();
				rfid = null;
			}
		}
		
		public void AddString(string str)
		{
			// Once the log passes 4096 characters it is cleared before appending, so it stays near
			// that size. Selecting at the end scrolls the newest line into view.
			if (textBox1.Text.Length > 4096)
				textBox1.Text = string.Empty;
			textBox1.Text = textBox1.Text.Insert(textBox1.Text.Length, str + "\r\n");
			textBox1.Select(textBox1.Text.Length, 1);
			textBox1.ScrollToCaret();
		}

		public void EnableControl(bool enable)
		{
            chkRSSI.Enabled = enable;
            chkPhase.Enabled = enable;
            chkFreq.Enabled = enable;
			cbxCommand.Enabled = enable;
		}

		public static RfidApi rfid = null;
		public SysSvcApi sysService = null;
		public RFID_RESULT result = RFID_RESULT.RESULT_COMMAND_ERROR;
		public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
		{
			// GetResult fills a 1024-character NUL-filled buffer, and only the text before the
			// first NUL is logged.
			string chStrBuf = new string('\0', 1024);
			string strInfo = string.Empty;
			rfid.GetResult(chStrBuf, cbData.CallbackType, cbData.wParam, cbData.lParam);
			strInfo = chStrBuf.Substring(0, chStrBuf.IndexOf('\0'));
			AddString(strInfo);

			// For an inventory, only the Complete callback reading "Multi Read Stop" restores the
			// controls, and other completions leave the button on Stop. For a read, any Complete
			// restores them.
			if (cbData.CallbackType == RFID_CALLBACK_TYPE.Complete)
			{
				if (cbxCommand.SelectedIndex == 0)
				{
					if (strInfo.Equals("Multi Read Stop"))
					{
						EnableControl(true);
						btnInventory.Text = "Start";
					}
				}
				else
				{
					EnableControl(true);
					btnInventory.Text = "Start";
				}
			}
		}

        private void btnInventory_Click(object sender, EventArgs e)
        {
            if (rfid == null) return;

            // The button text doubles as the running flag: "Start" begins a read, and any other
            // text requests a stop.
            if (btnInventory.Text.Equals("Start"))
            {
                textBox1.Text = string.Empty;
 				EnableControl(false);
                btnInventory.Text = "Stop";

                if (cbxCommand.SelectedIndex == 0)
                result = rfid.ReadEpc(false, RFID_READ_TYPE.INVENTORY, null);
                else
                result = rfid.ReadMemBank(false, MEM_BANK.EPC, 2, 2, false, null, null);

                // If the read does not start, the controls and label are restored here rather than
                // by the callback.
                if (result != RFID_RESULT.RESULT_SUCCESS)
                {
					EnableControl(true);
                    btnInventory.Text = "Start";
					Utils.PlaySound("\\Windows\\Fail.wav");
                    AddString("ReadEpc : " + result.ToString());
                }
            }
            else
            {
                // Stop only requests the end; the controls and label are restored when the
                // Complete callback arrives.
                rfid.Stop();
            }
        }

        private void chkRSSI_CheckStateChanged(object sender, EventArgs e)
        {
            if (rfid == null) return;

            // All three checkboxes share this handler, so each change resends every option's
            // state.
            rfid.EnableExtendedInformationEx(EXTENDED_INFORMATION.RSSI, chkRSSI.Checked ? true : false);
            rfid.EnableExtendedInformationEx(EXTENDED_INFORMATION.PHASE, chkPhase.Checked ? true : false);
            rfid.EnableExtendedInformationEx(EXTENDED_INFORMATION.FREQUENCY, chkFreq.Checked ? true : false);
        }


		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

        private System.ComponentModel.IContainer components = null;

		private void InitializeComponent()
		{
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.panel1 = new System.Windows.Forms.Panel();
            this.chkFreq = new System.Windows.Forms.CheckBox();
            this.cbxCommand = new System.Windows.Forms.ComboBox();
            this.chkPhase = new System.Windows.Forms.CheckBox();
            this.chkRSSI = new System.Windows.Forms.CheckBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.btnInventory = new System.Windows.Forms.Button();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.chkFreq);
            this.panel1.Controls.Add(this.cbxCommand);
            this.panel1.Controls.Add(this.chkPhase);
            this.panel1.Controls.Add(this.chkRSSI);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.btnInventory);
            this.panel1.Controls.Add(this.textBox1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);
            // 
            // chkFreq
            // 
            this.chkFreq.Location = new System.Drawing.Point(168, 206);
            this.chkFreq.Name = "chkFreq";
            this.chkFreq.Size = new System.Drawing.Size(67, 20);
            this.chkFreq.TabIndex = 18;
            this.chkFreq.Text = "Freq";
            this.chkFreq.CheckStateChanged += new System.EventHandler(this.chkRSSI_CheckStateChanged);
            // 
            // cbxCommand
            // 
            this.cbxCommand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCommand.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.cbxCommand.Location = new System.Drawing.Point(97, 182);
            this.cbxCommand.Name = "cbxCommand";
            this.cbxCommand.Size = new System.Drawing.Size(131, 19);
            this.cbxCommand.TabIndex = 15;
            // 
            // chkPhase
            // 
            this.chkPhase.Location = new System.Drawing.Point(107, 206);
            this.chkPhase.Name = "chkPhase";
            this.chkPhase.Size = new System.Drawing.Size(67, 20);
            this.chkPhase.TabIndex = 14;
            this.chkPhase.Text = "Phase";
            this.chkPhase.CheckStateChanged += new System.EventHandler(this.chkRSSI_CheckStateChanged);
            // 
            // chkRSSI
            // 
            this.chkRSSI.Location = new System.Drawing.Point(50, 206);
            this.chkRSSI.Name = "chkRSSI";
            this.chkRSSI.Size = new System.Drawing.Size(62, 20);
            this.chkRSSI.TabIndex = 13;
            this.chkRSSI.Text = "RSSI";
            this.chkRSSI.CheckStateChanged += new System.EventHandler(this.chkRSSI_CheckStateChanged);
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(13, 206);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(39, 18);
            this.label2.Text = "Info :";
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(22, 181);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(75, 18);
            this.label1.Text = "Command :";
            // 
            // btnInventory
            // 
            this.btnInventory.Location = new System.Drawing.Point(8, 227);
            this.btnInventory.Name = "btnInventory";
            this.btnInventory.Size = new System.Drawing.Size(223, 38);
            this.btnInventory.TabIndex = 9;
            this.btnInventory.Text = "Start";
            this.btnInventory.Click += new System.EventHandler(this.btnInventory_Click);
            // 
            // textBox1
            // 
            this.textBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBox1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.textBox1.Location = new System.Drawing.Point(0, 0);
            this.textBox1.Multiline = true;
            this.textBox1.Name = "textBox1";
            this.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.textBox1.Size = new System.Drawing.Size(238, 174);
            this.textBox1.TabIndex = 8;
            this.textBox1.WordWrap = false;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.panel1);
            this.Menu = this.mainMenu1;
            this.Name = "Form1";
            this.Text = "Form1";
            this.Closing += new System.ComponentModel.CancelEventHandler(Form1_Closing);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
	}
}
