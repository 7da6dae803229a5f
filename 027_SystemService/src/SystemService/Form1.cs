/*
 * Lets a user view and change device power, radio, keypad and backlight settings through one
 * SysSvcApi instance kept for the form's lifetime. The constructor reads hardware options, radio
 * power states and keypad status into the controls. If any of these reads fails, it disposes the
 * service and sets it to null, and from then on every handler returns at once. Each control's
 * event handler writes the user's change straight back through the API, stores the status in the
 * shared result field, and reports failure with a sound and a message box. The power-mode combo
 * chooses which of two setting sets, mode 0 or mode 1, the three spinners read and write.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;
using NSysSvcApi;

namespace SystemService
{
	/// <summary>
	/// Form1 에 대한 요약 설명입니다.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		public const string title = "SystemService Example";
		/// <summary>
		/// Device selectors passed to Get/SetWirelessDevicesPowerState; this form reads a power
		/// state of 1 as on and writes 1 or 0.
		/// </summary>
		public const int WIRELESS_DEVICE_WLAN = 0;
		public const int WIRELESS_DEVICE_BLUETOOTH = 2;

		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.CheckBox chkBluetooth;
		private System.Windows.Forms.CheckBox chkWiFi;
		private System.Windows.Forms.TextBox tbxDeviceID;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.CheckBox chkVibrator;
		private System.Windows.Forms.CheckBox chkFlashLight;
		private System.Windows.Forms.ComboBox cbxMode;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.NumericUpDown nudTurnOffDevice;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.NumericUpDown nudBacklightBrightness;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.NumericUpDown nudTurnOffBacklight;
		private System.Windows.Forms.Button btnEnterSuspendState;
		private System.Windows.Forms.Button btnSoftReset;
		private System.Windows.Forms.Button btnHWOptions;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.ComboBox cbxKeypadStatus;

		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Null once construction fails or the form closes; every handler and
		/// ReadPowerAndBacklightStatus checks it first, so a null here makes the whole form do
		/// nothing.
		/// </summary>
		public SysSvcApi sysService = null;
		/// <summary>
		/// Status of the most recent API call, overwritten by each handler and read only right
		/// after the call that set it.
		/// </summary>
		public SYSSVC_RESULT result = SYSSVC_RESULT.INTERNAL_ERROR;
		/// <summary>
		/// Keypad mode read at startup, or the one last requested from cbxKeypadStatus.
		/// </summary>
		public KBD_STATUS keypadStatus = KBD_STATUS.KEY_NUMERIC;

		public Form1()
		{
			//
			// Windows Form 디자이너 지원에 필요합니다.
			//
			InitializeComponent();

			this.Text = title;
			this.MinimizeBox = false;
			this.MaximizeBox = false;

			// On Windows CE the main menu is removed and the panel is placed at the top-left
			// corner.
			if(_Native.Utils.IsWinCE) 
			{
				this.Menu					= null;
				panel1.Location				= new Point(0, 0);
			}

			// SysService Class 초기화
			sysService							= new NSysSvcApi.SysSvcApi();
			hwOptions							= new HW_OPTIONS();

			this.tbxDeviceID.Text				= sysService.DeviceID;
			result								= sysService.GetHardwareOptions(ref hwOptions);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				// A failure here ends construction: the service is released and nulled before the
				// message, so the controls keep their designer defaults and their handlers do
				// nothing.
				sysService.Dispose(); sysService = null;
				MessageBox.Show("GetHardwareOptions : " + result.ToString());
				return;
			}

			int value							= 0;
			// Each radio checkbox is enabled only when the hardware reports that radio, and its
			// power state is read only then. Setting Checked to true fires the checkbox's
			// CheckStateChanged handler, which writes the same state back to the device.
			this.chkWiFi.Enabled				= (hwOptions.WLAN != HW_TYPE_WLAN.NONE);
			if(this.chkWiFi.Enabled)
			{
				result							= sysService.GetWirelessDevicesPowerState(WIRELESS_DEVICE_WLAN, ref value);
				if(result != SYSSVC_RESULT.SUCCESS)
				{
					sysService.Dispose(); sysService = null;
					MessageBox.Show("GetWirelessDevicesPowerState : " + result.ToString());
					return;
				}

				this.chkWiFi.Checked			= (value == 1);
			}

			this.chkBluetooth.Enabled			= (hwOptions.Bluetooth != HW_TYPE_BLUETOOTH.NONE);
			if(this.chkBluetooth.Enabled)
			{
				result							= sysService.GetWirelessDevicesPowerState(WIRELESS_DEVICE_BLUETOOTH, ref value);
				if(result != SYSSVC_RESULT.SUCCESS)
				{
					sysService.Dispose(); sysService = null;
					MessageBox.Show("GetWirelessDevicesPowerState : " + result.ToString());
					return;
				}

				this.chkBluetooth.Checked		= (value == 1);
			}

			// Selecting index 0 fires cbxMode_SelectedIndexChanged, which loads the mode 0
			// timeouts and brightness. Each spinner whose value changes then fires its own handler
			// and writes that value back.
			this.cbxMode.SelectedIndex			= 0;

			result								= sysService.GetKBDStatus(ref keypadStatus);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				sysService.Dispose(); sysService = null;
				MessageBox.Show("GetKBDStatus : " + result.ToString());
				return;
			}

			// A status other than the three listed leaves the combo unselected. A listed status
			// fires cbxKeypadStatus_SelectedIndexChanged, which sends the same status back through
			// SetKBDStatus.
			switch(keypadStatus)
			{
				case KBD_STATUS.KEY_LOWER_CASE :
					this.cbxKeypadStatus.SelectedIndex		= 0;
					break;

				case KBD_STATUS.KEY_NUMERIC :
					this.cbxKeypadStatus.SelectedIndex		= 1;
					break;

				case KBD_STATUS.KEY_UPPER_CASE :
					this.cbxKeypadStatus.SelectedIndex		= 2;
					break;
			}
		}

		/// <summary>
		/// Hardware option flags filled by the constructor and refreshed by btnHWOptions_Click;
		/// only the constructor uses them, to enable the radio checkboxes.
		/// </summary>
		public HW_OPTIONS hwOptions;
		/// <summary>
		/// 사용되고 있는 모든 리소스를 정리합니다.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only the designer components are released here; sysService is released in
			// Form1_Closing.
			if( disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form 디자이너에서 생성한 코드
		/// <summary>
		/// 디자이너 지원에 필요한 메서드입니다.
		/// 이 메서드의 내용을 코드 편집기로 수정하지 마십시오.
		/// </summary>
		private void InitializeComponent()
		{
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.panel1 = new System.Windows.Forms.Panel();
			this.cbxKeypadStatus = new System.Windows.Forms.ComboBox();
			this.label10 = new System.Windows.Forms.Label();
			this.btnHWOptions = new System.Windows.Forms.Button();
			this.btnEnterSuspendState = new System.Windows.Forms.Button();
			this.btnSoftReset = new System.Windows.Forms.Button();
			this.label8 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.nudBacklightBrightness = new System.Windows.Forms.NumericUpDown();
			this.label4 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.nudTurnOffBacklight = new System.Windows.Forms.NumericUpDown();
			this.label6 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.nudTurnOffDevice = new System.Windows.Forms.NumericUpDown();
			this.cbxMode = new System.Windows.Forms.ComboBox();
			this.chkFlashLight = new System.Windows.Forms.CheckBox();
			this.chkVibrator = new System.Windows.Forms.CheckBox();
			this.chkBluetooth = new System.Windows.Forms.CheckBox();
			this.chkWiFi = new System.Windows.Forms.CheckBox();
			this.tbxDeviceID = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.cbxKeypadStatus);
			this.panel1.Controls.Add(this.label10);
			this.panel1.Controls.Add(this.btnHWOptions);
			this.panel1.Controls.Add(this.btnEnterSuspendState);
			this.panel1.Controls.Add(this.btnSoftReset);
			this.panel1.Controls.Add(this.label8);
			this.panel1.Controls.Add(this.label9);
			this.panel1.Controls.Add(this.nudBacklightBrightness);
			this.panel1.Controls.Add(this.label4);
			this.panel1.Controls.Add(this.label5);
			this.panel1.Controls.Add(this.label7);
			this.panel1.Controls.Add(this.nudTurnOffBacklight);
			this.panel1.Controls.Add(this.label6);
			this.panel1.Controls.Add(this.label3);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.nudTurnOffDevice);
			this.panel1.Controls.Add(this.cbxMode);
			this.panel1.Controls.Add(this.chkFlashLight);
			this.panel1.Controls.Add(this.chkVibrator);
			this.panel1.Controls.Add(this.chkBluetooth);
			this.panel1.Controls.Add(this.chkWiFi);
			this.panel1.Controls.Add(this.tbxDeviceID);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(238, 270);
			// 
			// cbxKeypadStatus
			// 
			this.cbxKeypadStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxKeypadStatus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.cbxKeypadStatus.Items.Add("Lower case");
			this.cbxKeypadStatus.Items.Add("Numeric");
			this.cbxKeypadStatus.Items.Add("Upper case");
			this.cbxKeypadStatus.Location = new System.Drawing.Point(122, 196);
			this.cbxKeypadStatus.Name = "cbxKeypadStatus";
			this.cbxKeypadStatus.Size = new System.Drawing.Size(101, 19);
			this.cbxKeypadStatus.TabIndex = 47;
			this.cbxKeypadStatus.SelectedIndexChanged += new System.EventHandler(this.cbxKeypadStatus_SelectedIndexChanged);
			// 
			// label10
			// 
			this.label10.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label10.Location = new System.Drawing.Point(20, 199);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(97, 14);
			this.label10.Text = "HW keypad status";
			// 
			// btnHWOptions
			// 
			this.btnHWOptions.Location = new System.Drawing.Point(6, 244);
			this.btnHWOptions.Name = "btnHWOptions";
			this.btnHWOptions.Size = new System.Drawing.Size(225, 22);
			this.btnHWOptions.TabIndex = 44;
			this.btnHWOptions.Text = "Get HW option status";
			this.btnHWOptions.Click += new System.EventHandler(this.btnHWOptions_Click);
			// 
			// btnEnterSuspendState
			// 
			this.btnEnterSuspendState.Location = new System.Drawing.Point(103, 219);
			this.btnEnterSuspendState.Name = "btnEnterSuspendState";
			this.btnEnterSuspendState.Size = new System.Drawing.Size(128, 22);
			this.btnEnterSuspendState.TabIndex = 43;
			this.btnEnterSuspendState.Text = "Enter suspend state";
			this.btnEnterSuspendState.Click += new System.EventHandler(this.btnEnterSuspendState_Click);
			// 
			// btnSoftReset
			// 
			this.btnSoftReset.Location = new System.Drawing.Point(6, 219);
			this.btnSoftReset.Name = "btnSoftReset";
			this.btnSoftReset.Size = new System.Drawing.Size(94, 22);
			this.btnSoftReset.TabIndex = 42;
			this.btnSoftReset.Text = "Do soft reset";
			this.btnSoftReset.Click += new System.EventHandler(this.btnSoftReset_Click);
			// 
			// label8
			// 
			this.label8.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label8.Location = new System.Drawing.Point(44, 166);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(73, 27);
			this.label8.Text = "set  backlight brightness";
			// 
			// label9
			// 
			this.label9.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label9.Location = new System.Drawing.Point(187, 173);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(46, 14);
			this.label9.Text = "(0~100)";
			// 
			// nudBacklightBrightness
			// 
			this.nudBacklightBrightness.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.nudBacklightBrightness.Location = new System.Drawing.Point(122, 169);
			this.nudBacklightBrightness.Name = "nudBacklightBrightness";
			this.nudBacklightBrightness.Size = new System.Drawing.Size(64, 20);
			this.nudBacklightBrightness.TabIndex = 39;
			this.nudBacklightBrightness.ValueChanged += new System.EventHandler(this.nudBacklightBrightness_ValueChanged);
			// 
			// label4
			// 
			this.label4.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label4.Location = new System.Drawing.Point(14, 147);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(105, 14);
			this.label4.Text = "if idle for more than";
			// 
			// label5
			// 
			this.label5.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label5.Location = new System.Drawing.Point(187, 140);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(46, 14);
			this.label5.Text = "seconds";
			// 
			// label7
			// 
			this.label7.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label7.Location = new System.Drawing.Point(13, 133);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(91, 14);
			this.label7.Text = "turn off backlight";
			// 
			// nudTurnOffBacklight
			// 
			this.nudTurnOffBacklight.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.nudTurnOffBacklight.Location = new System.Drawing.Point(122, 137);
			this.nudTurnOffBacklight.Maximum = new decimal(new int[] {
            600,
            0,
            0,
            0});
			this.nudTurnOffBacklight.Name = "nudTurnOffBacklight";
			this.nudTurnOffBacklight.Size = new System.Drawing.Size(64, 20);
			this.nudTurnOffBacklight.TabIndex = 31;
			this.nudTurnOffBacklight.ValueChanged += new System.EventHandler(this.nudTurnOffBacklight_ValueChanged);
			// 
			// label6
			// 
			this.label6.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label6.Location = new System.Drawing.Point(14, 114);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(105, 14);
			this.label6.Text = "if idle for more than";
			// 
			// label3
			// 
			this.label3.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label3.Location = new System.Drawing.Point(187, 108);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(46, 14);
			this.label3.Text = "seconds";
			// 
			// label2
			// 
			this.label2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label2.Location = new System.Drawing.Point(13, 100);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(78, 14);
			this.label2.Text = "turn off device";
			// 
			// nudTurnOffDevice
			// 
			this.nudTurnOffDevice.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.nudTurnOffDevice.Location = new System.Drawing.Point(122, 105);
			this.nudTurnOffDevice.Maximum = new decimal(new int[] {
            1800,
            0,
            0,
            0});
			this.nudTurnOffDevice.Name = "nudTurnOffDevice";
			this.nudTurnOffDevice.Size = new System.Drawing.Size(64, 20);
			this.nudTurnOffDevice.TabIndex = 10;
			this.nudTurnOffDevice.ValueChanged += new System.EventHandler(this.nudTurnOffDevice_ValueChanged);
			// 
			// cbxMode
			// 
			this.cbxMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxMode.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.cbxMode.Items.Add("On battery powr,");
			this.cbxMode.Items.Add("On external power,");
			this.cbxMode.Location = new System.Drawing.Point(11, 79);
			this.cbxMode.Name = "cbxMode";
			this.cbxMode.Size = new System.Drawing.Size(223, 19);
			this.cbxMode.TabIndex = 9;
			this.cbxMode.SelectedIndexChanged += new System.EventHandler(this.cbxMode_SelectedIndexChanged);
			// 
			// chkFlashLight
			// 
			this.chkFlashLight.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.chkFlashLight.Location = new System.Drawing.Point(16, 52);
			this.chkFlashLight.Name = "chkFlashLight";
			this.chkFlashLight.Size = new System.Drawing.Size(85, 21);
			this.chkFlashLight.TabIndex = 8;
			this.chkFlashLight.Text = "FlashLight";
			this.chkFlashLight.CheckStateChanged += new System.EventHandler(this.chkFlashLight_CheckStateChanged);
			// 
			// chkVibrator
			// 
			this.chkVibrator.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.chkVibrator.Location = new System.Drawing.Point(161, 31);
			this.chkVibrator.Name = "chkVibrator";
			this.chkVibrator.Size = new System.Drawing.Size(70, 21);
			this.chkVibrator.TabIndex = 7;
			this.chkVibrator.Text = "Vibrator";
			this.chkVibrator.CheckStateChanged += new System.EventHandler(this.chkVibrator_CheckStateChanged);
			// 
			// chkBluetooth
			// 
			this.chkBluetooth.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.chkBluetooth.Location = new System.Drawing.Point(80, 31);
			this.chkBluetooth.Name = "chkBluetooth";
			this.chkBluetooth.Size = new System.Drawing.Size(78, 21);
			this.chkBluetooth.TabIndex = 6;
			this.chkBluetooth.Text = "Bluetooth";
			this.chkBluetooth.CheckStateChanged += new System.EventHandler(this.chkBluetooth_CheckStateChanged);
			// 
			// chkWiFi
			// 
			this.chkWiFi.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.chkWiFi.Location = new System.Drawing.Point(16, 31);
			this.chkWiFi.Name = "chkWiFi";
			this.chkWiFi.Size = new System.Drawing.Size(51, 21);
			this.chkWiFi.TabIndex = 5;
			this.chkWiFi.Text = "WiFi";
			this.chkWiFi.CheckStateChanged += new System.EventHandler(this.chkWiFi_CheckStateChanged);
			// 
			// tbxDeviceID
			// 
			this.tbxDeviceID.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.tbxDeviceID.Location = new System.Drawing.Point(68, 6);
			this.tbxDeviceID.Name = "tbxDeviceID";
			this.tbxDeviceID.ReadOnly = true;
			this.tbxDeviceID.Size = new System.Drawing.Size(127, 19);
			this.tbxDeviceID.TabIndex = 3;
			// 
			// label1
			// 
			this.label1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label1.Location = new System.Drawing.Point(14, 9);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(48, 14);
			this.label1.Text = "DeviceID";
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
			this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Releases the service when the form closes and nulls it, so any event that arrives later
		/// does nothing.
		/// </summary>
		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if(sysService != null)
			{
				sysService.Dispose(); sysService = null;
			}
		}

		/// <summary>
		/// Loads the suspend timeout, backlight timeout and backlight brightness for mode 0 or 1
		/// into the three spinners, one API read each. The local timeout is reused for all three
		/// reads, so after a failed read the Debug line prints whatever the earlier read left in
		/// it. A spinner fires ValueChanged only when its value actually changes, and that handler
		/// then writes the value back to the same mode.
		/// </summary>
		public void ReadPowerAndBacklightStatus(byte mode)
		{
			if(sysService == null)	return;

			// get suspend timeout value.
			ushort timeout						= 0;
			// On failure a message is shown and the spinner keeps its value, so its change handler
			// writes nothing that was not read.
			result								= sysService.SuspendReadTimeoutValue(mode, ref timeout);
			if(result != SYSSVC_RESULT.SUCCESS)	MessageBox.Show("SuspendReadTimeoutValue : " + result.ToString());
			// The spinner ranges come from the designer: 0 to 1800 here, 0 to 600 for the
			// backlight timeout, and the default 0 to 100 for brightness.
			if(result == SYSSVC_RESULT.SUCCESS)	nudTurnOffDevice.Value	= timeout;
			Debug.WriteLine(string.Format("SuspendReadTimeoutValue mode:{0}, value:{1}", mode, timeout));

			// get timeout value of backlight.
			result								= sysService.BacklightReadTimeoutValue(mode, ref timeout);
			if(result != SYSSVC_RESULT.SUCCESS)	MessageBox.Show("BacklightReadTimeoutValue : " + result.ToString());
			if(result == SYSSVC_RESULT.SUCCESS)	nudTurnOffBacklight.Value	= timeout;
			Debug.WriteLine(string.Format("BacklightReadTimeoutValue mode:{0}, value:{1}", mode, timeout));

			// get brightness value of backlight.
			result								= sysService.BacklightReadBrightness(mode, ref timeout);
			if(result != SYSSVC_RESULT.SUCCESS)	MessageBox.Show("BacklightReadBrightness : " + result.ToString());
			if(result == SYSSVC_RESULT.SUCCESS)	nudBacklightBrightness.Value	= timeout;
			Debug.WriteLine(string.Format("BacklightReadBrightness mode:{0}, value:{1}", mode, timeout));
		}

		/// <summary>
		/// Sends the checkbox state to the WLAN radio as 1 or 0 and shows a wait cursor during the
		/// call. The box keeps its new state whether or not the call succeeds.
		/// </summary>
		private void chkWiFi_CheckStateChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			bool enable							= this.chkWiFi.Checked;

			Cursor.Current						= System.Windows.Forms.Cursors.WaitCursor;
			result								= sysService.SetWirelessDevicesPowerState(WIRELESS_DEVICE_WLAN, (enable ? 1 : 0));
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("SetWirelessDevicesPowerState : " + result.ToString());
			}
			else
			{
				_Native.Utils.PlaySound("\\Windows\\Success.wav");
			}
			Cursor.Current						= System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Same flow as chkWiFi_CheckStateChanged, for the Bluetooth radio.
		/// </summary>
		private void chkBluetooth_CheckStateChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			bool enable							= this.chkBluetooth.Checked;

			Cursor.Current						= System.Windows.Forms.Cursors.WaitCursor;
			result								= sysService.SetWirelessDevicesPowerState(WIRELESS_DEVICE_BLUETOOTH, (enable ? 1 : 0));
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("SetWirelessDevicesPowerState : " + result.ToString());
			}
			else
			{
				_Native.Utils.PlaySound("\\Windows\\Success.wav");
			}
			Cursor.Current						= System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Turns the vibrator on or off. The constructor never reads the vibrator's state, so the
		/// box always starts unchecked whatever the device is doing.
		/// </summary>
		private void chkVibrator_CheckStateChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			bool enable							= this.chkVibrator.Checked;

			Cursor.Current						= System.Windows.Forms.Cursors.WaitCursor;
			result								= sysService.SetVibratorEnable(enable);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("SetVibratorEnable : " + result.ToString());
			}
			else
			{
				_Native.Utils.PlaySound("\\Windows\\Success.wav");
			}
			Cursor.Current						= System.Windows.Forms.Cursors.Default;
		}

		/// <summary>
		/// Turns the flashlight on or off; like the vibrator box, it starts unchecked because no
		/// initial state is read.
		/// </summary>
		private void chkFlashLight_CheckStateChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			bool enable							= this.chkFlashLight.Checked;

			Cursor.Current						= System.Windows.Forms.Cursors.WaitCursor;
			result								= sysService.EnableFlashLight(enable);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("EnableFlashLight : " + result.ToString());
			}
			else
			{
				_Native.Utils.PlaySound("\\Windows\\Success.wav");
			}
			Cursor.Current						= System.Windows.Forms.Cursors.Default;
		}

		private void cbxMode_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			// On battery : 0
			// On external : 1
			byte mode							= (byte)(this.cbxMode.SelectedIndex == 0 ? 0 : 1);
			ReadPowerAndBacklightStatus(mode);
		}

		/// <summary>
		/// Maps combo index 0, 1 and 2 to lower case, numeric and upper case, the reverse of the
		/// constructor's switch, then writes that status. Any other index leaves keypadStatus
		/// unchanged and sends it as it is. A successful write plays no sound.
		/// </summary>
		private void cbxKeypadStatus_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)					return;

			switch(this.cbxKeypadStatus.SelectedIndex)
			{
				case 0 : // KEY_LOWER_CASE : 키패드 입력시 문자키 상태 : 소문자
					this.keypadStatus						= KBD_STATUS.KEY_LOWER_CASE;
					break;
			
				case 1 :// KEY_NUMERIC : 키패드 입력시 문자키 항상 숫자키
					this.keypadStatus						= KBD_STATUS.KEY_NUMERIC;
					break;

				case 2 :// KEY_UPPER_CASE : 키패드 입력시 문자키 상태 : 대문자
					this.keypadStatus						= KBD_STATUS.KEY_UPPER_CASE;
					break;
			}
			
			result								= sysService.SetKBDStatus(keypadStatus);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("SetKBDStatus : " + result.ToString());
			}
		}

		/// <summary>
		/// Writes the suspend timeout for the mode currently chosen in cbxMode. The decimal spinner
		/// value fits in a ushort because its range is 0 to 1800; for example, 300 is sent as 300.
		/// </summary>
		private void nudTurnOffDevice_ValueChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			// On battery : 0
			// On external : 1
			byte mode							= (byte)(this.cbxMode.SelectedIndex == 0 ? 0 : 1);
			ushort value						= (ushort)this.nudTurnOffDevice.Value;

			result								= sysService.SuspendWriteTimeoutValue(mode, value);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("SuspendWriteTimeoutValue : " + result.ToString());
			}
		}

		/// <summary>
		/// Same pattern for the backlight timeout, whose spinner range is 0 to 600.
		/// </summary>
		private void nudTurnOffBacklight_ValueChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)	return;

			// On battery : 0
			// On external : 1
			byte mode							= (byte)(this.cbxMode.SelectedIndex == 0 ? 0 : 1);
			ushort value						= (ushort)this.nudTurnOffBacklight.Value;

			result								= sysService.BacklightWriteTimeoutValue(mode, value);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("BacklightWriteTimeoutValue : " + result.ToString());
			}
		}

		/// <summary>
		/// Same pattern for the backlight brightness, limited by the spinner's default range of 0
		/// to 100.
		/// </summary>
		private void nudBacklightBrightness_ValueChanged(object sender, System.EventArgs e)
		{
			if(sysService == null)					return;

			// On battery : 0
			// On external : 1
			byte mode							= (byte)(this.cbxMode.SelectedIndex == 0 ? 0 : 1);
			ushort value						= (ushort)this.nudBacklightBrightness.Value;

			result								= sysService.BacklightWriteBrightness(mode, value);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("BacklightWriteBrightness : " + result.ToString());
			}
		}

		/// <summary>
		/// Passes the request straight to the API with no sound or message, unlike the setter
		/// handlers.
		/// </summary>
		private void btnSoftReset_Click(object sender, System.EventArgs e)
		{
			if(sysService == null)					return;

			sysService.SoftReset();
		}

		private void btnEnterSuspendState_Click(object sender, System.EventArgs e)
		{
			if(sysService == null)					return;

			sysService.EnterSuspendState();
		}

		/// <summary>
		/// Re-reads the hardware options into hwOptions and lists twelve of them, showing
		/// "Available" for each or "---" where the value is NONE. The radio checkboxes keep the
		/// enabled state set by the constructor.
		/// </summary>
		private void btnHWOptions_Click(object sender, System.EventArgs e)
		{
			if(sysService == null)					return;

			result								= sysService.GetHardwareOptions(ref hwOptions);
			if(result != SYSSVC_RESULT.SUCCESS)
			{
				_Native.Utils.PlaySound("\\Windows\\Fail.wav");
				MessageBox.Show("GetHardwareOptions : " + result.ToString());
				return;
			}

			{
				_Native.Utils.PlaySound("\\Windows\\Success.wav");

				{
					string msg						= string.Empty;
					msg								+= string.Format("Barcode : {0}\r\n", hwOptions.Barcode == HW_TYPE_BARCODE.NONE ? "---" : "Available");
					msg								+= string.Format("Bluetooth : {0}\r\n", hwOptions.Bluetooth == HW_TYPE_BLUETOOTH.NONE ? "---" : "Available");
					msg								+= string.Format("Camera : {0}\r\n", hwOptions.Camera == HW_TYPE_CAM.NONE ? "---" : "Available");
					msg								+= string.Format("FingerPrint : {0}\r\n", hwOptions.FingerPrint == HW_TYPE_FINGERPRINT.NONE ? "---" : "Available");
					msg								+= string.Format("GPS : {0}\r\n", hwOptions.GPS == HW_TYPE_GPS.NONE ? "---" : "Available");
					msg								+= string.Format("RFID HF : {0}\r\n", hwOptions.HF == HW_TYPE_HF.NONE ? "---" : "Available");
					msg								+= string.Format("Modem : {0}\r\n", hwOptions.Modem == HW_TYPE_MODEM.NONE ? "---" : "Available");
					msg								+= string.Format("MSR : {0}\r\n", hwOptions.MSR == HW_TYPE_MSR.NONE ? "---" : "Available");
					msg								+= string.Format("Printer : {0}\r\n", hwOptions.Printer == HW_TYPE_PRINTER.NONE ? "---" : "Available");
					msg								+= string.Format("SmartCard : {0}\r\n", hwOptions.SmartCard == HW_TYPE_SMARTCARD.NONE ? "---" : "Available");
					msg								+= string.Format("RFID UHF : {0}\r\n", hwOptions.UHF == HW_TYPE_UHF.NONE ? "---" : "Available");
					msg								+= string.Format("WiFi : {0}\r\n", hwOptions.WLAN == HW_TYPE_WLAN.NONE ? "---" : "Available");
					MessageBox.Show(msg);
				}
			}
		}

	}
}
