/*
 * Drives a handheld barcode scanner from a small form. The constructor checks the hardware through
 * SysSvcApi, closes an emulator window, opens BarcodeApi, registers barcodeCallbackProc, and fills
 * the light settings according to whether the scanner is 2D. Scans start and stop from the Start
 * and Stop buttons or while a key in specifiedKeys is held, and the RAW data box chooses the raw
 * or decoded form of each call. Each result arrives in the callback, which appends a numbered row
 * and can vibrate through the shared static sysSvc and play a sound. Closing the form stops and
 * closes the scanner, and Program keeps a single instance by finding a window with the same title.
 */
using System;
using System.Threading;
using System.Collections;
using System.Windows.Forms;

using _Native;
using NSysSvcApi;
using NBarcodeApi;

namespace Barcode
{
    #region Form1

    public class Form1 : Form
    {
        #region fields

        public const string title = "Barcode Example";

        /// <summary>
        /// Static so that vibratorCallbackProc, running on a pool thread, reads whatever instance
        /// is current; it is null when no barcode hardware was found or after the form has closed.
        /// </summary>
        public static SysSvcApi sysSvc = null;
        /// <summary>
        /// Stays null when no barcode hardware is reported; if Open fails it is kept but not
        /// opened, so Form1_Closing checks IsOpened before calling Stop and Close.
        /// </summary>
        public BarcodeApi barcode = null;

        /// <summary>
        /// Key values that act as a hold-to-scan trigger; left null when the constructor returns
        /// early, which turns OnKeyDown and OnKeyUp into plain pass-throughs.
        /// </summary>
        public ArrayList specifiedKeys = null;
        /// <summary>
        /// True only for the two 2D hardware types; decides whether raw data and the two light
        /// settings are offered.
        /// </summary>
        public bool is2DScanner = false; 

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.ListView listView1;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.Button btnStart;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnClear;
        private System.Windows.Forms.CheckBox chkSound;
        private System.Windows.Forms.CheckBox chkVibrator;
        private System.Windows.Forms.ComboBox cbxLightMode;
        private System.Windows.Forms.ComboBox cbxLeaveLightOn;
        private System.Windows.Forms.CheckBox chkRaw;

        #endregion

