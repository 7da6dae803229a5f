// Form1.cs
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;
using NRfidApi ;

namespace RFID_Read
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Window title. Program passes it to FindWindow to detect an instance that is already
		/// running, so changing it changes that check.
		/// </summary>
		public const string title = "RFID ReadExample";
		
        private System.Windows.Forms.MainMenu mainMenu1;
        /// <summary>
        /// The one reader object, shared by the constructor, the closing handler, the callback and
        /// both worker methods. The closing handler sets it back to null.
        /// </summary>
        public static NRfidApi.RfidApi rfid = null;
        private System.Windows.Forms.ListBox listBox1;
        private System.Windows.Forms.Button btnSynchronousRead;
        private System.Windows.Forms.Button btnAsynchronousRead;
        /// <summary>
        /// Created by the callback-mode worker and closed and cleared at its end. The callback sets
        /// it to release the worker's WaitOne, and both sides touch it only under lock(this).
        /// </summary>
        public static System.Threading.AutoResetEvent eventDone = null;
        /// <summary>
        /// Busy flag. The start methods set it on the UI thread before queueing a worker, and the
        /// worker clears it when done, so only one read sequence is queued at a time.
        /// </summary>
        public static bool isRunning = false;
        /// <summary>
        /// These Checked, Ptr and Count fields copy the checkboxes and numeric controls. The worker
        /// threads read the fields instead of the controls themselves.
        /// </summary>
        public static bool TidChecked = true;
        /// <summary>
        /// The limits set in InitializeComponent keep pointers in 0..255 and counts in 1..255.
        /// These fields start at 0 until the constructor copies the control values.
        /// </summary>
        public static uint TidPtr = 0;
        public static uint TidCount = 0;
        public static bool EpcChecked = true;
        public static uint EpcPtr = 0;
        public static uint EpcCount = 0;
        public static bool UserChecked = true;
        public static uint UserPtr = 0;
        public static uint UserCount = 0;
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

		private System.ComponentModel.IContainer components = null;

		public Form1()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.Text = title;

			MinimizeBox = false;
			MaximizeBox = false;

			// IsWinCE is true whenever the OS minor version is not 2. On those devices the menu is
			// removed and the list is moved to the top-left corner.
			if(_Native.Utils.IsWinCE)
			{	// Remove Menus if it's CE Device
				Menu = null;

				// Adjust Layout
				listBox1.Location = new System.Drawing.Point(0, 0);
			}

			// Create RFID Class
			rfid = new NRfidApi.RfidApi();
			
			//
			// Step 0. Power ON 
			//
			RFID_RESULT result = rfid.PowerOn();
			if(result != RFID_RESULT.RFID_API_SUCCESS)
			{
				System.Windows.Forms.MessageBox.Show("PowerOn : " + result.ToString());
                // Exit does not stop the constructor, so it returns here itself.
                System.Windows.Forms.Application.Exit();
                return;
            }
			
			//
			// Step 1. Open RFID Reader
			//
			result = rfid.Open();
			// Power-on succeeded by this point, so a failed Open powers the reader off again
			// before exiting.
			if(result != RFID_RESULT.RFID_API_SUCCESS)
			{
				// Power Off (for safe)
				rfid.PowerOff();
				
				System.Windows.Forms.MessageBox.Show("Open : " + result.ToString());
                System.Windows.Forms.Application.Exit();
                return;
            }

			//
			// Set callback function
			//
			rfid.SetCallback(new NRfidApi.RfidCallbackProc(this.rfidCallbackProc));

			//
			// Initialize values
			//
			chkTID.Checked = true;
			chkEPC.Checked = true;
			chkUSER.Checked = true;

			// InitializeComponent sets each Value before attaching its ValueChanged handler, so no
			// handler has copied the values yet and they are copied here once. Example: TidCount
			// 2, EpcPtr 2, EpcCount 6, UserCount 4, and TidPtr and UserPtr 0.
			TidPtr = (uint)nudTidPtr.Value;
			TidCount = (uint)nudTidCount.Value;
			EpcPtr = (uint)nudEpcPtr.Value;
			EpcCount = (uint)nudEpcCount.Value;
			UserPtr = (uint)nudUserPtr.Value;
			UserCount = (uint)nudUserCount.Value;
		}

        /// <summary>
        /// Stops and closes the reader only if it reports itself open, then drops the shared
        /// reference.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
			if(rfid != null) 
			{
				if(rfid.IsOpen())
				{
					//
					// Step 5. Stop RFID Reader
					//
					rfid.Stop();

					//
					// Step 6. Close RFID Reader
					//
					rfid.Close();
				}
				rfid = null;
			}
		}
		
		/// <summary>
		/// Keeps the TID flag in step with its checkbox and enables the bank's Ptr and Count inputs
		/// only while it is checked. The EPC and USER handlers below do the same for their banks.
		/// </summary>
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
		/// InitializeComponent wires this handler to all six numeric controls, so it recopies every
		/// pointer and count whichever one changed.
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

		/// <summary>
		/// Library callback for reads started without waiting. GetResult fills a 1024-character
		/// buffer, and the text before the first NUL is the result. An "OK" result returns without
		/// signalling, so the worker keeps waiting. Any other text releases the worker and is added
		/// to the list.
		/// </summary>
		public void rfidCallbackProc(RFIDCALLBACKDATA cbData)
		{
			// The buffer is filled with NULs first, so IndexOf('\0') finds where the returned text
			// ends.
			string str = new string('\0', 1024);
			string tempStr = string.Empty;

	        rfid.GetResult(str, cbData.CallbackType, cbData.wParam, cbData.lParam);

            tempStr = str.Substring(0, str.IndexOf('\0'));

            System.Diagnostics.Debug.WriteLine("readData : " + tempStr);

			if(tempStr.Equals("OK"))
				return;

			//
			// WaitOne end
			//
			lock(this)
			{
				// eventDone is null when no callback-mode worker is waiting, for example after a
				// synchronous read or once the worker has closed it. In that case nothing is
				// signalled.
				if(eventDone != null) eventDone.Set();
			}
			// Runs on whatever thread the library calls back on, so it reaches listBox1 through
			// BeginInvoke, as the worker methods do.
			this.BeginInvoke(new delegateAddString(AddString), new object[]{"async data : " + tempStr});

			return;
		}

		/// <summary>
		/// Runs on the UI thread through BeginInvoke. Selecting the last item scrolls the list to
		/// the newest entry.
		/// </summary>
		public void AddString(string str)
		{
		    listBox1.Items.Add(str);
		    listBox1.SelectedIndex = listBox1.Items.Count - 1;
		}

		public delegate void delegateAddString(string str);
		
		/// <summary>
		/// Worker for the callback mode: reads each checked bank in turn, TID then EPC then USER,
		/// and blocks on eventDone until the callback reports a result; a bank whose ReadMemBank
		/// fails is listed and not waited for.
		/// </summary>
		public void asyncReadWaitCallbackProc(Object obj)
		{
			RFID_RESULT result = RFID_RESULT.RFID_API_UNDEFINED_ERROR;
			// Set again here, though asynchronousRead has already set it before queueing this
			// method.
			isRunning = true;

			// The event starts unsignalled, so each WaitOne blocks until a callback arrives. Being
			// auto-reset, each Set releases one wait and then resets for the next bank.
			if(eventDone == null)
				eventDone = new AutoResetEvent(false);


            // Both workers set the same OperationTime before their reads.
            rfid.OperationTime = 2;

			if(TidChecked)
			{
				//
				// Step 21. Start RFID Reader
				//
				result = rfid.ReadMemBank(false, MEM_BANK.RFID_18K6C_MEM_BANK_TID, TidPtr, TidCount, false, null, null);
				if(result != RFID_RESULT.RFID_API_SUCCESS)
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"ReadMemBank : " + result.ToString()});

				if(result == RFID_RESULT.RFID_API_SUCCESS)
					eventDone.WaitOne();
	
				// Gives up the rest of the time slice before the next bank is started.
				Thread.Sleep(0);
			}

			if(EpcChecked)
			{
				//
				// Step 21. Start RFID Reader
				//
				result = rfid.ReadMemBank(false, MEM_BANK.RFID_18K6C_MEM_BANK_EPC, EpcPtr, EpcCount, false, null, null);
				if(result != RFID_RESULT.RFID_API_SUCCESS)
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"ReadMemBank : " + result.ToString()});

				if(result == RFID_RESULT.RFID_API_SUCCESS)
					eventDone.WaitOne();
	
				Thread.Sleep(0);
			}

			if(UserChecked)
			{
				//
				// Step 21. Start RFID Reader
				//
				result = rfid.ReadMemBank(false, MEM_BANK.RFID_18K6C_MEM_BANK_USER, UserPtr, UserCount, false, null, null);
				if(result != RFID_RESULT.RFID_API_SUCCESS)
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"ReadMemBank : " + result.ToString()});

				//
				// WaitOne
				//
				if(result == RFID_RESULT.RFID_API_SUCCESS)
					eventDone.WaitOne();
			}

			// The event is closed and cleared so the next run creates a fresh one and stray
			// callbacks after this point find it null; the callback checks it under the same lock.
			lock(this)
			{
				if(eventDone != null)
				{
					//
					// Close event
					//
					eventDone.Close();
					eventDone = null;
				}
			}

			isRunning = false;
		}

		public void syncReadWaitCallbackProc(Object obj)
		{
			// One NUL-filled buffer is passed to all three blocking reads. After each successful
			// read, the text up to the first NUL is listed.
			string str = new string('\0', 1024);
			string tempStr = string.Empty;

			RFID_RESULT result = RFID_RESULT.RFID_API_UNDEFINED_ERROR;
			isRunning = true;

            rfid.OperationTime = 2;

			if(TidChecked)
			{
				//
				// Step 21. Start RFID Reader
				//
				result = rfid.ReadMemBank(true, MEM_BANK.RFID_18K6C_MEM_BANK_TID, TidPtr, TidCount, false, null, str);
				// Success lists the data and failure lists the result code. Both go through
				// BeginInvoke because this runs on a thread-pool thread.
				if(result == RFID_RESULT.RFID_API_SUCCESS)
				{
					tempStr = str.Substring(0, str.IndexOf('\0'));
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"sync data : " + tempStr});
				}
				else
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"ReadMemBank : " + result.ToString()});
			}

			if(EpcChecked)
			{
				//
				// Step 21. Start RFID Reader
				//
				result = rfid.ReadMemBank(true, MEM_BANK.RFID_18K6C_MEM_BANK_EPC, EpcPtr, EpcCount, false, null, str);
				if(result == RFID_RESULT.RFID_API_SUCCESS)
				{
					tempStr = str.Substring(0, str.IndexOf('\0'));
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"sync data : " + tempStr});
				}
				else
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"ReadMemBank : " + result.ToString()});
			}

			if(UserChecked)
			{
				//
				// Step 21. Start RFID Reader
				//
				result = rfid.ReadMemBank(true, MEM_BANK.RFID_18K6C_MEM_BANK_USER, UserPtr, UserCount, false, null, str);
				if(result == RFID_RESULT.RFID_API_SUCCESS)
				{
					tempStr = str.Substring(0, str.IndexOf('\0'));
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"sync data : " + tempStr});
				}
				else
					this.BeginInvoke(new delegateAddString(AddString), new object[]{"ReadMemBank : " + result.ToString()});
			}
			
			// Cleared once all checked banks are done, so the next button click can queue another
			// worker.
			isRunning = false;
		}

		/// <summary>
		/// Always returns true, whether or not a worker was queued. A click while a read is running
		/// does nothing.
		/// </summary>
		public bool synchronousRead()
		{
			//
			// Step 21. Start RFID Reader
			//
			// The flag is set here, on the UI thread, so a second click cannot queue another
			// worker before this one starts.
			if(!isRunning)
			{
				isRunning = true;
				ThreadPool.QueueUserWorkItem(new WaitCallback(this.syncReadWaitCallbackProc));
			}
			
			return true;
		}
		
		/// <summary>
		/// Uses the same isRunning flag as synchronousRead, so neither mode can start while a read
		/// from the other is still running.
		/// </summary>
		public bool asynchronousRead()
		{
			//
			// Step 21. Start RFID Reader
			//
			if(!isRunning)
			{
				isRunning = true;
				ThreadPool.QueueUserWorkItem(new WaitCallback(this.asyncReadWaitCallbackProc));
			}

			return true;
		}

		private void btnSynchronousRead_Click(object sender, System.EventArgs e)
		{
			synchronousRead();
		}

		private void btnAsynchronousRead_Click(object sender, System.EventArgs e)
		{
			asynchronousRead();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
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
            this.chkTID.Location = new System.Drawing.Point(29, 129);
            this.chkTID.Name = "chkTID";
            this.chkTID.Size = new System.Drawing.Size(58, 23);
            this.chkTID.TabIndex = 3;
            this.chkTID.Text = "TID";
            this.chkTID.CheckStateChanged += new System.EventHandler(this.chkTID_CheckStateChanged);
            // 
            // chkEPC
            // 
            this.chkEPC.Location = new System.Drawing.Point(29, 160);
            this.chkEPC.Name = "chkEPC";
            this.chkEPC.Size = new System.Drawing.Size(56, 23);
            this.chkEPC.TabIndex = 4;
            this.chkEPC.Text = "EPC";
            this.chkEPC.CheckStateChanged += new System.EventHandler(this.chkEPC_CheckStateChanged);
            // 
            // chkUSER
            // 
            this.chkUSER.Location = new System.Drawing.Point(29, 190);
            this.chkUSER.Name = "chkUSER";
            this.chkUSER.Size = new System.Drawing.Size(64, 23);
            this.chkUSER.TabIndex = 5;
            this.chkUSER.Text = "USER";
            this.chkUSER.CheckStateChanged += new System.EventHandler(this.chkUSER_CheckStateChanged);
            // 
            // nudTidPtr
            // 
            this.nudTidPtr.Location = new System.Drawing.Point(96, 129);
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
            this.nudTidCount.Location = new System.Drawing.Point(153, 129);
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
            this.nudEpcCount.Location = new System.Drawing.Point(153, 159);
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
            this.nudEpcPtr.Location = new System.Drawing.Point(96, 159);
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
            this.nudUserCount.Location = new System.Drawing.Point(153, 189);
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
            this.nudUserPtr.Location = new System.Drawing.Point(96, 189);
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
            this.label1.Location = new System.Drawing.Point(39, 105);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(41, 21);
            this.label1.Text = "Bank";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(102, 105);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(34, 21);
            this.label2.Text = "Ptr";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(154, 105);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(41, 21);
            this.label3.Text = "Count";
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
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
