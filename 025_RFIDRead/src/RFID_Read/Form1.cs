/*
 * Drives an RFID reader from a small form: the constructor powers the reader on, opens it and
 * registers a callback, then each button queues a thread-pool worker that reads the checked TID,
 * EPC and USER banks in that order. The UI handlers keep the static flags, pointers and counts
 * current, and the worker reads them. The sync worker takes each result from the read call itself.
 * The async worker starts a read, then blocks on eventDone until rfidCallbackProc sets it. Results
 * reach the list box only through BeginInvoke to AddString, and isRunning keeps two runs from
 * overlapping.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;
using System.Threading;
using NRfidApi;
using _Native;

namespace RFID_Read
{
	public class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Shared reader handle; Form1_Closing sets it to null, and both click handlers then return
		/// early.
		/// </summary>
		public static RfidApi rfid = null;
		/// <summary>
		/// Created by the async worker, set by the callback, then closed and nulled by the worker;
		/// both sides touch it under lock(this).
		/// </summary>
		public static AutoResetEvent eventDone = null;
		public const string title = "RFID SequentialReadingExample";
		/// <summary>
		/// Guards against queueing a second read while one is running; the click sets it before
		/// queueing, so two quick clicks cannot both pass the check.
		/// </summary>
		public static bool isRunning = false;
		/// <summary>
		/// Each bank's Checked, Ptr and Count fields are read when that bank's step starts, so
		/// edits made during a run affect banks not yet read.
		/// </summary>
		public static bool TidChecked = true;
		public static uint TidPtr = 0;
		public static uint TidCount = 0;
		public static bool EpcChecked = true;
		public static uint EpcPtr = 0;
		public static uint EpcCount = 0;
		public static bool UserChecked = true;
		public static uint UserPtr = 0;
		public static uint UserCount = 0;
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.ListBox listBox1;
		private System.Windows.Forms.Button btnSynchronousRead;
		private System.Windows.Forms.Button btnAsynchronousRead;
		private System.Windows.Forms.CheckBox chkTID;
		private System.Windows.Forms.CheckBox chkEPC;
		private System.Windows.Forms.CheckBox chkUSER;
		private System.Windows.Forms.NumericUpDown nudTidPtr;
		private System.Windows.Forms.NumericUpDown nudTidCount;
		private System.Windows.Forms.NumericUpDown nudEpcCount;
		private System.Windows.Forms.NumericUpDown nudEpcPtr;
		private System.Windows.Forms.NumericUpDown nudUserCount;
		private System.Windows.Forms.NumericUpDown nudUserPtr;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.NumericUpDown nudOperationTime;
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// On a PowerOn or Open failure the constructor shows a message box and returns early, so
		/// it skips the callback and the field setup below.
		/// </summary>
		public Form1()
		{
			InitializeComponent();

			// have to change title name
			this.Text = title;
			MinimizeBox = false;
			MaximizeBox = false;

			// Utils.IsWinCE is true whenever the OS minor version is not 2; on that platform the
			// menu is dropped and the list moves to the top.
			if (Utils.IsWinCE) {
				Menu = null;
				listBox1.Location = new System.Drawing.Point(0, 0);
			}

			// create instance
			rfid = new RfidApi();

			// power on
			RFID_RESULT ret = rfid.PowerOn();
			if (ret != RFID_RESULT.RFID_API_SUCCESS) {
				MessageBox.Show("PowerOn : " + ret.ToString());
				return;
			}

			// open api
			ret = rfid.Open();
			if (ret != RFID_RESULT.RFID_API_SUCCESS) {
				// Undoes the successful PowerOn, so a failed Open leaves the reader powered off.
				rfid.PowerOff();
				MessageBox.Show("Open : " + ret.ToString());
				return;
			}

			// register callback function
			rfid.SetCallback(new RfidCallbackProc(rfidCallbackProc));

			// initialize
			chkTID.Checked = true;
			chkEPC.Checked = true;
			chkUSER.Checked = true;
			// The designer sets spinner values before attaching ValueChanged, so the defaults (TID
			// 0/2, EPC 2/6, USER 0/4) must be copied here by hand.
			TidPtr = (uint)nudTidPtr.Value;
			TidCount = (uint)nudTidCount.Value;
			EpcPtr = (uint)nudEpcPtr.Value;
			EpcCount = (uint)nudEpcCount.Value;
			UserPtr = (uint)nudUserPtr.Value;
			UserCount = (uint)nudUserCount.Value;
			// Changing the value from the designer's 4 to 3 fires nudOperationTime_ValueChanged,
			// which pushes 3 into rfid.OperationTime.
			nudOperationTime.Value = 3;
		}

		/// <summary>
		/// Stop, Close and PowerOff run only if the reader is open; rfid is nulled in either case.
		/// </summary>
		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (rfid != null) {
				if (rfid.IsOpen()) {
					rfid.Stop();
					rfid.Close();
					rfid.PowerOff();
				}
				rfid = null;
			}
		}

		private void chkTID_CheckStateChanged(object sender, System.EventArgs e)
		{
			TidChecked = chkTID.Checked;
			nudTidPtr.Enabled = chkTID.Checked;
			nudTidCount.Enabled = chkTID.Checked;
		}

		private void chkEPC_CheckStateChanged(object sender, System.EventArgs e)
		{
			EpcChecked = chkEPC.Checked;
			nudEpcPtr.Enabled = chkEPC.Checked;
			nudEpcCount.Enabled = chkEPC.Checked;
		}

		private void chkUSER_CheckStateChanged(object sender, System.EventArgs e)
		{
			UserChecked = chkUSER.Checked;
			nudUserPtr.Enabled = chkUSER.Checked;
			nudUserCount.Enabled = chkUSER.Checked;
		}

		/// <summary>
		/// All six spinners share this handler, so it re-reads every pointer and count whichever
		/// one changed.
		/// </summary>
		private void nudTidPtr_ValueChanged(object sender, System.EventArgs e)
		{
			TidPtr = (uint)nudTidPtr.Value;
			TidCount = (uint)nudTidCount.Value;
			EpcPtr = (uint)nudEpcPtr.Value;
			EpcCount = (uint)nudEpcCount.Value;
			UserPtr = (uint)nudUserPtr.Value;
			UserCount = (uint)nudUserCount.Value;
		}

		private void nudOperationTime_ValueChanged(object sender, System.EventArgs e)
		{
			if (rfid != null) {
				rfid.OperationTime = (uint)nudOperationTime.Value;
			}
		}

		// return the notification about events
		public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
		{
			// GetResult fills this 1024-character NUL buffer, and the text is cut at the first
			// NUL.
			string readData = new string (new char[1024]);
			string result = string.Empty;

			// get result string
			rfid.GetResult(readData, cbData.CallbackType, cbData.wParam, cbData.lParam);

			// display about asynchronous command result
			result = readData.Substring(0, readData.IndexOf('\0'));
			Debug.WriteLine("readData : " + result);
			// An "OK" result returns here, so it neither wakes the worker nor shows in the list.
			if (result.Equals("OK"))
				return; // ignore
			// Only an async-read callback wakes the worker, whatever text it carries.
			// The lock keeps the worker from closing eventDone between the check and Set.
			if (cbData.CallbackType == RFID_CALLBACK_TYPE.RFID_CALLBACK_ASYNC_READ) { // done
				lock (this) {
					if (eventDone != null)
						eventDone.Set();
				}
			}

			// Every result except "Success" is logged, including read data, through BeginInvoke as
			// the workers do, whatever thread the library calls back on.
			if (!result.Equals("Success"))
				BeginInvoke(new delegateAddString(AddString), new object[] { "async data : " + result });
		}

		// used window message
		public delegate void delegateAddString(string str);
		/// <summary>
		/// Runs on the UI thread; selecting the last item scrolls the list to it.
		/// </summary>
		public void AddString(string str)
		{
			listBox1.Items.Add(str);
			listBox1.SelectedIndex = listBox1.Items.Count - 1; // scroll to end
		}

		/// <summary>
		/// For each checked bank, it starts a read and waits for the callback before the next bank;
		/// isRunning is already true from the click.
		/// </summary>
		public void asyncReadWaitCallbackProc(object obj)
		{
			RFID_RESULT ret = RFID_RESULT.RFID_API_INVALID_PARAMETER;

			isRunning = true;
			if (eventDone == null)
				eventDone = new AutoResetEvent(false);

			// UHF read EPC target tag data
			if (TidChecked) {
				// The async worker passes false and a null buffer, while the sync worker passes
				// true and readData; here the text arrives through rfidCallbackProc.
				ret = rfid.ReadMemBank(false, MEM_BANK.TID, TidPtr, TidCount, false, null, null);
				if (ret != RFID_RESULT.RFID_API_SUCCESS) {
					BeginInvoke(new delegateAddString(AddString), new object[] { "ReadMemBank : " + ret.ToString() });
				}
				// Only a read that started brings an async-read callback to wait for.
				if (ret == RFID_RESULT.RFID_API_SUCCESS)
					eventDone.WaitOne();
				// Sleep(0) yields the rest of the time slice before the next bank starts.
				Thread.Sleep(0);
			}
			if (EpcChecked) {
				ret = rfid.ReadMemBank(false, MEM_BANK.EPC, EpcPtr, EpcCount, false, null, null);
				if (ret != RFID_RESULT.RFID_API_SUCCESS) {
					BeginInvoke(new delegateAddString(AddString), new object[] { "ReadMemBank : " + ret.ToString() });
				}
				if (ret == RFID_RESULT.RFID_API_SUCCESS)
					eventDone.WaitOne();
				Thread.Sleep(0);
			}
			if (UserChecked) {
				ret = rfid.ReadMemBank(false, MEM_BANK.USER, UserPtr, UserCount, false, null, null);
				if (ret != RFID_RESULT.RFID_API_SUCCESS) {
					BeginInvoke(new delegateAddString(AddString), new object[] { "ReadMemBank : " + ret.ToString() });
				}
				if (ret == RFID_RESULT.RFID_API_SUCCESS)
					eventDone.WaitOne();
			}

			// Same lock as the callback, so a late callback sees either a live event or null.
			lock (this) {
				if (eventDone != null) {
					eventDone.Close();
					eventDone = null;
				}
			}
			isRunning = false;
		}

		public void syncReadWaitCallbackProc(object obj)
		{
			RFID_RESULT ret = RFID_RESULT.RFID_API_INVALID_PARAMETER;
			// One buffer is reused by all three reads, and each result is cut at its first NUL.
			string readData = new string(new char[1024]);
			string result = string.Empty;

			isRunning = true;
			// UHF read EPC target tag data
			if (TidChecked) {
				ret = rfid.ReadMemBank(true, MEM_BANK.TID, TidPtr, TidCount, false, null, readData);
				if (ret == RFID_RESULT.RFID_API_SUCCESS) {
					result = readData.Substring(0, readData.IndexOf('\0'));
					BeginInvoke(new delegateAddString(AddString), new object[] { "sync data : " + result });
				} else {
					BeginInvoke(new delegateAddString(AddString), new object[] { "ReadMemBank : " + ret.ToString() });
				}
			}
			if (EpcChecked) {
				ret = rfid.ReadMemBank(true, MEM_BANK.EPC, EpcPtr, EpcCount, false, null, readData);
				if (ret == RFID_RESULT.RFID_API_SUCCESS) {
					result = readData.Substring(0, readData.IndexOf('\0'));
					BeginInvoke(new delegateAddString(AddString), new object[] { "sync data : " + result });
				} else {
					BeginInvoke(new delegateAddString(AddString), new object[] { "ReadMemBank : " + ret.ToString() });
				}
			}
			if (UserChecked) {
				ret = rfid.ReadMemBank(true, MEM_BANK.USER, UserPtr, UserCount, false, null, readData);
				if (ret == RFID_RESULT.RFID_API_SUCCESS) {
					result = readData.Substring(0, readData.IndexOf('\0'));
					BeginInvoke(new delegateAddString(AddString), new object[] { "sync data : " + result });
				} else {
					BeginInvoke(new delegateAddString(AddString), new object[] { "ReadMemBank : " + ret.ToString() });
				}
			}
			isRunning = false;
		}

		/// <summary>
		/// The check and set run on the UI thread, and the worker clears the flag when it ends, so
		/// a click during any run (sync or async) queues nothing. The method always returns true.
		/// </summary>
		public bool synchronousRead()
		{
			if (isRunning == false) {
				isRunning = true;
				ThreadPool.QueueUserWorkItem(new WaitCallback(syncReadWaitCallbackProc));
			}
			return true;
		}

		public bool asynchronousRead()
		{
			if (isRunning == false) {
				isRunning = true;
				ThreadPool.QueueUserWorkItem(new WaitCallback(asyncReadWaitCallbackProc));
			}
			return true;
		}

		/// <summary>
		/// Clears the list, then queues a sync run unless one is already running.
		/// </summary>
		private void btnSynchronousRead_Click(object sender, System.EventArgs e)
		{
			if (rfid == null)
				return;

			// clear
			listBox1.Items.Clear();

			// synchronous command
			synchronousRead();
		}

		private void btnAsynchronousRead_Click(object sender, System.EventArgs e)
		{
			if (rfid == null)
				return;

			// clear
			listBox1.Items.Clear();

			// asynchronous command
			asynchronousRead();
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

		/// <summary>
		/// Spinner limits: pointers 0–255, counts 1–255, operation time 0–60 starting at 4; each
		/// ValueChanged handler is attached after its initial Value.
		/// </summary>
		private void InitializeComponent()
		{
			this.mainMenu1 = new System.Windows.Forms.MainMenu();
			this.listBox1 = new System.Windows.Forms.ListBox();
			this.btnSynchronousRead = new System.Windows.Forms.Button();
			this.btnAsynchronousRead = new System.Windows.Forms.Button();
			this.chkTID = new System.Windows.Forms.CheckBox();
			this.chkEPC = new System.Windows.Forms.CheckBox();
			this.chkUSER = new System.Windows.Forms.CheckBox();
			this.nudTidPtr = new System.Windows.Forms.NumericUpDown();
			this.nudTidCount = new System.Windows.Forms.NumericUpDown();
			this.nudEpcCount = new System.Windows.Forms.NumericUpDown();
			this.nudEpcPtr = new System.Windows.Forms.NumericUpDown();
			this.nudUserCount = new System.Windows.Forms.NumericUpDown();
			this.nudUserPtr = new System.Windows.Forms.NumericUpDown();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.nudOperationTime = new System.Windows.Forms.NumericUpDown();
			this.SuspendLayout();
			// 
			// listBox1
			// 
			this.listBox1.Dock = System.Windows.Forms.DockStyle.Top;
			this.listBox1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.listBox1.Location = new System.Drawing.Point(0, 0);
			this.listBox1.Name = "listBox1";
			this.listBox1.Size = new System.Drawing.Size(238, 93);
			this.listBox1.TabIndex = 0;
			// 
			// btnSynchronousRead
			// 
			this.btnSynchronousRead.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnSynchronousRead.Location = new System.Drawing.Point(6, 232);
			this.btnSynchronousRead.Name = "btnSynchronousRead";
			this.btnSynchronousRead.Size = new System.Drawing.Size(110, 35);
			this.btnSynchronousRead.TabIndex = 1;
			this.btnSynchronousRead.Text = "Synchronous Read";
			this.btnSynchronousRead.Click += new System.EventHandler(this.btnSynchronousRead_Click);
			// 
			// btnAsynchronousRead
			// 
			this.btnAsynchronousRead.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnAsynchronousRead.Location = new System.Drawing.Point(122, 232);
			this.btnAsynchronousRead.Name = "btnAsynchronousRead";
			this.btnAsynchronousRead.Size = new System.Drawing.Size(110, 35);
			this.btnAsynchronousRead.TabIndex = 2;
			this.btnAsynchronousRead.Text = "Asynchronous Read";
			this.btnAsynchronousRead.Click += new System.EventHandler(this.btnAsynchronousRead_Click);
			// 
			// chkTID
			// 
			this.chkTID.Location = new System.Drawing.Point(29, 115);
			this.chkTID.Name = "chkTID";
			this.chkTID.Size = new System.Drawing.Size(58, 23);
			this.chkTID.TabIndex = 3;
			this.chkTID.Text = "TID";
			this.chkTID.CheckStateChanged += new System.EventHandler(this.chkTID_CheckStateChanged);
			// 
			// chkEPC
			// 
			this.chkEPC.Location = new System.Drawing.Point(29, 143);
			this.chkEPC.Name = "chkEPC";
			this.chkEPC.Size = new System.Drawing.Size(56, 23);
			this.chkEPC.TabIndex = 4;
			this.chkEPC.Text = "EPC";
			this.chkEPC.CheckStateChanged += new System.EventHandler(this.chkEPC_CheckStateChanged);
			// 
			// chkUSER
			// 
			this.chkUSER.Location = new System.Drawing.Point(29, 171);
			this.chkUSER.Name = "chkUSER";
			this.chkUSER.Size = new System.Drawing.Size(64, 23);
			this.chkUSER.TabIndex = 5;
			this.chkUSER.Text = "USER";
			this.chkUSER.CheckStateChanged += new System.EventHandler(this.chkUSER_CheckStateChanged);
			// 
			// nudTidPtr
			// 
			this.nudTidPtr.Location = new System.Drawing.Point(96, 115);
			this.nudTidPtr.Maximum = new decimal(new int[] {
															   255,
															   0,
															   0,
															   0});
			this.nudTidPtr.Name = "nudTidPtr";
			this.nudTidPtr.Size = new System.Drawing.Size(49, 24);
			this.nudTidPtr.TabIndex = 6;
			this.nudTidPtr.ValueChanged += new System.EventHandler(this.nudTidPtr_ValueChanged);
			// 
			// nudTidCount
			// 
			this.nudTidCount.Location = new System.Drawing.Point(153, 115);
			this.nudTidCount.Maximum = new decimal(new int[] {
																 255,
																 0,
																 0,
																 0});
			this.nudTidCount.Minimum = new decimal(new int[] {
																 1,
																 0,
																 0,
																 0});
			this.nudTidCount.Name = "nudTidCount";
			this.nudTidCount.Size = new System.Drawing.Size(49, 24);
			this.nudTidCount.TabIndex = 7;
			this.nudTidCount.Value = new decimal(new int[] {
															   2,
															   0,
															   0,
															   0});
			this.nudTidCount.ValueChanged += new System.EventHandler(this.nudTidPtr_ValueChanged);
			// 
			// nudEpcCount
			// 
			this.nudEpcCount.Location = new System.Drawing.Point(153, 142);
			this.nudEpcCount.Maximum = new decimal(new int[] {
																 255,
																 0,
																 0,
																 0});
			this.nudEpcCount.Minimum = new decimal(new int[] {
																 1,
																 0,
																 0,
																 0});
			this.nudEpcCount.Name = "nudEpcCount";
			this.nudEpcCount.Size = new System.Drawing.Size(49, 24);
			this.nudEpcCount.TabIndex = 9;
			this.nudEpcCount.Value = new decimal(new int[] {
															   6,
															   0,
															   0,
															   0});
			this.nudEpcCount.ValueChanged += new System.EventHandler(this.nudTidPtr_ValueChanged);
			// 
			// nudEpcPtr
			// 
			this.nudEpcPtr.Location = new System.Drawing.Point(96, 142);
			this.nudEpcPtr.Maximum = new decimal(new int[] {
															   255,
															   0,
															   0,
															   0});
			this.nudEpcPtr.Name = "nudEpcPtr";
			this.nudEpcPtr.Size = new System.Drawing.Size(49, 24);
			this.nudEpcPtr.TabIndex = 8;
			this.nudEpcPtr.Value = new decimal(new int[] {
															 2,
															 0,
															 0,
															 0});
			this.nudEpcPtr.ValueChanged += new System.EventHandler(this.nudTidPtr_ValueChanged);
			// 
			// nudUserCount
			// 
			this.nudUserCount.Location = new System.Drawing.Point(153, 170);
			this.nudUserCount.Maximum = new decimal(new int[] {
																  255,
																  0,
																  0,
																  0});
			this.nudUserCount.Minimum = new decimal(new int[] {
																  1,
																  0,
																  0,
																  0});
			this.nudUserCount.Name = "nudUserCount";
			this.nudUserCount.Size = new System.Drawing.Size(49, 24);
			this.nudUserCount.TabIndex = 11;
			this.nudUserCount.Value = new decimal(new int[] {
																4,
																0,
																0,
																0});
			this.nudUserCount.ValueChanged += new System.EventHandler(this.nudTidPtr_ValueChanged);
			// 
			// nudUserPtr
			// 
			this.nudUserPtr.Location = new System.Drawing.Point(96, 170);
			this.nudUserPtr.Maximum = new decimal(new int[] {
																255,
																0,
																0,
																0});
			this.nudUserPtr.Name = "nudUserPtr";
			this.nudUserPtr.Size = new System.Drawing.Size(49, 24);
			this.nudUserPtr.TabIndex = 10;
			this.nudUserPtr.ValueChanged += new System.EventHandler(this.nudTidPtr_ValueChanged);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(39, 98);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(41, 16);
			this.label1.Text = "Bank";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(102, 98);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(34, 16);
			this.label2.Text = "Ptr";
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(154, 98);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(41, 16);
			this.label3.Text = "Count";
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(20, 206);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(129, 19);
			this.label4.Text = "Operation Time(sec)";
			// 
			// nudOperationTime
			// 
			this.nudOperationTime.Location = new System.Drawing.Point(153, 203);
			this.nudOperationTime.Maximum = new decimal(new int[] {
																	  60,
																	  0,
																	  0,
																	  0});
			this.nudOperationTime.Name = "nudOperationTime";
			this.nudOperationTime.Size = new System.Drawing.Size(49, 24);
			this.nudOperationTime.TabIndex = 19;
			this.nudOperationTime.Value = new decimal(new int[] {
																	4,
																	0,
																	0,
																	0});
			this.nudOperationTime.ValueChanged += new System.EventHandler(this.nudOperationTime_ValueChanged);
			// 
			// Form1
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.AutoScroll = true;
			this.ClientSize = new System.Drawing.Size(238, 270);
			this.Controls.Add(this.nudOperationTime);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.nudUserCount);
			this.Controls.Add(this.nudUserPtr);
			this.Controls.Add(this.nudEpcCount);
			this.Controls.Add(this.nudEpcPtr);
			this.Controls.Add(this.nudTidCount);
			this.Controls.Add(this.nudTidPtr);
			this.Controls.Add(this.chkUSER);
			this.Controls.Add(this.chkEPC);
			this.Controls.Add(this.chkTID);
			this.Controls.Add(this.btnAsynchronousRead);
			this.Controls.Add(this.btnSynchronousRead);
			this.Controls.Add(this.listBox1);
			this.Menu = this.mainMenu1;
			this.Name = "Form1";
			this.Text = "Form1";
			this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
			this.ResumeLayout(false);

		}

	}
}