        #region Designer

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout puts the list at the top, the RAW, Sound and Vibrator boxes at y 162, the two
        /// light lists below them and the three buttons along the bottom; Closing is wired to
        /// Form1_Closing.
        /// </summary>
        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.listView1 = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.btnStart = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnClear = new System.Windows.Forms.Button();
            this.chkSound = new System.Windows.Forms.CheckBox();
            this.chkVibrator = new System.Windows.Forms.CheckBox();
            this.cbxLightMode = new System.Windows.Forms.ComboBox();
            this.cbxLeaveLightOn = new System.Windows.Forms.ComboBox();
            this.chkRaw = new System.Windows.Forms.CheckBox();
            this.SuspendLayout();
            // 
            // listView1
            // 
            this.listView1.Columns.Add(this.columnHeader1);
            this.listView1.Columns.Add(this.columnHeader2);
            this.listView1.Columns.Add(this.columnHeader3);
            this.listView1.Dock = System.Windows.Forms.DockStyle.Top;
            this.listView1.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular);
            this.listView1.Location = new System.Drawing.Point(0, 0);
            this.listView1.Name = "listView1";
            this.listView1.Size = new System.Drawing.Size(238, 157);
            this.listView1.TabIndex = 0;
            this.listView1.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "#";
            this.columnHeader1.Width = 29;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Value";
            this.columnHeader2.Width = 116;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "TypeName";
            this.columnHeader3.Width = 86;
            // 
            // btnStart
            // 
            this.btnStart.Location = new System.Drawing.Point(2, 238);
            this.btnStart.Name = "btnStart";
            this.btnStart.Size = new System.Drawing.Size(75, 26);
            this.btnStart.TabIndex = 1;
            this.btnStart.Text = "Start";
            this.btnStart.Click += new System.EventHandler(this.button1_Click);
            // 
            // btnStop
            // 
            this.btnStop.Location = new System.Drawing.Point(82, 238);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(75, 26);
            this.btnStop.TabIndex = 2;
            this.btnStop.Text = "Stop";
            this.btnStop.Click += new System.EventHandler(this.button2_Click);
            // 
            // btnClear
            // 
            this.btnClear.Location = new System.Drawing.Point(161, 238);
            this.btnClear.Name = "btnClear";
            this.btnClear.Size = new System.Drawing.Size(75, 26);
            this.btnClear.TabIndex = 3;
            this.btnClear.Text = "Clear";
            this.btnClear.Click += new System.EventHandler(this.button3_Click);
            // 
            // chkSound
            // 
            this.chkSound.Checked = true;
            this.chkSound.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkSound.Location = new System.Drawing.Point(92, 162);
            this.chkSound.Name = "chkSound";
            this.chkSound.Size = new System.Drawing.Size(67, 20);
            this.chkSound.TabIndex = 4;
            this.chkSound.Text = "Sound";
            // 
            // chkVibrator
            // 
            this.chkVibrator.Checked = true;
            this.chkVibrator.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkVibrator.Location = new System.Drawing.Point(162, 162);
            this.chkVibrator.Name = "chkVibrator";
            this.chkVibrator.Size = new System.Drawing.Size(76, 20);
            this.chkVibrator.TabIndex = 5;
            this.chkVibrator.Text = "Vibrator";
            // 
            // cbxLightMode
            // 
            this.cbxLightMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxLightMode.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.cbxLightMode.Location = new System.Drawing.Point(3, 188);
            this.cbxLightMode.Name = "cbxLightMode";
            this.cbxLightMode.Size = new System.Drawing.Size(232, 19);
            this.cbxLightMode.TabIndex = 6;
            // 
            // cbxLeaveLightOn
            // 
            this.cbxLeaveLightOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxLeaveLightOn.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.cbxLeaveLightOn.Location = new System.Drawing.Point(3, 213);
            this.cbxLeaveLightOn.Name = "cbxLeaveLightOn";
            this.cbxLeaveLightOn.Size = new System.Drawing.Size(232, 19);
            this.cbxLeaveLightOn.TabIndex = 7;
            // 
            // chkRaw
            // 
            this.chkRaw.Location = new System.Drawing.Point(4, 162);
            this.chkRaw.Name = "chkRaw";
            this.chkRaw.Size = new System.Drawing.Size(88, 20);
            this.chkRaw.TabIndex = 8;
            this.chkRaw.Text = "RAW data";
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.chkRaw);
            this.Controls.Add(this.cbxLeaveLightOn);
            this.Controls.Add(this.cbxLightMode);
            this.Controls.Add(this.chkVibrator);
            this.Controls.Add(this.chkSound);
            this.Controls.Add(this.btnClear);
            this.Controls.Add(this.btnStop);
            this.Controls.Add(this.btnStart);
            this.Controls.Add(this.listView1);
            this.Menu = this.mainMenu1;
            this.Name = "Form1";
            this.Text = "Form1";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
            this.ResumeLayout(false);
        }

        #endregion

        #region Initialize

        public Form1()
        {
            InitializeComponent();
            
            this.Text = title;
            MinimizeBox = false;
            MaximizeBox = false;
            // KeyPreview lets the form's OnKeyDown and OnKeyUp see trigger keys even while a child
            // control such as the list has focus.
            KeyPreview = true;            
            
            /* Hide Menu on WinCE */
            if (Utils.IsWinCE)
            {
                Menu = null;		
    			listView1.Location = new System.Drawing.Point(0, 0);
            }

            /* Check Device */
            sysSvc = new SysSvcApi();
            HW_OPTIONS options = new HW_OPTIONS();
            // GetHardwareOptions fills HW_OPTIONS in place; only its Barcode member is read here.
            sysSvc.GetHardwareOptions(ref options);
            if (options.Barcode == HW_TYPE_BARCODE.HW_TYPE_BARCODE_NONE)
            {
                // With no scanner, sysSvc is released at once and the constructor returns before
                // barcode, specifiedKeys and the combo handlers are set up, so the scanning
                // handlers below all do nothing.
                sysSvc.Dispose();
                sysSvc = null;
                MessageBox.Show("Barcode is not found!");
                return;
            }

            if (options.Barcode == HW_TYPE_BARCODE.HW_TYPE_BARCODE_2D_1 ||
                options.Barcode == HW_TYPE_BARCODE.HW_TYPE_BARCODE_2D_2)
                is2DScanner = true;
            else
                is2DScanner = false;
            
            /* Close BarcodeEmulator */
            IntPtr hWnd = Utils.FindWindow(BarcodeEmulatorInfo.WindowClass, BarcodeEmulatorInfo.WindowTitle);
            // An open emulator window is sent its close command through WM_COMMAND before
            // BarcodeApi is opened; its window class, title and command ID all switch on
            // Utils.IsWinCE.
            if (hWnd != IntPtr.Zero)
                Utils.SendMessage(hWnd, Utils.WM_COMMAND, BarcodeEmulatorInfo.CloseID, 0);

            /* Open BarcodeApi Object */
            barcode = new BarcodeApi();
            BARCODE_RESULT result = barcode.Open();
            // On failure the result code is shown and the constructor stops before registering the
            // callback, so no reads reach barcodeCallbackProc.
            if (result != BARCODE_RESULT.BARCODE_RESULT_OK)
            {
                MessageBox.Show(result.ToString());
                return;
            }

            /* Register Callback */
            barcode.SetCallback(new BarcodeApi.BARCODECALLBACK(barcodeCallbackProc));

            /* KeyDown / KeyUp Specified Key List */
            specifiedKeys = new ArrayList();
            // Each entry is boxed as int, so ArrayList.Contains in the key handlers matches
            // e.KeyValue by value.
            specifiedKeys.Add(Convert.ToInt32(Keys.F7));
            specifiedKeys.Add(Convert.ToInt32(Keys.F8));
            specifiedKeys.Add(Convert.ToInt32(Keys.F9));
            specifiedKeys.Add(Convert.ToInt32(Keys.F10));
            specifiedKeys.Add(Convert.ToInt32(Keys.F11));
            specifiedKeys.Add(Convert.ToInt32(Keys.F19));
            specifiedKeys.Add(Convert.ToInt32(239));
            specifiedKeys.Add(Convert.ToInt32(240));
            specifiedKeys.Add(Convert.ToInt32(242));
            specifiedKeys.Add(Convert.ToInt32(243));
            specifiedKeys.Add(Convert.ToInt32(211));
            specifiedKeys.Add(Convert.ToInt32(210));

            if (is2DScanner)
            {
                cbxLeaveLightOn.Items.Add("Be flashed on and off");
                cbxLeaveLightOn.Items.Add("Always on");
                
                bool on = false;
                // Reads the scanner's current setting so the list opens on it: true selects index
                // 1 and false index 0, the same mapping cbxLeaveLightOn_SelectedIndexChanged uses
                // in reverse.
                barcode.GetLeaveLightsOn(ref on);
                cbxLeaveLightOn.SelectedIndex = (on == true) ? 1 : 0;

                // The order of these four items matters, because the selected index is passed as
                // the lights mode number.
                cbxLightMode.Items.Add("Neither aimers nor illumination");
                cbxLightMode.Items.Add("Illumination only");
                cbxLightMode.Items.Add("Aimers only");
                cbxLightMode.Items.Add("Both aimers and illumination");

                cbxLightMode.SelectedIndex = 3; // means "Both aimers and illumination"
            }
            else
            {
                cbxLeaveLightOn.Items.Add("LeaveLightOn not supported");
                cbxLeaveLightOn.SelectedIndex = 0;

                cbxLightMode.Items.Add("LightMode not supported");
                cbxLightMode.SelectedIndex = 0;

                // Scanners that are not 2D get a single placeholder item in each list, and all
                // three 2D-only controls are disabled.
                chkRaw.Enabled = false;
                cbxLeaveLightOn.Enabled = false;
                cbxLightMode.Enabled = false;
            }

            // Subscribing only after the initial SelectedIndex values are set keeps those
            // assignments from calling SetScanningLightsMode or SetLeaveLightsOn at startup; the
            // first user change makes the first call.
            cbxLightMode.SelectedIndexChanged += new System.EventHandler(this.cbxLightMode_SelectedIndexChanged);
            cbxLeaveLightOn.SelectedIndexChanged += new System.EventHandler(this.cbxLeaveLightOn_SelectedIndexChanged);
        }

        #endregion

        #region Cleanup

        /// <summary>
        /// Stops and closes the scanner only when Open succeeded, then nulls both references so
        /// that a late callback or a queued vibration returns early.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (barcode != null)
            {
                if (barcode.IsOpened())
                {
                    barcode.Stop();
                    barcode.Close();
                }
                barcode = null;
            }
            if (sysSvc != null)
            {
                sysSvc.Dispose();
                sysSvc = null;
            }
        }

        #endregion

        #region KeyDown / KeyUp

        /// <summary>
        /// Hold-to-scan: pressing a listed key starts a scan, raw or decoded according to chkRaw,
        /// and OnKeyUp ends it with the matching stop call.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (specifiedKeys != null && specifiedKeys.Contains(e.KeyValue))
            {
                if (barcode != null)
                {
                    if (chkRaw.Checked)
                        barcode.StartScanRawData();
                    else
                        barcode.Start();
                }
            }
            base.OnKeyDown(e);
        }

        /// <summary>
        /// Mirrors OnKeyDown. chkRaw is read again at release time to choose between
        /// StopScanRawData and Stop.
        /// </summary>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            if (specifiedKeys != null && specifiedKeys.Contains(e.KeyValue))
            {
                if (barcode != null)
                {
                    if (chkRaw.Checked)
                        barcode.StopScanRawData();
                    else
                        barcode.Stop();
                }
            }
            base.OnKeyUp(e);
        }

        #endregion

        #region Callback

        public void vibratorCallbackProc(object obj)
        {
            // sysSvc is static and set to null on close, so a queued vibration that runs after
            // shutdown does nothing; one already running keeps its own reference to switch off.
            SysSvcApi svc = sysSvc;
            if (svc == null) return;
            
            svc.SetVibratorEnable(true);
            Thread.Sleep(250);
            svc.SetVibratorEnable(false);
        }

        /// <summary>
        /// Called through the BarcodeApi callback after a read. The buffers are fixed-size and
        /// passed by ref: 4096 bytes or characters for data, 128 for the type name and 10 for the
        /// symbology ID. The strings are NUL-filled so the text can be cut at the first NUL.
        /// </summary>
        public void barcodeCallbackProc()
        {
            byte[] rawDataBuffer = new byte[4096];
            int rawDataBufferLength = 0;
            string barcodeDataBuffer = new string('\0', 4096);
            string barcodeTypeBuffer = new string('\0', 128);
            string symbologyIdBuffer = new string('\0', 10);

            if (barcode == null) return;
            
            if (chkRaw.Checked)
            {
                /* GET BarcodeRawData */
                BARCODE_RESULT result = barcode.GetBarcodeRawData(
                    ref rawDataBuffer, ref rawDataBufferLength, 
                    ref barcodeTypeBuffer, ref symbologyIdBuffer);

                // Shows the first rawDataBufferLength bytes as two-digit uppercase hex, each
                // followed by a space; for example, bytes 0x41 and 0x0D with a length of 2 give
                // "41 0D ".
                barcodeDataBuffer = string.Empty;
                for (int i = 0; i < rawDataBufferLength; i++)
                {
                    barcodeDataBuffer += String.Format("{0:X2} ", rawDataBuffer[i]);
                }
            }
            else
            {
                /* GET BarcodeData */
                barcode.GetBarcodeData(ref barcodeDataBuffer, 
                    ref barcodeTypeBuffer, ref symbologyIdBuffer);
                // Everything from the first NUL onward is dropped, so "ABC" followed by padding
                // becomes "ABC".
                barcodeDataBuffer = barcodeDataBuffer.Substring(0, barcodeDataBuffer.IndexOf('\0'));
                barcodeTypeBuffer = barcodeTypeBuffer.Substring(0, barcodeTypeBuffer.IndexOf('\0'));
                symbologyIdBuffer = symbologyIdBuffer.Substring(0, symbologyIdBuffer.IndexOf('\0'));
            }

            // The row number is the current count plus one, so rows read 1, 2, 3 and start again
            // at 1 after Clear empties the list.
            ListViewItem item = new ListViewItem(Convert.ToString((listView1.Items.Count + 1)));
            item.SubItems.Add(barcodeDataBuffer);
            item.SubItems.Add(barcodeTypeBuffer);
            listView1.Items.Add(item);
            // Scrolls so the newest row is visible.
            listView1.EnsureVisible(listView1.Items.Count - 1);
            
            // Vibration is queued to the thread pool because vibratorCallbackProc sleeps 250 ms
            // between switching on and off; running it inline would hold up this callback for that
            // long.
            if (chkVibrator.Checked)
                System.Threading.ThreadPool.QueueUserWorkItem(
                    new WaitCallback(vibratorCallbackProc));
            
            // Utils.PlaySound plays asynchronously, so the callback does not wait for the file to
            // finish.
            if (chkSound.Checked)
                Utils.PlaySound(@"\Windows\Success.wav");
        }

        #endregion

        #region UI

        /// <summary>
        /// Start button: makes the same raw-or-decoded choice as OnKeyDown, without a key having to
        /// be held.
        /// </summary>
        private void button1_Click(object sender, EventArgs e)
        {
            if (barcode == null) return;

            if (chkRaw.Checked)
                barcode.StartScanRawData();
            else
                barcode.Start();
        }

        private void button2_Click(object sender, EventArgs e)
        {
            if (barcode == null) return;

            if (chkRaw.Checked)
                barcode.StopScanRawData();
            else
                barcode.Stop();
        }

        /// <summary>
        /// Removes rows only; the scanner state and settings are left unchanged.
        /// </summary>
        private void button3_Click(object sender, EventArgs e)
        {
            listView1.Items.Clear();
        }

        private void cbxLightMode_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (barcode == null) return;

            // SelectedIndex 0 to 3 is passed straight through as the lights mode.
            barcode.SetScanningLightsMode(cbxLightMode.SelectedIndex);
        }

        private void cbxLeaveLightOn_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (barcode == null) return;

            // Index 1 ("Always on") maps to true and index 0 to false.
            barcode.SetLeaveLightsOn((cbxLeaveLightOn.SelectedIndex == 1) ? true : false);
        }

        #endregion
    }

    #endregion

    #region Program Class

    static class Program
    {
        /// <summary>App Main</summary>
        [MTAThread]
        static void Main()
        {
            // Looks for a running copy by the window class in Utils.NETCF_WND_CLASS_NAME and
            // Form1.title; if one is found it is brought to the front instead of opening a second
            // form.
            IntPtr hWnd = Utils.FindWindow(
                Utils.NETCF_WND_CLASS_NAME, Form1.title);
            if (hWnd != IntPtr.Zero)
            {
                Utils.SetForegroundWindow(hWnd);
            }
            else
                Application.Run(new Form1());
        }
    }

    #endregion
}

