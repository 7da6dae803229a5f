/*
 * A Windows Forms demo front end for a smart card reader, driving it through one shared
 * SmartCardApi instance. The constructor fills the slot, voltage and mode lists and calls
 * ProtocolInit, and the Closing handler calls ProtocolDeinit to end that session. Each button
 * handler clears the output boxes and reads the chosen slot from the slot list's index. It then
 * makes one reader call and shows the returned hex data plus the status and error codes. Most
 * handlers still show the status and error codes when the call fails.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using NSmartCardApi;  // 현재 프로그램이 Visual C# 프로그램이므로 프로그램에서 이 API의 함수들을 사용하기 위해서 NSmartCardPC.cs 클래스가 포함된 DLL을 참조하여야 한다.

namespace SmartCard_Demo
{
	public class FrmSmartCard : System.Windows.Forms.Form
	{
		// USB 리더기의 슬롯개수는 Slot 0 ~ Slot 4 로 가변이 가능하므로 초기화시 리더기 개수를 확인하여 초기화 하여야 한다.
		// PC/SC API 함수를 호출하기 위해서는 NSmartCardApi Class를 선언하면 초기화는 자동으로 수행된다.
		// 하지만 프로그램 동작 중 에러가 발생하여 ProtocolDeinit() 함수가 수행되면 다시 초기화(ProtocolInit() 함수 수행) 하여야 함
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.ComboBox cmbMode;
		private System.Windows.Forms.ComboBox cmbVolt;
		private System.Windows.Forms.ComboBox cmbSlot;
		private System.Windows.Forms.Button btnPowerOff;
		private System.Windows.Forms.Button btnPowerOn;
		private System.Windows.Forms.Button btnSlotStatus;
		private System.Windows.Forms.Button btnDefault;
		private System.Windows.Forms.Button btnFwVersion;
		private System.Windows.Forms.Button btnTxBlock;
		private System.Windows.Forms.Button btnGetParam;
		private System.Windows.Forms.Button btnSetParam;
		private System.Windows.Forms.TextBox txtData;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.TextBox textBox3;
		private System.Windows.Forms.TextBox textBox2;
		private System.Windows.Forms.MainMenu mainMenu1;
		/// <summary>
		/// Shared by every handler. It is created in the constructor and deinitialized when the
		/// form closes, so no reader call should be added after Closing.
		/// </summary>
		private SmartCardApi sc;
		/// <summary>
		/// Holds the result of the most recent reader call. Each handler overwrites it, so it never
		/// carries a result from one click to the next.
		/// </summary>
		private SCARD_RESULT scRes;

		public FrmSmartCard()
		{
			InitializeComponent();
			sc = new SmartCardApi();

			this.cmbSlot.Items.Add("Slot 0");
			this.cmbSlot.Items.Add("Slot 1");
			this.cmbSlot.Items.Add("Slot 2");
			this.cmbSlot.Items.Add("Slot 3");
			this.cmbSlot.Items.Add("Slot 4");
			// Each handler passes the list index straight through Convert.ToByte as the slot
			// number, so item order must stay Slot 0 to Slot 4.
			this.cmbSlot.SelectedIndex = 0;
			
			this.cmbVolt.Items.Add("AUTO");
			this.cmbVolt.Items.Add("VOLT_1_8");
			this.cmbVolt.Items.Add("VOLT_3_0");
			this.cmbVolt.Items.Add("VOLT_5_0");
			// Index 2 is VOLT_3_0 because the switch in btnPowerOn_Click maps indices by position.
			// Adding or reordering items here needs the same change there.
			this.cmbVolt.SelectedIndex = 2;

			this.cmbMode.Items.Add("EMV_MODE");
			this.cmbMode.Items.Add("ISO_MODE");
			// Index 1 becomes OP_MODE.ISO_MODE in btnPowerOn_Click, which maps indices by
			// position.
			this.cmbMode.SelectedIndex = 1;
			
			// sc = new SmartCardApi() 시점에 ProtocolInit() 함수가 자동 수행 됨.
			// 만약 에러가 발생하였다면 프로그램을 종료하여야 하며, 확인되지않는 에러의 경우 다시 프로그램을 실행하든지
			// Thread sleep 수행 후 ProtocolInit() 를 수행하여야 한다.

			if ((scRes = sc.ProtocolInit()) != SCARD_RESULT.OK)
			{
				MessageBox.Show(scRes.ToString());
				Application.Exit();
			}
		}

		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null )
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.panel1 = new System.Windows.Forms.Panel();
			this.textBox3 = new System.Windows.Forms.TextBox();
			this.textBox2 = new System.Windows.Forms.TextBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.txtData = new System.Windows.Forms.TextBox();
			this.btnDefault = new System.Windows.Forms.Button();
			this.btnPowerOff = new System.Windows.Forms.Button();
			this.btnFwVersion = new System.Windows.Forms.Button();
			this.btnTxBlock = new System.Windows.Forms.Button();
			this.btnGetParam = new System.Windows.Forms.Button();
			this.btnSetParam = new System.Windows.Forms.Button();
			this.btnPowerOn = new System.Windows.Forms.Button();
			this.btnSlotStatus = new System.Windows.Forms.Button();
			this.cmbMode = new System.Windows.Forms.ComboBox();
			this.cmbVolt = new System.Windows.Forms.ComboBox();
			this.cmbSlot = new System.Windows.Forms.ComboBox();
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.textBox3);
			this.panel1.Controls.Add(this.textBox2);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Controls.Add(this.txtData);
			this.panel1.Controls.Add(this.btnDefault);
			this.panel1.Controls.Add(this.btnPowerOff);
			this.panel1.Controls.Add(this.btnFwVersion);
			this.panel1.Controls.Add(this.btnTxBlock);
			this.panel1.Controls.Add(this.btnGetParam);
			this.panel1.Controls.Add(this.btnSetParam);
			this.panel1.Controls.Add(this.btnPowerOn);
			this.panel1.Controls.Add(this.btnSlotStatus);
			this.panel1.Controls.Add(this.cmbMode);
			this.panel1.Controls.Add(this.cmbVolt);
			this.panel1.Controls.Add(this.cmbSlot);
			this.panel1.Location = new System.Drawing.Point(0, 22);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(240, 253);
			// 
			// textBox3
			// 
			this.textBox3.BackColor = System.Drawing.SystemColors.Control;
			this.textBox3.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.textBox3.Location = new System.Drawing.Point(122, 225);
			this.textBox3.Name = "textBox3";
			this.textBox3.ReadOnly = true;
			this.textBox3.Size = new System.Drawing.Size(115, 19);
			this.textBox3.TabIndex = 5;
			// 
			// textBox2
			// 
			this.textBox2.BackColor = System.Drawing.SystemColors.Control;
			this.textBox2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.textBox2.Location = new System.Drawing.Point(3, 225);
			this.textBox2.Name = "textBox2";
			this.textBox2.ReadOnly = true;
			this.textBox2.Size = new System.Drawing.Size(115, 19);
			this.textBox2.TabIndex = 5;
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(124, 208);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(113, 15);
			this.label2.Text = "Cmd Error";
			this.label2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(3, 208);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(115, 15);
			this.label1.Text = "ICC Status";
			this.label1.TextAlign = System.Drawing.ContentAlignment.TopCenter;
			// 
			// txtData
			// 
			this.txtData.Location = new System.Drawing.Point(3, 136);
			this.txtData.Multiline = true;
			this.txtData.Name = "txtData";
			this.txtData.Size = new System.Drawing.Size(234, 70);
			this.txtData.TabIndex = 2;
			this.txtData.Text = "textBox1";
			// 
			// btnDefault
			// 
			this.btnDefault.Location = new System.Drawing.Point(160, 63);
			this.btnDefault.Name = "btnDefault";
			this.btnDefault.Size = new System.Drawing.Size(78, 34);
			this.btnDefault.TabIndex = 1;
			this.btnDefault.Text = "Default";
			this.btnDefault.Click += new System.EventHandler(this.btnDefault_Click);
			// 
			// btnPowerOff
			// 
			this.btnPowerOff.Location = new System.Drawing.Point(160, 26);
			this.btnPowerOff.Name = "btnPowerOff";
			this.btnPowerOff.Size = new System.Drawing.Size(78, 34);
			this.btnPowerOff.TabIndex = 1;
			this.btnPowerOff.Text = "PowerOff";
			this.btnPowerOff.Click += new System.EventHandler(this.btnPowerOff_Click);
			// 
			// btnFwVersion
			// 
			this.btnFwVersion.Location = new System.Drawing.Point(80, 100);
			this.btnFwVersion.Name = "btnFwVersion";
			this.btnFwVersion.Size = new System.Drawing.Size(78, 34);
			this.btnFwVersion.TabIndex = 1;
			this.btnFwVersion.Text = "FwVersion";
			this.btnFwVersion.Click += new System.EventHandler(this.btnFwVersion_Click);
			// 
			// btnTxBlock
			// 
			this.btnTxBlock.Location = new System.Drawing.Point(0, 100);
			this.btnTxBlock.Name = "btnTxBlock";
			this.btnTxBlock.Size = new System.Drawing.Size(78, 34);
			this.btnTxBlock.TabIndex = 1;
			this.btnTxBlock.Text = "TxBlock";
			this.btnTxBlock.Click += new System.EventHandler(this.btnTxBlock_Click);
			// 
			// btnGetParam
			// 
			this.btnGetParam.Location = new System.Drawing.Point(80, 63);
			this.btnGetParam.Name = "btnGetParam";
			this.btnGetParam.Size = new System.Drawing.Size(78, 34);
			this.btnGetParam.TabIndex = 1;
			this.btnGetParam.Text = "GetParam";
			this.btnGetParam.Click += new System.EventHandler(this.btnGetParam_Click);
			// 
			// btnSetParam
			// 
			this.btnSetParam.Location = new System.Drawing.Point(0, 63);
			this.btnSetParam.Name = "btnSetParam";
			this.btnSetParam.Size = new System.Drawing.Size(78, 34);
			this.btnSetParam.TabIndex = 1;
			this.btnSetParam.Text = "SetParam";
			this.btnSetParam.Click += new System.EventHandler(this.btnSetParam_Click);
			// 
			// btnPowerOn
			// 
			this.btnPowerOn.Location = new System.Drawing.Point(80, 26);
			this.btnPowerOn.Name = "btnPowerOn";
			this.btnPowerOn.Size = new System.Drawing.Size(78, 34);
			this.btnPowerOn.TabIndex = 1;
			this.btnPowerOn.Text = "PowerOn";
			this.btnPowerOn.Click += new System.EventHandler(this.btnPowerOn_Click);
			// 
			// btnSlotStatus
			// 
			this.btnSlotStatus.Location = new System.Drawing.Point(0, 26);
			this.btnSlotStatus.Name = "btnSlotStatus";
			this.btnSlotStatus.Size = new System.Drawing.Size(78, 34);
			this.btnSlotStatus.TabIndex = 1;
			this.btnSlotStatus.Text = "SlotStatus";
			this.btnSlotStatus.Click += new System.EventHandler(this.btnSlotStatus_Click);
			// 
			// cmbMode
			// 
			this.cmbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbMode.Location = new System.Drawing.Point(160, 0);
			this.cmbMode.Name = "cmbMode";
			this.cmbMode.Size = new System.Drawing.Size(78, 23);
			this.cmbMode.TabIndex = 0;
			// 
			// cmbVolt
			// 
			this.cmbVolt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbVolt.Location = new System.Drawing.Point(80, 0);
			this.cmbVolt.Name = "cmbVolt";
			this.cmbVolt.Size = new System.Drawing.Size(78, 23);
			this.cmbVolt.TabIndex = 0;
			// 
			// cmbSlot
			// 
			this.cmbSlot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbSlot.Location = new System.Drawing.Point(1, 0);
			this.cmbSlot.Name = "cmbSlot";
			this.cmbSlot.Size = new System.Drawing.Size(78, 23);
			this.cmbSlot.TabIndex = 0;
			// 
			// FrmSmartCard
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.ClientSize = new System.Drawing.Size(238, 270);
			this.Controls.Add(this.panel1);
			this.MaximizeBox = false;
			this.Menu = this.mainMenu1;
			this.MinimizeBox = false;
			this.Name = "FrmSmartCard";
			this.Text = "Smart Card Demo";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.FrmSmartCard_Closing);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		private void SetStateError(STATUS_CODE State, ERROR_CODE Error)
		{
			// Only the low four bits of the status are kept before display. For example, a raw
			// value of 0x42 is shown as the status whose value is 0x02.
			State &= (STATUS_CODE)0x0f;
			this.textBox2.Text = State.ToString();
			this.textBox3.Text = Error.ToString();

		}

		/// <summary>
		/// Every handler calls this first, so output left by an earlier button never appears beside
		/// a new result.
		/// </summary>
		private void ClearStateError()
		{
			this.txtData.Text = String.Empty;
			this.textBox2.Text = String.Empty;
			this.textBox3.Text = String.Empty;
		}

		private void btnSlotStatus_Click(object sender, System.EventArgs e)
		{
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;

			ClearStateError();
			// The status and error codes are displayed after the message box whether or not the
			// call succeeded.
			if ((scRes = sc.GetSlotStatus(Convert.ToByte(this.cmbSlot.SelectedIndex), ref State, ref Error)) != SCARD_RESULT.OK)
			{
				MessageBox.Show(scRes.ToString());
			}
			SetStateError(State, Error);
		}

		private void btnPowerOn_Click(object sender, System.EventArgs e)
		{
			VOLTAGE Voltage = 0;
			OP_MODE Mode = 0;
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;
			// AtrLength is filled in by PowerOn, and only that many leading bytes of this
			// 1024-byte buffer are printed.
			byte[] Atr = new byte[1024];
			string strAtr = String.Empty;
			uint AtrLength = 0;
			int idx;

			ClearStateError();
			// An index with no matching case leaves Voltage at 0. The same holds for Mode in the
			// next switch.
			switch (this.cmbVolt.SelectedIndex)
			{
				case 0 :	Voltage = VOLTAGE.AUTO;		break;
				case 1 :	Voltage = VOLTAGE.VOLT_1_8;	break;
				case 2 :	Voltage = VOLTAGE.VOLT_3_0;	break;
				case 3 :	Voltage = VOLTAGE.VOLT_5_0;	break;
			}

			switch(this.cmbMode.SelectedIndex)
			{
				case 0 :	Mode = OP_MODE.EMV_MODE;	break;
				case 1 :	Mode = OP_MODE.ISO_MODE;	break;

			}
			if ((scRes = sc.PowerOn(Convert.ToByte(this.cmbSlot.SelectedIndex), Mode, Voltage, ref State, ref Error, Atr, ref AtrLength)) != SCARD_RESULT.OK)
			{
				SetStateError(State, Error);
				return;
			}
			strAtr = "ATR : ";
			// Each ATR byte becomes two uppercase hex digits and a space. For example, bytes 0x3B
			// and 0x65 give "ATR : 3B 65 ".
			for (idx = 0;idx < AtrLength;idx++)
			{
				strAtr += Atr[idx].ToString("X2") + " ";
			}
			this.txtData.Text = "";
			this.txtData.Text = strAtr;
			SetStateError(State, Error);
		}

		private void btnPowerOff_Click(object sender, System.EventArgs e)
		{
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;

			ClearStateError();

			// The status and error codes are displayed whatever PowerOff returns.
			sc.PowerOff(Convert.ToByte(this.cmbSlot.SelectedIndex), ref State, ref Error);
			SetStateError(State, Error);
				
		}

		private void btnSetParam_Click(object sender, System.EventArgs e)
		{
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;
			
			ClearStateError();
			// Only the slot comes from the UI. The protocol TX_T1 and the byte 0x18 are fixed
			// here.
			scRes = sc.SetParameters(Convert.ToByte(this.cmbSlot.SelectedIndex), TPROTOCOL.TX_T1, 0x18, ref State, ref Error);
			SetStateError(State, Error);
		}

		private void btnGetParam_Click(object sender, System.EventArgs e)
		{
			TPROTOCOL sel_protocol = 0;
			byte param = 0;
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;
			string str;

			ClearStateError();
			if ((scRes = sc.GetParameters(Convert.ToByte(this.cmbSlot.SelectedIndex), ref sel_protocol, ref param, ref State, ref Error)) != SCARD_RESULT.OK)
			{
				SetStateError(State, Error);
				return;
			}
			// The parameter byte is printed as two hex digits. For example, 0x18 gives "FiDi=18".
			str = "Protocol=" + sel_protocol.ToString() + ", FiDi=" + param.ToString("X2");
			this.txtData.Text = str;
			SetStateError(State, Error);
		}

		private void btnDefault_Click(object sender, System.EventArgs e)
		{
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;

			ClearStateError();
			sc.SetDefaultParameter(Convert.ToByte(this.cmbSlot.SelectedIndex), ref State, ref Error);
			SetStateError(State, Error);
		}

		private void btnTxBlock_Click(object sender, System.EventArgs e)
		{
			// SELECT PSE 의 Command APDU
			byte[] Cmd = {	0x00,	// CLA
							0xA4,	// INS
							0x04,	// Select Command
							0x00,	// First or Only Occurence
							0x0E,	// Length
							0x31, 0x50, 0x41, 0x59, 0x2E, 0x53, 0x59, 0x53, 0x2E, 0x44, 0x44, 0x46, 0x30, 0x31,	// "1PAY.SYS.DDF01"
							0x00	// Le
			};
			byte[] RxBuffer = new byte[1024];
			uint RxLength=0;
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;

			ClearStateError();
			// Cmd.Length is 20 here: five header bytes, fourteen data bytes and the trailing Le
			// byte. RxLength comes back set to the number of valid bytes in RxBuffer.
			if ((scRes = sc.TransferBlock(Convert.ToByte(this.cmbSlot.SelectedIndex),	// Slot No
					(uint)Cmd.Length,												// Data Length
					Cmd,															// Data
					ref RxLength,													// Data Length
					RxBuffer,														// Data
					ref State, ref Error)) != SCARD_RESULT.OK)
			{
				SetStateError(State, Error);
				return;
			}
			
			string strData = "RxData : ";
			// Only the first RxLength bytes are printed, in the same hex format as the ATR.
			for (int i=0;i<RxLength;i++)
			{
				strData += RxBuffer[i].ToString("X2") + " ";
			}
			this.txtData.Text = "";
			this.txtData.Text = strData;
			SetStateError(State, Error);
		}

		

		private void btnFwVersion_Click(object sender, System.EventArgs e)
		{
			// firmware, library Version 얻기
			byte[] fwVersion = new byte[2];
			STATUS_CODE State = 0;
			ERROR_CODE Error = 0;
			string strVersion = "";

			ClearStateError();
			if ((scRes = sc.GetFWVersion(Convert.ToByte(this.cmbSlot.SelectedIndex),
						fwVersion,
						ref State, ref Error)) != SCARD_RESULT.OK)
			{
				MessageBox.Show(scRes.ToString());
				return;
			}
			// fwVersion[0] is shown as the library version and fwVersion[1] as the firmware
			// version. Each byte is split into its high and low nibble, so 0x21 is shown as "2.1".
			strVersion = "Library(" + Convert.ToString(fwVersion[0] >> 4) + "." + Convert.ToString(fwVersion[0] & 0x0f)
						+ ") Firmware(" + Convert.ToString(fwVersion[1] >> 4) + "." + Convert.ToString(fwVersion[1] & 0x0f) + ")";
			this.txtData.Text = "";
			this.txtData.Text = strVersion;
			SetStateError(State, Error);		
		}

		private void FrmSmartCard_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// This ends the session the constructor opened with ProtocolInit. Per the class notes,
			// any later use needs ProtocolInit again.
			sc.ProtocolDeinit();
		}
	}
}
