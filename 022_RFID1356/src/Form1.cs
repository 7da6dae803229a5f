/*
 * Drives a 13.56 MHz RFID module from a small WinForms screen. The constructor asks the system
 * service for the hardware options and creates the shared reader object and fills the selectors
 * only when an HF module is reported. Most button handlers follow one pattern: check that the
 * reader exists and is open, read the block, key type and key set selectors and the text boxes as
 * strings, call one reader operation, and store its status in the shared result field. Each then
 * plays a success or fail sound and logs through AddString. Open must succeed before the other
 * reader buttons do any work. Closing the form closes the reader and releases the system service.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RFID_1356
{
    /// <summary>
    /// Form1에 대한 요약 설명입니다.
    /// </summary>
    public class Form1 : System.Windows.Forms.Form
    {
        private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button btnOpen;
		private System.Windows.Forms.Button btnIso15693;
		private System.Windows.Forms.Button btnAntOff;
		private System.Windows.Forms.Button btnVer;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.Button btnApdu;
		private System.Windows.Forms.Button btnWriteBlock;
		private System.Windows.Forms.Button btnReadBlock;
		private System.Windows.Forms.Button btnUid;
		private System.Windows.Forms.TextBox tbxWriteData;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Button btnKeyLoad;
		private System.Windows.Forms.TextBox tbxKeyData;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.ComboBox cbxKeySet;
		private System.Windows.Forms.ComboBox cbxKeyType;
		private System.Windows.Forms.ComboBox cbxBlock;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Button btnDec;
		private System.Windows.Forms.Button btnInc;
		private System.Windows.Forms.TextBox tbxIncDecValue;
        /// <summary>
        /// Multi-line log that AddString appends to; every handler reports its outcome here.
        /// </summary>
        private System.Windows.Forms.TextBox tbxResponse;
        /// <summary>
        /// Holds two entries, "True" and "False"; the selected index is mirrored into the reader's
        /// AppendCardType property in both directions.
        /// </summary>
        private System.Windows.Forms.ComboBox cbxCardType;
        private System.Windows.Forms.Label label7;
        /// <summary>
        /// 필수 디자이너 변수입니다.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// When no HF module is reported, the constructor disposes the service, shows a message and
        /// returns early without creating the reader or filling any selector, so the reader
        /// handlers stop at their null checks.
        /// </summary>
        public Form1()
        {
            //
            // Windows Form 디자이너 지원에 필요합니다.
            //
            InitializeComponent();

            this.Text = title;
            this.MinimizeBox = false;
            this.MaximizeBox = false;

            if (_Native.Utils.IsWinCE)
            {
                this.Menu = null;
                panel1.Location = new Point(0, 0);
            }

            sysService = new NSysSvcApi.SysSvcApi();
            NSysSvcApi.HW_OPTIONS opt = new NSysSvcApi.HW_OPTIONS();
            // GetHardwareOptions fills opt by reference; only its HF field is examined.
            sysService.GetHardwareOptions(ref opt);
            if (opt.HF == NSysSvcApi.HW_TYPE_HF.HW_TYPE_HF_NOT_EXIST)
            {
                // hf 모듈 없음.
                sysService.Dispose();
                sysService = null;
                MessageBox.Show("RFID 13.56Mhz is not found!");
                return;
            }

            rfid = new NRfid1356Api.Rfid1356Api();

            // Builds 256 entries "00" to "FF", so an item's index equals its block number (i = 171
            // gives "AB"), and index 0x02 selects "02"; these strings reach the reader unchanged.
            for (int i = 0; i <= 255; i++)
            {
                cbxBlock.Items.Add(String.Format("{0:X2}", Convert.ToByte(i)));
            }
            cbxBlock.SelectedIndex = 0x02;

            // Key type and key set are also passed as their display text, for example "A" and "0".
            cbxKeyType.Items.Add("A");
            cbxKeyType.Items.Add("B");
            cbxKeyType.SelectedIndex = 0;

            cbxKeySet.Items.Add("0");
            cbxKeySet.Items.Add("1");
            cbxKeySet.Items.Add("2");
            cbxKeySet.SelectedIndex = 0;

            // Default texts for the shared write/APDU box, the key data box and the increment
            // amount.
            tbxWriteData.Text = "2C010000D3FEFFFF2C01000000FF00FF";
            tbxKeyData.Text = "FFFFFFFFFFFFFFFF";
            tbxIncDecValue.Text = "100";

            // No index is selected here; btnOpen_Click sets it from the reader after opening,
            // which raises SelectedIndexChanged and writes the same value back to the reader.
            cbxCardType.Items.Add("True");
            cbxCardType.Items.Add("False");
        }

        /// <summary>
        /// 사용 중인 모든 리소스를 정리합니다.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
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
            this.tbxResponse = new System.Windows.Forms.TextBox();
            this.btnDec = new System.Windows.Forms.Button();
            this.btnInc = new System.Windows.Forms.Button();
            this.tbxIncDecValue = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.btnKeyLoad = new System.Windows.Forms.Button();
            this.tbxKeyData = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.cbxKeySet = new System.Windows.Forms.ComboBox();
            this.cbxKeyType = new System.Windows.Forms.ComboBox();
            this.cbxBlock = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.btnApdu = new System.Windows.Forms.Button();
            this.btnWriteBlock = new System.Windows.Forms.Button();
            this.btnReadBlock = new System.Windows.Forms.Button();
            this.btnUid = new System.Windows.Forms.Button();
            this.tbxWriteData = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnIso15693 = new System.Windows.Forms.Button();
            this.btnAntOff = new System.Windows.Forms.Button();
            this.btnVer = new System.Windows.Forms.Button();
            this.btnClose = new System.Windows.Forms.Button();
            this.btnOpen = new System.Windows.Forms.Button();
            this.cbxCardType = new System.Windows.Forms.ComboBox();
            this.label7 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.SuspendLayout();

            this.panel1.Controls.Add(this.cbxCardType);
            this.panel1.Controls.Add(this.label7);
            this.panel1.Controls.Add(this.tbxResponse);
            this.panel1.Controls.Add(this.btnDec);
            this.panel1.Controls.Add(this.btnInc);
            this.panel1.Controls.Add(this.tbxIncDecValue);
            this.panel1.Controls.Add(this.label6);
            this.panel1.Controls.Add(this.btnKeyLoad);
            this.panel1.Controls.Add(this.tbxKeyData);
            this.panel1.Controls.Add(this.label5);
            this.panel1.Controls.Add(this.cbxKeySet);
            this.panel1.Controls.Add(this.cbxKeyType);
            this.panel1.Controls.Add(this.cbxBlock);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.btnApdu);
            this.panel1.Controls.Add(this.btnWriteBlock);
            this.panel1.Controls.Add(this.btnReadBlock);
            this.panel1.Controls.Add(this.btnUid);
            this.panel1.Controls.Add(this.tbxWriteData);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.btnIso15693);
            this.panel1.Controls.Add(this.btnAntOff);
            this.panel1.Controls.Add(this.btnVer);
            this.panel1.Controls.Add(this.btnClose);
            this.panel1.Controls.Add(this.btnOpen);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);

            this.tbxResponse.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxResponse.Location = new System.Drawing.Point(3, 28);
            this.tbxResponse.Multiline = true;
            this.tbxResponse.Name = "tbxResponse";
            this.tbxResponse.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.tbxResponse.Size = new System.Drawing.Size(233, 45);
            this.tbxResponse.TabIndex = 31;
            this.tbxResponse.WordWrap = false;

            this.btnDec.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnDec.Location = new System.Drawing.Point(151, 241);
            this.btnDec.Name = "btnDec";
            this.btnDec.Size = new System.Drawing.Size(65, 23);
            this.btnDec.TabIndex = 30;
            this.btnDec.Text = "Decrement";
            this.btnDec.Click += new System.EventHandler(this.btnDec_Click);

            this.btnInc.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnInc.Location = new System.Drawing.Point(77, 241);
            this.btnInc.Name = "btnInc";
            this.btnInc.Size = new System.Drawing.Size(65, 23);
            this.btnInc.TabIndex = 29;
            this.btnInc.Text = "Increment";
            this.btnInc.Click += new System.EventHandler(this.btnInc_Click);

            this.tbxIncDecValue.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxIncDecValue.Location = new System.Drawing.Point(14, 244);
            this.tbxIncDecValue.Name = "tbxIncDecValue";
            this.tbxIncDecValue.Size = new System.Drawing.Size(53, 19);
            this.tbxIncDecValue.TabIndex = 28;

            this.label6.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label6.Location = new System.Drawing.Point(9, 227);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(129, 14);
            this.label6.Text = "Increment or Decrement";

            this.btnKeyLoad.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnKeyLoad.Location = new System.Drawing.Point(167, 201);
            this.btnKeyLoad.Name = "btnKeyLoad";
            this.btnKeyLoad.Size = new System.Drawing.Size(65, 23);
            this.btnKeyLoad.TabIndex = 25;
            this.btnKeyLoad.Text = "KeyLoad";
            this.btnKeyLoad.Click += new System.EventHandler(this.btnKeyLoad_Click);

            this.tbxKeyData.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxKeyData.Location = new System.Drawing.Point(64, 203);
            this.tbxKeyData.Name = "tbxKeyData";
            this.tbxKeyData.Size = new System.Drawing.Size(97, 19);
            this.tbxKeyData.TabIndex = 24;

            this.label5.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label5.Location = new System.Drawing.Point(12, 205);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(49, 14);
            this.label5.Text = "KeyData";

            this.cbxKeySet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxKeySet.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.cbxKeySet.Location = new System.Drawing.Point(179, 179);
            this.cbxKeySet.Name = "cbxKeySet";
            this.cbxKeySet.Size = new System.Drawing.Size(53, 19);
            this.cbxKeySet.TabIndex = 21;

            this.cbxKeyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxKeyType.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.cbxKeyType.Location = new System.Drawing.Point(125, 179);
            this.cbxKeyType.Name = "cbxKeyType";
            this.cbxKeyType.Size = new System.Drawing.Size(53, 19);
            this.cbxKeyType.TabIndex = 20;

            this.cbxBlock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.cbxBlock.Location = new System.Drawing.Point(70, 179);
            this.cbxBlock.Name = "cbxBlock";
            this.cbxBlock.Size = new System.Drawing.Size(53, 19);
            this.cbxBlock.TabIndex = 19;

            this.label4.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label4.Location = new System.Drawing.Point(186, 163);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(46, 14);
            this.label4.Text = "KeySet";

            this.label3.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label3.Location = new System.Drawing.Point(125, 163);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(50, 14);
            this.label3.Text = "KeyType";

            this.label2.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label2.Location = new System.Drawing.Point(77, 163);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(37, 14);
            this.label2.Text = "Block";

            this.btnApdu.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnApdu.Location = new System.Drawing.Point(170, 137);
            this.btnApdu.Name = "btnApdu";
            this.btnApdu.Size = new System.Drawing.Size(65, 23);
            this.btnApdu.TabIndex = 12;
            this.btnApdu.Text = "APDU";
            this.btnApdu.Click += new System.EventHandler(this.btnApdu_Click);

            this.btnWriteBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnWriteBlock.Location = new System.Drawing.Point(105, 137);
            this.btnWriteBlock.Name = "btnWriteBlock";
            this.btnWriteBlock.Size = new System.Drawing.Size(64, 23);
            this.btnWriteBlock.TabIndex = 11;
            this.btnWriteBlock.Text = "WriteBlock";
            this.btnWriteBlock.Click += new System.EventHandler(this.btnWriteBlock_Click);

            this.btnReadBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnReadBlock.Location = new System.Drawing.Point(39, 137);
            this.btnReadBlock.Name = "btnReadBlock";
            this.btnReadBlock.Size = new System.Drawing.Size(64, 23);
            this.btnReadBlock.TabIndex = 10;
            this.btnReadBlock.Text = "ReadBlock";
            this.btnReadBlock.Click += new System.EventHandler(this.btnReadBlock_Click);

            this.btnUid.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnUid.Location = new System.Drawing.Point(3, 137);
            this.btnUid.Name = "btnUid";
            this.btnUid.Size = new System.Drawing.Size(34, 23);
            this.btnUid.TabIndex = 9;
            this.btnUid.Text = "UID";
            this.btnUid.Click += new System.EventHandler(this.btnUid_Click);

            this.tbxWriteData.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxWriteData.Location = new System.Drawing.Point(3, 91);
            this.tbxWriteData.Multiline = true;
            this.tbxWriteData.Name = "tbxWriteData";
            this.tbxWriteData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.tbxWriteData.Size = new System.Drawing.Size(233, 45);
            this.tbxWriteData.TabIndex = 8;
            this.tbxWriteData.WordWrap = false;

            this.label1.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label1.Location = new System.Drawing.Point(25, 75);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(191, 14);
            this.label1.Text = "WriteData(16Bytes) | 14443AB APDU";

            this.btnIso15693.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnIso15693.Location = new System.Drawing.Point(167, 3);
            this.btnIso15693.Name = "btnIso15693";
            this.btnIso15693.Size = new System.Drawing.Size(69, 23);
            this.btnIso15693.TabIndex = 5;
            this.btnIso15693.Text = "ISO-15693";
            this.btnIso15693.Click += new System.EventHandler(this.btnIso15693_Click);

            this.btnAntOff.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnAntOff.Location = new System.Drawing.Point(126, 3);
            this.btnAntOff.Name = "btnAntOff";
            this.btnAntOff.Size = new System.Drawing.Size(39, 23);
            this.btnAntOff.TabIndex = 4;
            this.btnAntOff.Text = "AntOff";
            this.btnAntOff.Click += new System.EventHandler(this.btnAntOff_Click);

            this.btnVer.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnVer.Location = new System.Drawing.Point(74, 3);
            this.btnVer.Name = "btnVer";
            this.btnVer.Size = new System.Drawing.Size(51, 23);
            this.btnVer.TabIndex = 2;
            this.btnVer.Text = "F/W Ver";
            this.btnVer.Click += new System.EventHandler(this.btnVer_Click);

            this.btnClose.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnClose.Location = new System.Drawing.Point(38, 3);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(35, 23);
            this.btnClose.TabIndex = 1;
            this.btnClose.Text = "Close";
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);

            this.btnOpen.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnOpen.Location = new System.Drawing.Point(3, 3);
            this.btnOpen.Name = "btnOpen";
            this.btnOpen.Size = new System.Drawing.Size(34, 23);
            this.btnOpen.TabIndex = 0;
            this.btnOpen.Text = "Open";
            this.btnOpen.Click += new System.EventHandler(this.btnOpen_Click);

            this.label7.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label7.Location = new System.Drawing.Point(9, 163);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(52, 14);
            this.label7.Text = "CardType";

            this.cbxCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCardType.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.cbxCardType.Location = new System.Drawing.Point(5, 179);
            this.cbxCardType.Name = "cbxCardType";
            this.cbxCardType.Size = new System.Drawing.Size(61, 19);
            this.cbxCardType.TabIndex = 40;
            this.cbxCardType.SelectedIndexChanged += new System.EventHandler(this.cbxCardType_SelectedIndexChanged);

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
        /// Used as the window caption in the constructor.
        /// </summary>
        public const string title = "RFID 13.56Mhz Example";
        /// <summary>
        /// Static, so it is shared by every Form1 instance; it stays set until Form1_Closing clears
        /// it.
        /// </summary>
        public static NRfid1356Api.Rfid1356Api rfid  = null;    // [static object]
        public NSysSvcApi.SysSvcApi sysService = null;
        /// <summary>
        /// Status of the most recent reader call; it starts as RESULT_FAIL, and each reader handler
        /// overwrites it before choosing the sound and log text.
        /// </summary>
        public NRfid1356Api.HF_RESULT result = NRfid1356Api.HF_RESULT.RESULT_FAIL;

        /// <summary>
        /// Disposes the service, closes the reader only if it is open, then clears the static
        /// reference; a new Form1 would create the reader again in its constructor.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (sysService != null) 
            {
                sysService.Dispose();
                sysService = null;
            }
            if (rfid != null) 
            { 
                if (rfid.IsOpen())
                    rfid.Close();
                rfid = null;
            }
        }
        // 문자열을 추가 
        public void AddString(string str)
        {
            // The check runs before appending, so a log of 1030 characters is wiped and then holds
            // only the new line; this keeps the text box bounded at roughly 1 KB plus one entry.
            if (tbxResponse.Text.Length > 1024)
                tbxResponse.Text = string.Empty;

            tbxResponse.Text = tbxResponse.Text.Insert(tbxResponse.Text.Length, str + "\r\n");
            // Moving the caret to the end and scrolling keeps the newest line visible.
            tbxResponse.Select(tbxResponse.Text.Length, 1);
            tbxResponse.ScrollToCaret();
        }

        /// <summary>
        /// Returns silently when the reader was never created; a second Open while already open is
        /// refused with a message.
        /// </summary>
        private void btnOpen_Click(object sender, System.EventArgs e)
        {
			if (rfid == null)
				return;

            if (rfid.IsOpen())
            {
                AddString("already opened.");
                return;
            }

            result = rfid.Open();
            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("Open: " + result.ToString());

            // Runs after every open attempt, even a failed one, copying the reader's
            // AppendCardType into the selector (true gives index 0).
            cbxCardType.SelectedIndex = rfid.AppendCardType ? 0 : 1;
        }

        /// <summary>
        /// Close leaves the reader object allocated, so Open can be pressed again afterwards.
        /// </summary>
        private void btnClose_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
                return;

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                return;
            }

            result = rfid.Close();
            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("Close: " + result.ToString());
        }

        private void btnVer_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            // The native call writes into this 64-character buffer; the text before the first NUL
            // is the result.
            System.Text.StringBuilder fwInfo = new System.Text.StringBuilder(64);
            string fwVersion = string.Empty;

            // The buffer's text is used only on RESULT_SUCCESS; on any other status only the
            // status name is logged.
            result = rfid.ReadFirmwareVersion(fwInfo);
            if (result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS)
            {
                fwVersion = fwInfo.ToString();
                AddString(fwVersion);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                AddString("ReadFirmwareVersion: " + result.ToString());
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
        }

        private void btnAntOff_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            // The status is stored before the sound and log lines read it, the same order every
            // reader handler uses.
            result = rfid.AntennaOff();

            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("AntennaOff: " + result.ToString());
        }

        /// <summary>
        /// Only the null check is made here; unlike the other reader buttons, the reader need not
        /// be open before Form2 is shown.
        /// </summary>
        private void btnIso15693_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                return;
            }

            Form2 _form = new Form2();
            _form.ShowDialog(); // 모달
        }

        private void btnUid_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            // Same buffer as the firmware read, but 2048 characters long. The UID text ends at the
            // first NUL.
            System.Text.StringBuilder uid = new System.Text.StringBuilder(2048);
            string uidString = string.Empty;

            result = rfid.MifareReadUid(uid);
            if (result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS)
            {
                uidString = uid.ToString();
                AddString(uidString);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                AddString("MifareReadUid: " + result.ToString());
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
        }

        private void btnReadBlock_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            // The block read result is returned through this 2048-character buffer and cut at the
            // first NUL.
            System.Text.StringBuilder readData = new System.Text.StringBuilder(2048);
            string readString = string.Empty;

            // SelectedItem is never null here, because the constructor selected an index in each
            // combo box whenever the reader exists; the defaults give block "02", key type "A",
            // key set "0".
            string block = cbxBlock.SelectedItem.ToString();
            string keyType = cbxKeyType.SelectedItem.ToString();
            string keySet = cbxKeySet.SelectedItem.ToString();

            result = rfid.MifareReadBlock(block, keyType, keySet, readData);
            if (result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS)
            {
                readString = readData.ToString();
                AddString(readString);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                AddString("MifareReadBlock: " + result.ToString());
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
        }

        private void btnWriteBlock_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            string block    = cbxBlock.SelectedItem.ToString();
            string keyType  = cbxKeyType.SelectedItem.ToString();
            string keySet   = cbxKeySet.SelectedItem.ToString();
            // Trim removes only surrounding whitespace; this handler checks neither the length nor
            // the hex format, so the reader call decides what it accepts.
            string writeData = tbxWriteData.Text.Trim();

            result = rfid.MifareWriteBlock(block, keyType, keySet, writeData);

            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("MifareWriteBlock: " + result.ToString());
        }

        private void btnApdu_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            // The reply buffer for an APDU is 64 characters, smaller than the 2048 used for UID
            // and block reads.
            System.Text.StringBuilder readData = new System.Text.StringBuilder(64);
            string readString   = string.Empty;
            // The same text box as WriteBlock supplies the command, as its label shows.
            string apdu         = tbxWriteData.Text.Trim();

            result = rfid.Iso14443APDU_Hx(apdu, readData);
            if (result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS)
            {
                readString = readData.ToString();
                AddString(readString);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                AddString("Iso14443APDU_Hx: " + result.ToString());
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
        }

        private void btnKeyLoad_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            string block    = cbxBlock.SelectedItem.ToString();
            string keyType  = cbxKeyType.SelectedItem.ToString();
            string keySet   = cbxKeySet.SelectedItem.ToString();
            // Block, key type and key set come from the same selectors used by read and write;
            // only the key text comes from tbxKeyData.
            string keyData  = tbxKeyData.Text.Trim();

            result = rfid.MifareKeyLoad(block, keyType, keySet, keyData);

            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("MifareKeyLoad: " + result.ToString());
        }

        private void btnInc_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            string  block       = cbxBlock.SelectedItem.ToString();
            string  keyType     = cbxKeyType.SelectedItem.ToString();
            string  keySet      = cbxKeySet.SelectedItem.ToString();
            UInt32  incValue    = 0;
                    
            // Convert.ToUInt32 parses decimal text: "100" gives 100, while an empty box, "-1",
            // "abc" or anything above 4294967295 throws. That is reported as invalid data, the
            // text is selected for correction, and the reader is not called.
            try
            {
                incValue = Convert.ToUInt32(tbxIncDecValue.Text.Trim());
            }
            catch (Exception exp)
            {
                System.Diagnostics.Debug.WriteLine(exp.Message);
                AddString("invalid data");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                tbxIncDecValue.Focus();
                tbxIncDecValue.SelectAll();
                return;
            }

            // The amount is passed as an unsigned 32-bit value together with the same block and
            // key selection as the other Mifare buttons.
            result = rfid.MifareIncrement(block, keyType, keySet, incValue);

            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("MifareIncrement: " + result.ToString());
        }

        private void btnDec_Click(object sender, System.EventArgs e)
        {
            if (rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            if (rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return;
            }

            string  block		= cbxBlock.SelectedItem.ToString();
            string  keyType		= cbxKeyType.SelectedItem.ToString();
            string  keySet		= cbxKeySet.SelectedItem.ToString();
            UInt32  decValue    = 0;

            // Same parsing and error path as btnInc_Click; only the reader call and the logged
            // name differ.
            try
            {
                decValue = Convert.ToUInt32(tbxIncDecValue.Text.Trim());
            }
            catch (Exception exp)
            {
                System.Diagnostics.Debug.WriteLine(exp.Message);
                AddString("invalid data");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                tbxIncDecValue.Focus();
                tbxIncDecValue.SelectAll();
                return;
            }

            result = rfid.MifareDecrement(block, keyType, keySet, decValue);

            _Native.Utils.PlaySound(result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");

            AddString("MifareDecrement: " + result.ToString());
        }

        private void cbxCardType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Index 0 ("True") maps to true and index 1 ("False") to false; the value is written
            // to the reader at once, including when btnOpen_Click changes the selection.
            bool _type = cbxCardType.SelectedIndex == 0 ? true : false;

            rfid.AppendCardType = _type;
        }
    }
}