namespace Barcode.Properties
{
    #region Resources

    internal class Resources
    {
        static System.Resources.ResourceManager _resMgr = null;
        static System.Globalization.CultureInfo _resCulture = null;

        internal Resources()
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static System.Resources.ResourceManager ResourceManager
        {
            get
            {
                // Created on first access and cached in _resMgr for later calls.
                if (object.ReferenceEquals(_resMgr, null))
                {
                    System.Resources.ResourceManager temp = new System.Resources.ResourceManager("Barcode.Properties.Resources", typeof(Resources).Assembly);
                    _resMgr = temp;
                }
                return _resMgr;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static System.Globalization.CultureInfo Culture
        {
            get
            {
                // Null until a caller sets it; the value is only stored and returned here.
                return _resCulture;
            }
            set
            {
                _resCulture = value;
            }
        }
    }

    #endregion
}

namespace _Native
{
    #region Native

    /// <summary>
    /// Describes the emulator for the two platform branches chosen by Utils.IsWinCE; Form1 uses the
    /// class, title and close command ID to shut the emulator down.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        public static string FileName
        {
            get
            {
                return (Utils.IsWinCE ?
                    @"\Windows\DEMO_ScanEmulator.exe" :
                    @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe");
            }
        }

        public static string WindowClass
        {
            get
            {
                return (Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__");
            }
        }

        public static string WindowTitle
        {
            get
            {
                return (Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator");
            }
        }

        public static uint CloseID
        {
            get
            {
                return (Utils.IsWinCE ? (uint)40011 : (uint)40001);
            }
        }
    }

    public class Utils
    {
        public const uint WM_DESTROY = 0x0002;
        public const uint WM_CLOSE = 0x0010;
        public const uint WM_QUIT = 0x0012;
        public const uint WM_COMMAND = 0x0111;
        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        [System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError = true)]
        public static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, uint wParam, uint lParam);

        [System.Runtime.InteropServices.DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern IntPtr FindWindow(string lpClassName, string lpWindowName);

        [System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError = true)]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        [System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError = true)]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [System.Runtime.InteropServices.DllImport("coredll.dll", SetLastError = true)]
        public static extern int PlaySound(string szSound, IntPtr hModule, int flags);

