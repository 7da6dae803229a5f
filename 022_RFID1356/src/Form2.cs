/*
 * An ISO-15693 tag screen that drives the reader object shared through Form1. The constructor
 * fills the block list with 00 to FF and the count list with 01 to 08, and puts defaults in the
 * text boxes. Each button handler first checks IsReady, then passes the selected or trimmed
 * strings to one reader call. It stores the return code in result, and ShowResult uses that code
 * to write a log line and play a sound. Form1 must have created and opened the reader before any
 * button can reach the tag.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace RFID_1356
{
    /// <summary>
    /// The ISO-15693 screen. It works through Form1.rfid, the reader Form1 opened.
    /// </summary>
    public class Form2 : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnUid;
        private System.Windows.Forms.TextBox tbxResponse;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbxBlock;
        private System.Windows.Forms.ComboBox cbxCount;
        private System.Windows.Forms.Button btnReadBlock;
        private System.Windows.Forms.Button btnWriteBlock;
        private System.Windows.Forms.Button btnLockBlock;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox tbxWriteData;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox tbxAfi;
        private System.Windows.Forms.Button btnReadAfi;
        private System.Windows.Forms.Button btnWriteAfi;
        private System.Windows.Forms.Button btnLockAfi;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox tbxDsfid;
        private System.Windows.Forms.Button btnWriteDsfid;
        private System.Windows.Forms.Button btnLockDsfid;
        /// <summary>
        /// 필수 디자이너 변수입니다.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        public Form2()
        {
            //
            // Windows Form 디자이너 지원에 필요합니다.
            //
            InitializeComponent();

            this.MinimizeBox = false;
            this.MaximizeBox = false;

            // Block and count are two uppercase hex digits, as Form1 sends its block numbers.
            for (int i = 0; i <= 255; i++)
            {
                // For example, i = 10 adds "0A" and i = 255 adds "FF"; i never exceeds 255, so
                // Convert.ToByte cannot overflow.
                cbxBlock.Items.Add(String.Format("{0:X2}", Convert.ToByte(i)));
            }
            // Selecting the first item means SelectedItem is never null when the handlers call
            // SelectedItem.ToString().
            cbxBlock.SelectedIndex = 0;

            // The counts run from 1 to 8, so index 0 is "01".
            for (int i = 1; i <= 8; i++)
            {
                cbxCount.Items.Add(String.Format("{0:X2}", Convert.ToByte(i)));
            }
            cbxCount.SelectedIndex = 0;

            // Eight characters fill the four bytes the WriteData label asks for.
            tbxWriteData.Text = "00000000";
            tbxAfi.Text = "00";
            tbxDsfid.Text = "00";
        }

        /// <summary>
        /// 사용 중인 모든 리소스를 정리합니다.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never assigns components, so it stays null and only the base
            // disposal runs.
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
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnUid = new System.Windows.Forms.Button();
            this.tbxResponse = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.cbxBlock = new System.Windows.Forms.ComboBox();
            this.cbxCount = new System.Windows.Forms.ComboBox();
            this.btnReadBlock = new System.Windows.Forms.Button();
            this.btnWriteBlock = new System.Windows.Forms.Button();
            this.btnLockBlock = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.tbxWriteData = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.tbxAfi = new System.Windows.Forms.TextBox();
            this.btnReadAfi = new System.Windows.Forms.Button();
            this.btnWriteAfi = new System.Windows.Forms.Button();
            this.btnLockAfi = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.tbxDsfid = new System.Windows.Forms.TextBox();
            this.btnWriteDsfid = new System.Windows.Forms.Button();
            this.btnLockDsfid = new System.Windows.Forms.Button();
            this.panel1.SuspendLayout();
            this.SuspendLayout();

            this.panel1.Controls.Add(this.btnLockDsfid);
            this.panel1.Controls.Add(this.btnWriteDsfid);
            this.panel1.Controls.Add(this.tbxDsfid);
            this.panel1.Controls.Add(this.label5);
            this.panel1.Controls.Add(this.btnLockAfi);
            this.panel1.Controls.Add(this.btnWriteAfi);
            this.panel1.Controls.Add(this.btnReadAfi);
            this.panel1.Controls.Add(this.tbxAfi);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.tbxWriteData);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.btnLockBlock);
            this.panel1.Controls.Add(this.btnWriteBlock);
            this.panel1.Controls.Add(this.btnReadBlock);
            this.panel1.Controls.Add(this.cbxCount);
            this.panel1.Controls.Add(this.cbxBlock);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.tbxResponse);
            this.panel1.Controls.Add(this.btnUid);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);

            this.btnUid.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnUid.Location = new System.Drawing.Point(3, 3);
            this.btnUid.Name = "btnUid";
            this.btnUid.Size = new System.Drawing.Size(34, 23);
            this.btnUid.TabIndex = 0;
            this.btnUid.Text = "UID";
            this.btnUid.Click += new System.EventHandler(this.btnUid_Click);

            this.tbxResponse.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxResponse.Location = new System.Drawing.Point(3, 28);
            this.tbxResponse.Multiline = true;
            this.tbxResponse.Name = "tbxResponse";
            this.tbxResponse.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.tbxResponse.Size = new System.Drawing.Size(233, 45);
            this.tbxResponse.TabIndex = 1;
            this.tbxResponse.WordWrap = false;

            this.label1.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label1.Location = new System.Drawing.Point(9, 77);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(37, 14);
            this.label1.Text = "Block";

            this.label2.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label2.Location = new System.Drawing.Point(70, 77);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(37, 14);
            this.label2.Text = "Count";

            this.cbxBlock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.cbxBlock.Location = new System.Drawing.Point(5, 93);
            this.cbxBlock.Name = "cbxBlock";
            this.cbxBlock.Size = new System.Drawing.Size(61, 19);
            this.cbxBlock.TabIndex = 2;

            this.cbxCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxCount.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.cbxCount.Location = new System.Drawing.Point(70, 93);
            this.cbxCount.Name = "cbxCount";
            this.cbxCount.Size = new System.Drawing.Size(53, 19);
            this.cbxCount.TabIndex = 3;

            this.btnReadBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnReadBlock.Location = new System.Drawing.Point(3, 116);
            this.btnReadBlock.Name = "btnReadBlock";
            this.btnReadBlock.Size = new System.Drawing.Size(75, 23);
            this.btnReadBlock.TabIndex = 4;
            this.btnReadBlock.Text = "ReadBlock";
            this.btnReadBlock.Click += new System.EventHandler(this.btnReadBlock_Click);

            this.btnWriteBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnWriteBlock.Location = new System.Drawing.Point(80, 116);
            this.btnWriteBlock.Name = "btnWriteBlock";
            this.btnWriteBlock.Size = new System.Drawing.Size(75, 23);
            this.btnWriteBlock.TabIndex = 5;
            this.btnWriteBlock.Text = "WriteBlock";
            this.btnWriteBlock.Click += new System.EventHandler(this.btnWriteBlock_Click);

            this.btnLockBlock.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnLockBlock.Location = new System.Drawing.Point(157, 116);
            this.btnLockBlock.Name = "btnLockBlock";
            this.btnLockBlock.Size = new System.Drawing.Size(75, 23);
            this.btnLockBlock.TabIndex = 6;
            this.btnLockBlock.Text = "LockBlock";
            this.btnLockBlock.Click += new System.EventHandler(this.btnLockBlock_Click);

            this.label3.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label3.Location = new System.Drawing.Point(9, 143);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(191, 14);
            this.label3.Text = "WriteData(4Bytes)";

            this.tbxWriteData.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxWriteData.Location = new System.Drawing.Point(3, 159);
            this.tbxWriteData.Name = "tbxWriteData";
            this.tbxWriteData.Size = new System.Drawing.Size(233, 19);
            this.tbxWriteData.TabIndex = 7;

            this.label4.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label4.Location = new System.Drawing.Point(3, 187);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(32, 14);
            this.label4.Text = "AFI";

            this.tbxAfi.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxAfi.Location = new System.Drawing.Point(37, 184);
            this.tbxAfi.Name = "tbxAfi";
            this.tbxAfi.Size = new System.Drawing.Size(30, 19);
            this.tbxAfi.TabIndex = 8;

            this.btnReadAfi.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnReadAfi.Location = new System.Drawing.Point(70, 182);
            this.btnReadAfi.Name = "btnReadAfi";
            this.btnReadAfi.Size = new System.Drawing.Size(52, 23);
            this.btnReadAfi.TabIndex = 9;
            this.btnReadAfi.Text = "ReadAFI";
            this.btnReadAfi.Click += new System.EventHandler(this.btnReadAfi_Click);

            this.btnWriteAfi.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnWriteAfi.Location = new System.Drawing.Point(124, 182);
            this.btnWriteAfi.Name = "btnWriteAfi";
            this.btnWriteAfi.Size = new System.Drawing.Size(55, 23);
            this.btnWriteAfi.TabIndex = 10;
            this.btnWriteAfi.Text = "WriteAFI";
            this.btnWriteAfi.Click += new System.EventHandler(this.btnWriteAfi_Click);

            this.btnLockAfi.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnLockAfi.Location = new System.Drawing.Point(181, 182);
            this.btnLockAfi.Name = "btnLockAfi";
            this.btnLockAfi.Size = new System.Drawing.Size(55, 23);
            this.btnLockAfi.TabIndex = 11;
            this.btnLockAfi.Text = "LockAFI";
            this.btnLockAfi.Click += new System.EventHandler(this.btnLockAfi_Click);

            this.label5.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.label5.Location = new System.Drawing.Point(3, 213);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(34, 14);
            this.label5.Text = "DSFID";

            this.tbxDsfid.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.tbxDsfid.Location = new System.Drawing.Point(37, 210);
            this.tbxDsfid.Name = "tbxDsfid";
            this.tbxDsfid.Size = new System.Drawing.Size(30, 19);
            this.tbxDsfid.TabIndex = 12;

            this.btnWriteDsfid.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnWriteDsfid.Location = new System.Drawing.Point(70, 208);
            this.btnWriteDsfid.Name = "btnWriteDsfid";
            this.btnWriteDsfid.Size = new System.Drawing.Size(80, 23);
            this.btnWriteDsfid.TabIndex = 13;
            this.btnWriteDsfid.Text = "WriteDSFID";
            this.btnWriteDsfid.Click += new System.EventHandler(this.btnWriteDsfid_Click);

            this.btnLockDsfid.Font = new System.Drawing.Font("Tahoma", 8F, ((System.Drawing.FontStyle)(System.Drawing.FontStyle.Regular)));
            this.btnLockDsfid.Location = new System.Drawing.Point(152, 208);
            this.btnLockDsfid.Name = "btnLockDsfid";
            this.btnLockDsfid.Size = new System.Drawing.Size(84, 23);
            this.btnLockDsfid.TabIndex = 14;
            this.btnLockDsfid.Text = "LockDSFID";
            this.btnLockDsfid.Click += new System.EventHandler(this.btnLockDsfid_Click);

            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.panel1);
            this.Name = "Form2";
            this.Text = "ISO-15693";
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
        /// <summary>
        /// Holds the return code of the last reader call and starts at RESULT_FAIL. Each handler
        /// assigns it before calling ShowResult, which reads it.
        /// </summary>
        public NRfid1356Api.HF_RESULT result = NRfid1356Api.HF_RESULT.RESULT_FAIL;

        // 문자열을 추가 
        public void AddString(string str)
        {
            // Same log as Form1: cleared past 1024 characters, one line an entry, scrolled to the end.
            if (tbxResponse.Text.Length > 1024)
                tbxResponse.Text = string.Empty;

            // Inserting at Length appends. The clear check runs before the append, so the text can
            // pass 1024 by one entry. For example, 1020 characters plus a 10-character entry gives
            // 1032, and the next call clears it.
            tbxResponse.Text = tbxResponse.Text.Insert(tbxResponse.Text.Length, str + "\r\n");
            // This puts the caret at the end so that ScrollToCaret shows the newest line.
            tbxResponse.Select(tbxResponse.Text.Length, 1);
            tbxResponse.ScrollToCaret();
        }

        /// <summary>
        /// The guards every Form1 button has: logs "rfid is NULL" or "not opened." and plays
        /// Fail.wav when the reader cannot be used.
        /// </summary>
        private bool IsReady()
        {
            // The null check comes first so that IsOpen is never called on a missing reader.
            if (Form1.rfid == null)
            {
                AddString("rfid is NULL");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return false;
            }

            if (Form1.rfid.IsOpen() == false)
            {
                AddString("not opened.");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Logs the text the call filled in when it succeeded and there is one, else the call's
        /// name and result, and plays the matching sound.
        /// </summary>
        private void ShowResult(string name, string data)
        {
            // Only RESULT_SUCCESS counts as success; every other code is logged as a failure.
            bool success = result == NRfid1356Api.HF_RESULT.RESULT_SUCCESS;
            // Calls that pass null log the name and code, for example "Iso15693WriteBlock:
            // RESULT_SUCCESS". A successful read with an empty buffer logs an empty line, because
            // "" is not null.
            AddString(success && data != null ? data : name + ": " + result.ToString());
            _Native.Utils.PlaySound(success ? "\\Windows\\Success.wav" : "\\Windows\\Fail.wav");
        }

        private void btnUid_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // The native call writes into this buffer; the text ends at the first NUL.
            System.Text.StringBuilder uid = new System.Text.StringBuilder(2048);
            // result is set before ShowResult, which depends on it to choose between the UID text
            // and the failure line.
            result = Form1.rfid.Iso15693ReadUid(uid);
            ShowResult("Iso15693ReadUid", uid.ToString());
        }

        private void btnReadBlock_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            System.Text.StringBuilder readData = new System.Text.StringBuilder(2048);
            // Block and count go to the reader as the hex strings shown, for example "0A" and
            // "02".
            result = Form1.rfid.Iso15693ReadBlock(cbxBlock.SelectedItem.ToString(), cbxCount.SelectedItem.ToString(), readData);
            ShowResult("Iso15693ReadBlock", readData.ToString());
        }

        private void btnWriteBlock_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // Only the surrounding white space is removed before the typed data goes to the
            // reader.
            result = Form1.rfid.Iso15693WriteBlock(cbxBlock.SelectedItem.ToString(), tbxWriteData.Text.Trim());
            ShowResult("Iso15693WriteBlock", null);
        }

        private void btnLockBlock_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // Locking uses only the block selection and ignores the count.
            result = Form1.rfid.Iso15693LockBlock(cbxBlock.SelectedItem.ToString());
            ShowResult("Iso15693LockBlock", null);
        }

        private void btnReadAfi_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // The tag's DSFID comes back in the first buffer and its AFI in the second.
            System.Text.StringBuilder dsfid = new System.Text.StringBuilder(64);
            System.Text.StringBuilder afi = new System.Text.StringBuilder(64);
            result = Form1.rfid.Iso15693ReadAfi(dsfid, afi);
            // This text is never null, so a successful read always logs both values, even when
            // they are empty.
            ShowResult("Iso15693ReadAfi", "AFI: " + afi.ToString() + ", DSFID: " + dsfid.ToString());
        }

        private void btnWriteAfi_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // The AFI text is passed as typed, minus surrounding white space.
            result = Form1.rfid.Iso15693WriteAfi(tbxAfi.Text.Trim());
            ShowResult("Iso15693WriteAfi", null);
        }

        private void btnLockAfi_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // AFI and DSFID locks take no arguments and act on whatever tag the reader addresses.
            result = Form1.rfid.Iso15693LockAfi();
            ShowResult("Iso15693LockAfi", null);
        }

        private void btnWriteDsfid_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            // The DSFID text is trimmed the same way as the AFI text.
            result = Form1.rfid.Iso15693WriteDsfid(tbxDsfid.Text.Trim());
            ShowResult("Iso15693WriteDsfid", null);
        }

        private void btnLockDsfid_Click(object sender, System.EventArgs e)
        {
            if (IsReady() == false)
                return;

            result = Form1.rfid.Iso15693LockDsfid();
            ShowResult("Iso15693LockDsfid", null);
        }
    }
}
