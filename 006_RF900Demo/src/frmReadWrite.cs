/*
 * Reads or writes words of a tag memory bank through the static frmMain.rfid880api and logs each
 * outcome in the list box. Both buttons build a fresh mask from the target text with TargetMask,
 * map the bank combo through SelectedMemBank, and pass the word pointer and the trimmed access
 * password. A successful read also copies its text into the data box, which a write then sends.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NRfidApi;

namespace RF900Demo
{
    /// <summary>
    /// Reads or writes a memory bank of the tag with the given EPC (any tag when it is empty).
    /// </summary>
    public class frmReadWrite : System.Windows.Forms.Form
    {
        #region Form Controls
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tbxTargetTag;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbxMemBank;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown nudWordPtr;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown nudWordCnt;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox tbxAccessPassword;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.TextBox tbxData;
        private System.Windows.Forms.Button btnRead;
        private System.Windows.Forms.Button btnWrite;
        private System.Windows.Forms.ListBox listBox1;
        #endregion

        #region .Net Standard Template
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.tbxTargetTag = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbxMemBank = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.nudWordPtr = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.nudWordCnt = new System.Windows.Forms.NumericUpDown();
            this.label5 = new System.Windows.Forms.Label();
            this.tbxAccessPassword = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.tbxData = new System.Windows.Forms.TextBox();
            this.btnRead = new System.Windows.Forms.Button();
            this.btnWrite = new System.Windows.Forms.Button();
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 6);
            this.label1.Size = new System.Drawing.Size(50, 16);
            this.label1.Text = "Target";
            // 
            // tbxTargetTag
            // 
            this.tbxTargetTag.Location = new System.Drawing.Point(56, 4);
            this.tbxTargetTag.Name = "tbxTargetTag";
            this.tbxTargetTag.Size = new System.Drawing.Size(180, 21);
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 30);
            this.label2.Size = new System.Drawing.Size(50, 16);
            this.label2.Text = "Bank";
            // 
            // cbxMemBank
            // 
            this.cbxMemBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxMemBank.Items.Add("RESERVED");
            this.cbxMemBank.Items.Add("EPC");
            this.cbxMemBank.Items.Add("TID");
            this.cbxMemBank.Items.Add("USER");
            this.cbxMemBank.Location = new System.Drawing.Point(56, 28);
            this.cbxMemBank.Name = "cbxMemBank";
            this.cbxMemBank.Size = new System.Drawing.Size(100, 22);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(4, 54);
            this.label3.Size = new System.Drawing.Size(50, 16);
            this.label3.Text = "Ptr";
            // 
            // nudWordPtr
            // 
            this.nudWordPtr.Location = new System.Drawing.Point(56, 52);
            this.nudWordPtr.Maximum = new decimal(255);
            this.nudWordPtr.Name = "nudWordPtr";
            this.nudWordPtr.Size = new System.Drawing.Size(60, 22);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(124, 54);
            this.label4.Size = new System.Drawing.Size(50, 16);
            this.label4.Text = "Count";
            // 
            // nudWordCnt
            // 
            this.nudWordCnt.Location = new System.Drawing.Point(176, 52);
            this.nudWordCnt.Maximum = new decimal(255);
            this.nudWordCnt.Minimum = new decimal(1);
            this.nudWordCnt.Name = "nudWordCnt";
            this.nudWordCnt.Size = new System.Drawing.Size(60, 22);
            this.nudWordCnt.Value = new decimal(1);
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(4, 78);
            this.label5.Size = new System.Drawing.Size(50, 16);
            this.label5.Text = "Pwd";
            // 
            // tbxAccessPassword
            // 
            this.tbxAccessPassword.Location = new System.Drawing.Point(56, 76);
            this.tbxAccessPassword.Name = "tbxAccessPassword";
            this.tbxAccessPassword.Size = new System.Drawing.Size(180, 21);
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(4, 102);
            this.label6.Size = new System.Drawing.Size(50, 16);
            this.label6.Text = "Data";
            // 
            // tbxData
            // 
            this.tbxData.Location = new System.Drawing.Point(56, 100);
            this.tbxData.Name = "tbxData";
            this.tbxData.Size = new System.Drawing.Size(180, 21);
            // 
            // btnRead
            // 
            this.btnRead.Location = new System.Drawing.Point(56, 124);
            this.btnRead.Name = "btnRead";
            this.btnRead.Size = new System.Drawing.Size(60, 22);
            this.btnRead.Text = "Read";
            this.btnRead.Click += new System.EventHandler(this.btnRead_Click);
            // 
            // btnWrite
            // 
            this.btnWrite.Location = new System.Drawing.Point(124, 124);
            this.btnWrite.Name = "btnWrite";
            this.btnWrite.Size = new System.Drawing.Size(60, 22);
            this.btnWrite.Text = "Write";
            this.btnWrite.Click += new System.EventHandler(this.btnWrite_Click);
            // 
            // listBox1
            // 
            this.listBox1.Location = new System.Drawing.Point(4, 150);
            this.listBox1.Name = "listBox1";
            this.listBox1.Size = new System.Drawing.Size(232, 114);
            // 
            // frmReadWrite
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(240, 268);
            this.Controls.Add(this.listBox1);
            this.Controls.Add(this.btnWrite);
            this.Controls.Add(this.btnRead);
            this.Controls.Add(this.tbxData);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.tbxAccessPassword);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.nudWordCnt);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.nudWordPtr);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.cbxMemBank);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.tbxTargetTag);
            this.Controls.Add(this.label1);
            this.MinimizeBox = false;
            this.Name = "frmReadWrite";
            this.Text = "Read/Write";
            this.ResumeLayout(false);
        }
        #endregion

        public frmReadWrite(string epc)
        {
            InitializeComponent();
            tbxTargetTag.Text = epc;
            // Starting values are the EPC bank (index 1), word pointer 2 and count 6; the pointer
            // allows 0 to 255, the count 1 to 255.
            cbxMemBank.SelectedIndex = 1;
            nudWordPtr.Value = 2;
            nudWordCnt.Value = 6;
        }

        public void AddString(string str)
        {
            listBox1.Items.Add(str);
            // Selecting the last item keeps the newest line in view.
            listBox1.SelectedIndex = listBox1.Items.Count - 1;
        }

        /// <summary>
        /// The bank list holds RESERVED, EPC, TID and USER in this order.
        /// </summary>
        private MEM_BANK SelectedMemBank()
        {
            MEM_BANK[] banks = { MEM_BANK.MEM_BANK_RESERVED, MEM_BANK.MEM_BANK_EPC, MEM_BANK.MEM_BANK_TID, MEM_BANK.MEM_BANK_USER };
            // The array order must match cbxMemBank's items; index 3 gives MEM_BANK_USER.
            return banks[cbxMemBank.SelectedIndex];
        }

        /// <summary>
        /// With a target EPC the command reaches only the tag whose EPC (after CRC and PC) matches.
        /// </summary>
        private RFIDMASKPARAMS TargetMask()
        {
            RFIDMASKPARAMS mask = new RFIDMASKPARAMS();
            // Text that is empty or only spaces leaves the mask as newly constructed.
            if (tbxTargetTag.Text.Trim().Length > 0)
            {
                mask.MemBank = MEM_BANK.MEM_BANK_EPC;
                mask.nOffSet = 8;
                mask.MaskPattern = tbxTargetTag.Text.Trim();
            }
            return mask;
        }

        private void btnRead_Click(object sender, System.EventArgs e)
        {
            RFIDMASKPARAMS mask = TargetMask();
            // A 1024-character string of null characters is handed to ReadMemBank as the buffer
            // for the data read.
            string buff = new string(new char[1024]);
            Cursor.Current = Cursors.WaitCursor;
            RFID_RESULT result = frmMain.rfid880api.ReadMemBank(true, SelectedMemBank(), (uint)nudWordPtr.Value, (uint)nudWordCnt.Value,
                false, tbxAccessPassword.Text.Trim(), ref mask, buff);
            Cursor.Current = Cursors.Default;
            if (result == RFID_RESULT.RFID_RESULT_SUCCESS)
            {
                // Only the text before the first null character is kept; on failure the data box
                // is left as it was.
                tbxData.Text = buff.Substring(0, buff.IndexOf('\0'));
                AddString("Read : " + tbxData.Text);
            }
            else
            {
                AddString("Read : " + result.ToString());
            }
        }

        private void btnWrite_Click(object sender, System.EventArgs e)
        {
            RFIDMASKPARAMS mask = TargetMask();
            Cursor.Current = Cursors.WaitCursor;
            // The data box text, trimmed, is written starting at the chosen word pointer.
            RFID_RESULT result = frmMain.rfid880api.WriteMemBank(true, SelectedMemBank(), (uint)nudWordPtr.Value, tbxData.Text.Trim(),
                false, tbxAccessPassword.Text.Trim(), ref mask);
            Cursor.Current = Cursors.Default;
            AddString("Write : " + result.ToString());
        }
    }
}
