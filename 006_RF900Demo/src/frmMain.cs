/*
 * Drives a handheld UHF RFID reader from a single inventory screen. The constructor powers on and
 * opens the reader through RfidApi, registers rfid880ApiCallbackProc and enables menu items
 * according to the hopping mode. Starting a run, by the Start button or a held scan key, queues
 * two thread-pool workers. dequeProc drains the synchronized queue that the callback fills, counts
 * duplicate tags in htTags and updates the ListView through Invoke-marshalled helpers, while
 * elapsedTimeProc ticks a seconds label. Stopping asks the reader to stop; both workers end once
 * the callback sets bStopped, and dequeProc then restores the buttons. Every menu action first
 * stops a running read and polls IsRunning until the reader is idle.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using NRfidApi;
using System.Threading;
using RF900Demo.Properties;

namespace RF900Demo
{
    public class frmMain : System.Windows.Forms.Form
    {
        #region Constants
        /// <summary>
        /// Passed to MyWindowStyle.Set by the constructor.
        /// </summary>
        public static string WindowsName = "UHFDemo";
        #endregion

        #region Form Controls
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.Windows.Forms.MenuItem menuItem4;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Button button3;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label lbNumberOfTags;
        private System.Windows.Forms.MenuItem menuItem5;
        private System.Windows.Forms.MenuItem menuItem6;
        private System.Windows.Forms.MenuItem menuItem7;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label lbElapsedTime;
        private System.Windows.Forms.Label lbNumberOfEvents;
        private System.Windows.Forms.MenuItem menuItem8;
        private System.Windows.Forms.MenuItem menuItem9;
        private System.Windows.Forms.MenuItem menuItem10;
        #endregion

        #region RFID Resources
        /// <summary>
        /// Shared reader handle, set by AllocRfidResources and nulled by ReleaseRfidResources;
        /// frmMain_Closing treats null as "already released".
        /// </summary>
        public static NRfidApi.RfidApi rfid880api = null;
        /// <summary>
        /// True when the firmware version text contains "mac"; combined with KR LBT mode and MaxPwr
        /// to disable the LBT menu.
        /// </summary>
        public static bool isDoTel = false;
        #endregion

        #region Fields
        /// <summary>
        /// True from a successful StartInventory until EnableButtons(true) runs, normally when
        /// dequeProc finishes; it gates start versus stop in the button and key handlers.
        /// </summary>
        public bool DoInventory = false;
        /// <summary>
        /// Loop condition for both workers: cleared by StartInventory, set by the "Multi Read Stop"
        /// callback or by a failed ReadEpc.
        /// </summary>
        bool bStopped;
        /// <summary>
        /// Result strings from the reader callback waiting for dequeProc.
        /// </summary>
        Queue qTags;
        /// <summary>
        /// Maps trimmed tag text to a boxed TagInfo holding its ListView row and read count; only
        /// dequeProc adds keys.
        /// </summary>
        Hashtable htTags;
        /// <summary>
        /// Recreated for each run because dequeProc closes and nulls it after its first wake-up.
        /// </summary>
        AutoResetEvent areStartDeque;
        /// <summary>
        /// Created once and reused across runs; a Set cuts elapsedTimeProc's one-second wait short.
        /// </summary>
        AutoResetEvent areExitElapsedTimeProc;
        /// <summary>
        /// Counts inventory callbacks; only ClearResources resets it, so it accumulates across
        /// runs.
        /// </summary>
        int nNumberOfEvents;
        int nCountOfTags;
        /// <summary>
        /// Key values that start a run on key down and stop it on key up.
        /// </summary>
        public static ArrayList ScanKeys;
        #endregion

        #region Inner Class

        /// <summary>
        /// Stored boxed in htTags, so a change to a fetched copy only sticks after it is written
        /// back.
        /// </summary>
        public struct TagInfo
        {
            public int index;
            public int count;
        }

        #endregion

        #region .Net Standard Template
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: one "Menu" with its items, the two-column tag list, Start and Clear
        /// buttons and the counters.
        /// </summary>
        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.menuItem5 = new System.Windows.Forms.MenuItem();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.menuItem7 = new System.Windows.Forms.MenuItem();
            this.menuItem8 = new System.Windows.Forms.MenuItem();
            this.menuItem6 = new System.Windows.Forms.MenuItem();
            this.menuItem10 = new System.Windows.Forms.MenuItem();
            this.menuItem9 = new System.Windows.Forms.MenuItem();
            this.menuItem4 = new System.Windows.Forms.MenuItem();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.button1 = new System.Windows.Forms.Button();
            this.button3 = new System.Windows.Forms.Button();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lbNumberOfTags = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.lbElapsedTime = new System.Windows.Forms.Label();
            this.lbNumberOfEvents = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainMenu1
            // 
            this.mainMenu1.MenuItems.Add(this.menuItem1);
            // 
            // menuItem1
            // 
            this.menuItem1.MenuItems.Add(this.menuItem2);
            this.menuItem1.MenuItems.Add(this.menuItem5);
            this.menuItem1.MenuItems.Add(this.menuItem3);
            this.menuItem1.MenuItems.Add(this.menuItem7);
            this.menuItem1.MenuItems.Add(this.menuItem8);
            this.menuItem1.MenuItems.Add(this.menuItem6);
            this.menuItem1.MenuItems.Add(this.menuItem10);
            this.menuItem1.MenuItems.Add(this.menuItem9);
            this.menuItem1.MenuItems.Add(this.menuItem4);
            this.menuItem1.Text = "Menu";
            // 
            // menuItem2
            // 
            this.menuItem2.Text = "Read/Write";
            this.menuItem2.Click += new System.EventHandler(this.menuItem2_Click);
            // 
            // menuItem5
            // 
            this.menuItem5.Text = "Lock/Kill";
            this.menuItem5.Click += new System.EventHandler(this.menuItem5_Click);
            // 
            // menuItem3
            // 
            this.menuItem3.Text = "Options";
            this.menuItem3.Click += new System.EventHandler(this.menuItem3_Click);
            // 
            // menuItem7
            // 
            this.menuItem7.Text = "Version";
            this.menuItem7.Click += new System.EventHandler(this.menuItem7_Click);
            // 
            // menuItem8
            // 
            this.menuItem8.Text = "LBT Ch State";
            this.menuItem8.Click += new System.EventHandler(this.menuItem8_Click);
            // 
            // menuItem6
            // 
            this.menuItem6.Text = "-";
            // 
            // menuItem10
            // 
            this.menuItem10.Text = "Results Save";
            this.menuItem10.Click += new System.EventHandler(this.menuItem10_Click);
            // 
            // menuItem9
            // 
            this.menuItem9.Text = "-";
            // 
            // menuItem4
            // 
            this.menuItem4.Text = "Exit";
            this.menuItem4.Click += new System.EventHandler(this.menuItem4_Click);
            // 
            // listView1
            // 
            this.listView1.Columns.Add(this.columnHeader1);
            this.listView1.Columns.Add(this.columnHeader2);
            this.listView1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.listView1.FullRowSelect = true;
            this.listView1.Location = new System.Drawing.Point(2, 29);
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(236, 184);
            this.listView1.TabIndex = 0;
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView1_ColumnClick);
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "Value(PC+EPC)";
            this.columnHeader1.Width = 180;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "#";
            this.columnHeader2.Width = 50;
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(176, 219);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(60, 22);
            this.button1.TabIndex = 1;
            this.button1.Text = "Start";
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // button3
            // 
            this.button3.Location = new System.Drawing.Point(176, 243);
            this.button3.Name = "button3";
            this.button3.Size = new System.Drawing.Size(60, 22);
            this.button3.TabIndex = 3;
            this.button3.Text = "Clear";
            this.button3.Click += new System.EventHandler(this.button3_Click);
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.InfoText;
            this.panel1.Controls.Add(this.lbNumberOfTags);
            this.panel1.Location = new System.Drawing.Point(3, 219);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(82, 46);
            // 
            // lbNumberOfTags
            // 
            this.lbNumberOfTags.Font = new System.Drawing.Font("Tahoma", 20F, System.Drawing.FontStyle.Regular);
            this.lbNumberOfTags.ForeColor = System.Drawing.Color.Yellow;
            this.lbNumberOfTags.Location = new System.Drawing.Point(7, 6);
            this.lbNumberOfTags.Name = "lbNumberOfTags";
            this.lbNumberOfTags.Size = new System.Drawing.Size(69, 34);
            this.lbNumberOfTags.Text = "0";
            this.lbNumberOfTags.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.label2.Location = new System.Drawing.Point(87, 227);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(41, 12);
            this.label2.Text = "Elapsed:";
            this.label2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // label3
            // 
            this.label3.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.label3.Location = new System.Drawing.Point(87, 246);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(37, 12);
            this.label3.Text = "Events:";
            this.label3.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // lbElapsedTime
            // 
            this.lbElapsedTime.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.lbElapsedTime.Location = new System.Drawing.Point(128, 228);
            this.lbElapsedTime.Name = "lbElapsedTime";
            this.lbElapsedTime.Size = new System.Drawing.Size(44, 12);
            this.lbElapsedTime.Text = "0 Secs";
            // 
            // lbNumberOfEvents
            // 
            this.lbNumberOfEvents.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.lbNumberOfEvents.Location = new System.Drawing.Point(125, 246);
            this.lbNumberOfEvents.Name = "lbNumberOfEvents";
            this.lbNumberOfEvents.Size = new System.Drawing.Size(48, 12);
            this.lbNumberOfEvents.Text = "0";
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(240, 268);
            this.Controls.Add(this.lbNumberOfEvents);
            this.Controls.Add(this.lbElapsedTime);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.button3);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.listView1);
            this.KeyPreview = true;
            this.Menu = this.mainMenu1;
            this.MinimizeBox = false;
            this.Name = "frmMain";
            this.Text = "Form1";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.frmMain_Closing);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        public frmMain()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            // When UnmanagedAPI.isWinMB is false the form and list get a slightly taller layout.
            MyWindowStyle.Set(this, frmMain.WindowsName);
            if (!UnmanagedAPI.isWinMB)
            {
                this.Size = new System.Drawing.Size(240, 295);
                listView1.Location = new System.Drawing.Point(2, 28);
                listView1.Size = new System.Drawing.Size(233, 186);
            }

            ScanKeys = new ArrayList();
            // This Code is for Motorola MC9090 Handyheld
            ScanKeys.Add(118);  // 118 : F7
            ScanKeys.Add(119);  // 119 : F8
            ScanKeys.Add(120);  // 120 : F9
            ScanKeys.Add(129);  // 129 : F18
            ScanKeys.Add(130);  // 130 : F19

            // This Code is for Handheld ISH-4000
            ScanKeys.Add(239);  // left scan key
            ScanKeys.Add(240);

            // This Code is for Handheld DI006
            ScanKeys.Add(210);  // Left trigger key
            ScanKeys.Add(211);
            ScanKeys.Add(242);  // Right trigger key
            ScanKeys.Add(243);

            // The reader's callback enqueues while dequeProc dequeues on a pool thread.
            qTags = Queue.Synchronized(new Queue());
            htTags = new Hashtable();
            areExitElapsedTimeProc = new AutoResetEvent(false);

            Cursor.Current = Cursors.WaitCursor;
            // Powers on, opens and registers the callback; on failure the user is told and the
            // application is asked to exit.
            if (!AllocRfidResources())
            {
                Cursor.Current = Cursors.Default;
                MessageBox.Show("rfid init failed");
                Application.Exit();
            }
            Cursor.Current = Cursors.Default;

            // isDoTel is decided once here from the firmware text and kept for the whole session.
            if (frmMain.rfid880api.FirmwareVersion.IndexOf("mac") > -1)
            {
                frmMain.isDoTel = true;
            }
            else
            {
                frmMain.isDoTel = false;
            }
            HOPPING_MODE mode = rfid880api.HoppingMode;
            // The LBT channel-state menu stays enabled only in JPN or KR LBT hopping mode.
            if (mode == HOPPING_MODE.HOPPING_MODE_JPN_LBT || mode == HOPPING_MODE.HOPPING_MODE_KR_LBT)
            {
            }
            else
            {
                menuItem8.Enabled = false;
            }
            // It is also disabled for KR LBT when MaxPwr is at least 300 and isDoTel is true.
            if ((mode == HOPPING_MODE.HOPPING_MODE_KR_LBT && frmMain.rfid880api.MaxPwr >= 300) && frmMain.isDoTel)
            {
                menuItem8.Enabled = false;
            }

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Fills a result string for every reader callback, queues inventory results for dequeProc
        /// and turns a "Multi Read Stop" message into bStopped.
        /// </summary>
        private void rfid880ApiCallbackProc(RFIDCALLBACKDATA cbData)
        {
            // A 1024-character string of '\0' handed to GetResult as the output buffer; dequeProc
            // later cuts each queued string at its first '\0'.
            string myResult = new string(new char[1024]);
            rfid880api.GetResult(myResult, cbData.CallbackType, cbData.wParam, cbData.lParam);

            if (cbData.CallbackType == RFID_CALLBACK_TYPE.RFID_CALLBACK_TYPE_INVENTORY)
            {
                qTags.Enqueue(myResult);
                // Display goes through Invoke, so this callback waits until the UI thread has
                // updated the label.
                DisplayNumberOfEvents(++nNumberOfEvents);

                // areStartDeque is null once dequeProc has consumed the first signal, so only the
                // first event of a run wakes the worker; later events are picked up by its polling
                // loop. The lock keeps dequeProc from closing it between the check and Set.
                lock (this)
                {
                    if (areStartDeque != null)
                    {
                        // When We came here, We switch the AutoResetEvent variable to signaled
                        // So DequeueThread can start walking.
                        areStartDeque.Set();
                    }
                }
            }
            else
            {
                // A non-inventory callback whose text starts "Multi Read Stop" is the only place
                // that sets bStopped while a read is running; dequeProc and elapsedTimeProc exit on
                // it.
                if (myResult.StartsWith("Multi Read Stop"))
                {
                    bStopped = true;
                }
            }
            return;
        }

        /// <summary>
        /// Shared by both counter display methods, which marshal to the UI thread with a blocking
        /// Invoke and then set the label.
        /// </summary>
        public delegate void delegateDisplayResult(int a);
        public void DisplayNumberOfEvents(int NumOfEvents)
        {
            if (this.InvokeRequired == true)
            {
                delegateDisplayResult _delegateDisplayResult = new delegateDisplayResult(DisplayNumberOfEvents);
                this.Invoke(_delegateDisplayResult, NumOfEvents);
            }
            else
            {
                lbNumberOfEvents.Text = NumOfEvents.ToString();
            }
        }
        public void DisplayNumberOfTags(int NumOfTags)
        {
            if (this.InvokeRequired == true)
            {
                delegateDisplayResult _delegateDisplayResult = new delegateDisplayResult(DisplayNumberOfTags);
                this.Invoke(_delegateDisplayResult, NumOfTags);
            }
            else
            {
                lbNumberOfTags.Text = NumOfTags.ToString();
            }
        }

        public delegate void delegateAddListViewItem(ListViewItem lvItem);
        public void AddListViewItem(ListViewItem lvItem)
        {
            if (this.InvokeRequired == true)
            {
                delegateAddListViewItem _delegateAddListViewItem = new delegateAddListViewItem(AddListViewItem);
                this.Invoke(_delegateAddListViewItem, lvItem);
            }
            else
            {
                this.listView1.Items.Add(lvItem);
            }
        }

        public delegate void delegateModifyListViewItem(int index, int count);
        /// <summary>
        /// index must be the tag's current ListView row, which TagInfo.index tracks even after a
        /// column sort.
        /// </summary>
        public void ModifyListViewItem(int index, int count)
        {
            if (this.InvokeRequired == true)
            {
                delegateModifyListViewItem _delegateModifyListViewItem = new delegateModifyListViewItem(ModifyListViewItem);
                this.Invoke(_delegateModifyListViewItem, index, count);
            }
            else
            {
                this.listView1.Items[index].SubItems[1].Text = count.ToString();
            }
        }

        public struct myListViewItem
        {
            public string EpcValue;
            public int Index;
            public int Count;
            public bool AddNew;
        }
        /// <summary>
        /// Waits for the first inventory signal, then polls the queue until bStopped is set and the
        /// queue is empty, so results queued before the stop message are still shown. For a queue
        /// of "A", "B", "A", htTags ends with A at row 0 with count 2 and B at row 1 with count 1,
        /// and the tag counter shows 2.
        /// </summary>
        private void dequeProc(Object state)
        {
            string EpcData = string.Empty;
            string rtnEpcData = string.Empty;

            // This is waiting signal from OnGetData event.
            // if no arrived, this logic will not be going next step.
            frmMain mainForm = (frmMain)state;
            // The event is closed and nulled here under the form's lock, so the callback and
            // StopOperation null-check areStartDeque under the same lock before calling Set.
            mainForm.areStartDeque.WaitOne(); // WaitHandle
            lock (mainForm)
            {
                mainForm.areStartDeque.Close();   // WaitHandle Close
                mainForm.areStartDeque = null;
            }

            TagInfo tagInfo;
            int itemIndex = -1;
            //bStopped is switched to true only in the case of pressing Stop button
            //But we will wait until Queue variable will be empty.
            while (bStopped == false || qTags.Count > 0)
            {
                if (qTags.Count > 0)
                {
                    EpcData = (string)qTags.Dequeue();
                    // Drops the '\0' padding that follows the text in the callback's fixed-size
                    // buffer; a string with no '\0' is kept whole.
                    itemIndex = EpcData.IndexOf('\0');
                    if (itemIndex >= 0)
                    {
                        rtnEpcData = EpcData.Substring(0, EpcData.IndexOf('\0'));
                    }
                    else
                    {
                        rtnEpcData = EpcData;
                    }
                    // A result that is empty after trimming, for example one starting with '\0',
                    // is ignored.
                    if (!string.IsNullOrEmpty(rtnEpcData))
                    { // filtering
                        if (!htTags.Contains(rtnEpcData))
                        {
                            tagInfo = new TagInfo();
                            // The index is the ListView row; a column sort renumbers it.
                            tagInfo.index = htTags.Count;
                            tagInfo.count = 1;
                            htTags.Add(rtnEpcData, tagInfo);

                            ListViewItem lvItem = new ListViewItem(rtnEpcData);
                            lvItem.SubItems.Add(tagInfo.count.ToString());
                            // A new tag gets a row, a beep and a fresh distinct-tag count.
                            AddListViewItem(lvItem);
                            UnmanagedAPI.PlaySound(Properties.Resources.beep);
                            DisplayNumberOfTags(htTags.Count);
                        }
                        else
                        {
                            // Fetch, modify and store back, because TagInfo is a boxed value type
                            // and the fetched copy is separate.
                            tagInfo = (TagInfo)htTags[rtnEpcData];
                            tagInfo.count += 1;
                            htTags[rtnEpcData] = tagInfo;
                            ModifyListViewItem(tagInfo.index, tagInfo.count);
                        }
                    }
                }
                // Yields the time slice; with an empty queue the loop keeps polling without
                // blocking.
                Thread.Sleep(0);
            } // end of while
            // Also clears DoInventory on the UI thread, which ends the run as far as the handlers
            // are concerned.
            EnableButtons(true); // Stop button will be return to Start Button.
        }

        public delegate void delegateModifyElapsedTime(string str);
        public void ModifyElapsedTime(string str)
        {
            if (this.InvokeRequired == true)
            {
                delegateModifyElapsedTime _delegateModifyElapsedTime = new delegateModifyElapsedTime(ModifyElapsedTime);
                this.Invoke(_delegateModifyElapsedTime, str);
            }
            else
            {
                lbElapsedTime.Text = str;
            }
        }

        /// <summary>
        /// Updates the elapsed label once per second until bStopped is set; a Set on
        /// areExitElapsedTimeProc cuts the current wait short so it exits promptly.
        /// </summary>
        private void elapsedTimeProc(Object state)
        {
            frmMain mainForm = (frmMain)state;
            // i counts completed waits, not measured time: the label shows 0 first, then 1, 2, …;
            // a Set that ends a wait early still advances i.
            int i = 0;
            while (bStopped == false)
            {
                mainForm.ModifyElapsedTime(i.ToString() + " Secs");
                mainForm.areExitElapsedTimeProc.WaitOne(1000, false); // WaitHandle wait for one second
                i++;
            }
            // Clears a leftover Set so the next run's first wait is not cut short.
            mainForm.areExitElapsedTimeProc.Reset();
        }

        /// <summary>
        /// Powers the module on and opens it; if Open fails the power is turned off again and false
        /// is returned. The callback is registered only after a successful Open.
        /// </summary>
        private bool AllocRfidResources()
        {
            bool result = false;
            rfid880api = new RfidApi();

            rfid880api.PowerOn();

            if (rfid880api.Open() != RFID_RESULT.RFID_RESULT_SUCCESS)
            {
                rfid880api.PowerOff();
                return result;
            }

            rfid880api.SetCallback(new RfidCallbackProc(this.rfid880ApiCallbackProc));

            result = true;
            return result;
        }

        /// <summary>
        /// Closes before powering off and nulls the shared handle; a second call does nothing.
        /// </summary>
        private void ReleaseRfidResources()
        {
            if (rfid880api != null)
            {
                rfid880api.Close();
                rfid880api.PowerOff();
                rfid880api = null;
            }
        }

        /// <summary>
        /// Both workers start before ReadEpc so no early callback is missed. If ReadEpc fails,
        /// bStopped and both events release the workers so they end instead of blocking.
        /// </summary>
        private bool StartInventory()
        {
            bStopped = false;
            // A fresh event per run, since the previous run's dequeProc closed and nulled the old
            // one.
            areStartDeque = new AutoResetEvent(false);
            ThreadPool.QueueUserWorkItem(new WaitCallback(dequeProc), this);
            ThreadPool.QueueUserWorkItem(new WaitCallback(elapsedTimeProc), this);
            if (rfid880api.ReadEpc(false, RFID_READ_TYPE.RFID_READ_TYPE_FAST, null) != RFID_RESULT.RFID_RESULT_SUCCESS)
            {
                bStopped = true;
                if (areStartDeque != null)
                {
                    areStartDeque.Set();
                }
                if (areExitElapsedTimeProc != null)
                {
                    areExitElapsedTimeProc.Set();
                }
                return false;
            }
            return true;
        }

        public delegate bool delegateStopOperation();
        /// <summary>
        /// Marshals to the UI thread, asks the reader to stop and wakes both workers. Returns true
        /// on both paths.
        /// </summary>
        private bool StopOperation()
        {
            if (this.InvokeRequired == true)
            {
                delegateStopOperation _delegateStopOperation = new delegateStopOperation(StopOperation);
                this.Invoke(_delegateStopOperation);
            }
            else
            {
                // Only a request: the run ends when the callback reports "Multi Read Stop" and
                // sets bStopped.
                rfid880api.Stop();
                // Waking dequeProc here lets it exit when a run is stopped before any tag event;
                // it still loops until bStopped is set by the callback.
                lock (this)
                {
                    if (areStartDeque != null)
                    {
                        areStartDeque.Set();
                    }
                }
                // Cuts elapsedTimeProc's current one-second wait short.
                areExitElapsedTimeProc.Set();
            }
            return true;
        }

        /// <summary>
        /// A UI-thread variant of the counting step. It searches the ListView rows linearly for the
        /// text and raises that row's count by one. A new text gets a row with count 1, a tag-count
        /// update and a beep. It touches controls directly, so it must run on the UI thread.
        /// </summary>
        public void InventoryProc(string EpcData)
        {
            int itemIndex = -1;
            int itemCount = listView1.Items.Count;
            string rstr = string.Empty;

            /// Lookup the Epcs in listView. If we find the current Epc, We increase it's count by one.
            if (itemCount > 0)
            {
                for (int i = 0; i < itemCount; i++)
                {
                    rstr = listView1.Items[i].SubItems[0].Text;
                    if (rstr.Equals(EpcData))
                    {
                        itemIndex = i;
                        break;
                    }
                }
            }
            // If we find current Epc in ListView, Just Increases it's count by One -> else Add it AS New Epc
            if (itemIndex > -1)
            {
                int Count = System.Convert.ToInt32(listView1.Items[itemIndex].SubItems[1].Text);
                listView1.Items[itemIndex].SubItems[1].Text = System.Convert.ToString(Count + 1);   // counter
            }
            else
            {
                ListViewItem lvItem = new ListViewItem(EpcData);
                lvItem.SubItems.Add("1");
                listView1.Items.Add(lvItem);
                lbNumberOfTags.Text = listView1.Items.Count.ToString();
                UnmanagedAPI.PlaySound(Properties.Resources.beep);
            }
        }

        /// <summary>
        /// Stops a running read, asks for confirmation and releases the reader; answering anything
        /// but Yes cancels the close.
        /// </summary>
        private void frmMain_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Exit has already asked and released the reader; Application.Exit closes the form.
            if (rfid880api == null)
            {
                return;
            }
            if (DoInventory == true)
            {
                StopOperation();
            }
            // The default button is No, so an accidental Enter keeps the application open.
            DialogResult msgBoxResult = MessageBox.Show("Exit to Window?", "",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
            if (msgBoxResult != DialogResult.Yes)
            {
                e.Cancel = true;
                return;
            }
            ReleaseRfidResources();
        }

        /// <summary>
        /// Has an empty body, so messages passed to it are discarded.
        /// </summary>
        public static void DbgMsg(string str)
        {
        }

        /// <summary>
        /// A scan key starts a run only when idle; key repeats while it is held are ignored because
        /// DoInventory is already true.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (ScanKeys.Contains(e.KeyValue) && DoInventory == false)
            {
                if (StartInventory() == false)
                {
                    DbgMsg("StartInventory failed");
                    return;
                }
                EnableButtons(false);
                DoInventory = true;
            }
            base.OnKeyDown(e);
        }

        /// <summary>
        /// Releasing a scan key during a run requests a stop; the run ends through the callback and
        /// dequeProc.
        /// </summary>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            if (ScanKeys.Contains(e.KeyValue) && DoInventory == true)
            {
                if (StopOperation() == false)
                {
                    DbgMsg("StopInventory failed");
                    return;
                }
            }
            base.OnKeyUp(e);
        }

        public delegate void delegateEnableButtons(bool Enable);
        /// <summary>
        /// With false the button reads "Stop" and Clear is disabled for the run; with true the
        /// button reads "Start", Clear is enabled again and DoInventory is cleared.
        /// </summary>
        public void EnableButtons(bool Enable)
        {
            if (this.InvokeRequired == true)
            {
                delegateEnableButtons _delegateEnableButtons = new delegateEnableButtons(EnableButtons);
                this.Invoke(_delegateEnableButtons, Enable);
            }
            else
            {
                if (Enable == true)
                {
                    DoInventory = false;
                }
                button1.Text = Enable == true ? "Start" : "Stop";
                button3.Enabled = Enable;
            }
        }

        /// <summary>
        /// Toggles: stops a running read, or starts one and switches the UI into run state.
        /// </summary>
        private void button1_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                if (StopOperation() == false)
                {
                    DbgMsg("StopInventory failed");
                    return;
                }
            }
            else
            {
                if (StartInventory() == false)
                {
                    DbgMsg("StartInventory failed");
                    return;
                }
                EnableButtons(false);
                DoInventory = true;
            }
        }

        /// <summary>
        /// Unlike the Start/Stop button, this clears DoInventory right away instead of leaving it
        /// to dequeProc.
        /// </summary>
        private void button2_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == false)
            {
                return;
            }
            if (StopOperation() == false)
            {
                DbgMsg("StopInventory failed");
                return;
            }
            DoInventory = false;
        }

        /// <summary>
        /// Resets counters, queue, tag table and list; since htTags is emptied, the next run's row
        /// indexes start at 0 again to match the empty list.
        /// </summary>
        public void ClearResources()
        {
            nNumberOfEvents = 0;
            qTags.Clear();
            htTags.Clear();
            listView1.Items.Clear();
            lbNumberOfEvents.Text = nNumberOfEvents.ToString();
            // The queue was just cleared, so this shows 0.
            lbNumberOfTags.Text = qTags.Count.ToString();
            lbElapsedTime.Text = "0 Secs";
        }

        private void button3_Click(object sender, System.EventArgs e)
        {
            ClearResources();
        }

        /// <summary>
        /// Stops a run and polls IsRunning every 100 ms before asking to exit. Releasing nulls
        /// rfid880api, so frmMain_Closing then returns without asking again.
        /// </summary>
        private void menuItem4_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            DialogResult msgBoxResult = MessageBox.Show("Exit to Window?", "",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2);
            if (msgBoxResult != DialogResult.Yes)
            {
                return;
            }
            ReleaseRfidResources();
            Application.Exit();
        }

        private void menuItem2_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            string epcStr = string.Empty;
            // The first selected row, or -1 when nothing is selected, in which case the dialog
            // gets an empty string.
            int selectedIndex = listView1.SelectedIndices.Count > 0 ? listView1.SelectedIndices[0] : -1;
            if (selectedIndex > -1)
            {
                epcStr = listView1.Items[selectedIndex].SubItems[0].Text;
                // Drops the first four characters of the PC+EPC text; "1234ABCD" becomes "ABCD".
                // Text shorter than four characters would throw here.
                epcStr = epcStr.Substring(4, epcStr.Length - 4);
            }
            frmReadWrite readWrite = new frmReadWrite(epcStr);
            readWrite.ShowDialog();
        }

        /// <summary>
        /// Waits until the reader is idle before opening the options dialog.
        /// </summary>
        private void menuItem3_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            frmOptions options = new frmOptions();
            options.ShowDialog();
        }

        /// <summary>
        /// Same selection handling as Read/Write: the selected row's text minus its first four
        /// characters, or an empty string.
        /// </summary>
        private void menuItem5_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            string epcStr = string.Empty;
            int selectedIndex = listView1.SelectedIndices.Count > 0 ? listView1.SelectedIndices[0] : -1;
            if (selectedIndex > -1)
            {
                epcStr = listView1.Items[selectedIndex].SubItems[0].Text;
                epcStr = epcStr.Substring(4, epcStr.Length - 4);
            }
            frmLockKill lockKill = new frmLockKill(epcStr);
            lockKill.ShowDialog();
        }

        private void menuItem7_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            // The version dialog receives the shared reader handle directly.
            frmVersion version = new frmVersion(rfid880api);
            version.ShowDialog();
        }

        /// <summary>
        /// Waits until the reader is idle before showing the LBT channel state.
        /// </summary>
        private void menuItem8_Click(object sender, System.EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            frmLbtChState state = new frmLbtChState();
            state.ShowDialog();
        }

        /// <summary>
        /// Clicking the first column rebuilds the list from htTags sorted with Array.Sort's default
        /// string comparison. It rewrites each TagInfo.index so later ModifyListViewItem calls hit
        /// the new rows. Keys "C", "A", "B" become rows A=0, B=1, C=2.
        /// </summary>
        private void listView1_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
        {
            if (e.Column == 0)
            {
                Cursor.Current = Cursors.WaitCursor;
                string[] strKeys = new string[htTags.Count];
                int i = 0;
                foreach (string key in htTags.Keys)
                {
                    strKeys[i++] = key;
                }
                Array.Sort(strKeys);
                listView1.Items.Clear();

                int keyCount = i;
                for (i = 0; i < keyCount; i++)
                {
                    string key = strKeys[i];
                    ListViewItem lvItem = new ListViewItem(key);
                    TagInfo ti = (TagInfo)htTags[key];
                    ti.index = i;
                    htTags[key] = ti;
                    lvItem.SubItems.Add(ti.count.ToString());
                    listView1.Items.Add(lvItem);
                }
                Cursor.Current = Cursors.Default;
            }
        }

        /// <summary>
        /// Writes the listed tags to a text file under "\Flash Disk\", named from the current year,
        /// month, day, hour, minute and second.
        /// </summary>
        private void menuItem10_Click(object sender, EventArgs e)
        {
            if (DoInventory == true)
            {
                StopOperation();
                while (rfid880api.IsRunning() == true)
                {
                    Thread.Sleep(100);
                }
            }
            DialogResult ret = MessageBox.Show("Save on .txt?", "save", MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1);
            if (ret == DialogResult.OK)
            {
                string dt = "\\Flash Disk\\{0}{1:00}{2:00}{3:00}{4:00}{5:00}.txt";
                string fname = string.Format(dt, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour,DateTime.Now.Minute,DateTime.Now.Second);
                // Overwrites an existing file of the same name, using the system default encoding.
                System.IO.StreamWriter sw = new System.IO.StreamWriter(fname, false, System.Text.Encoding.Default);
                int cnt = 1;
                // Line numbers are zero-padded to the width of the item count; with 120 items the
                // first line is "001" then a tab and the tag text. Read counts are not written.
                int digits = listView1.Items.Count.ToString().Length;
                foreach (System.Windows.Forms.ListViewItem lvItem in listView1.Items)
                {
                    sw.WriteLine(string.Format("{0}\t{1}", cnt.ToString().PadLeft(digits, '0'), lvItem.SubItems[0].Text.Trim()));
                    cnt++;
                }
                sw.Close();
                MessageBox.Show(string.Format("{0} EPC Saved on {1}",listView1.Items.Count, fname));
            }
        }
    }
}