        public static bool PlaySound(string szSound)
        {
            // The flags combine to 0x00020001, which plays the named file asynchronously; the
            // method returns true only when the native call returns a positive value.
            int ret = PlaySound(szSound, IntPtr.Zero, (int)PlaySoundFlags.SND_ASYNC | (int)PlaySoundFlags.SND_FILENAME);
            return (ret > 0 ? true : false);
        }
        
        public static bool IsWinCE
        {
            get
            {
                // Only an OS minor version of 2 counts as non-CE: version 5.2 gives false, while
                // 5.0 or 6.0 gives true.
                return Environment.OSVersion.Version.Minor != 2;
            }
        }
    }

    /// <summary>
    /// Flag values for the native PlaySound; only SND_ASYNC and SND_FILENAME are used in this file.
    /// </summary>
    public enum PlaySoundFlags
    {
        SND_SYNC = 0x0000,
        SND_ASYNC = 0x0001,
        SND_NODEFAULT = 0x0002,
        SND_MEMORY = 0x0004,
        SND_LOOP = 0x0008,
        SND_NOSTOP = 0x0010,
        SND_NOWAIT = 0x00002000,
        SND_ALIAS = 0x00010000,
        SND_ALIAS_ID = 0x00110000,
        SND_FILENAME = 0x00020000,
        SND_RESOURCE = 0x00040004
    }

    #endregion
}
