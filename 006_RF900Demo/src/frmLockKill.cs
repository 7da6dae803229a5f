/*
 * Runs lock, unlock, permalock and kill commands through the static frmMain.rfid880api and logs
 * each RFID_RESULT in the list box. Every button handler first builds a fresh mask from the target
 * text with TargetMask, then passes it by ref along with the trimmed password. The lock, unlock
 * and permalock handlers also turn the field combo's index into the reader's field type, so the
 * combo items and the permalock array must keep the same order.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NRfidApi;

namespace RF900Demo
{
    /// <summary>
    /// Locks, unlocks or permalocks a field of the tag with the given EPC, or kills it.
    /// </summary>
    public class frmLockKill : System.Windows.Forms.Form
    {
        #region Form Controls
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tbxTargetTag;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbxField;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox tbxAccessPassword;
        private System.Windows.Forms.Button btnLock;
        private System.Windows.Forms.Button btnUnLock;
        private System.Windows.Forms.Button btnPermalock;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox tbxKillPassword;
        private System.Windows.Forms.Button btnKill;
        private System.Windows.Forms.ListBox listBox1;
        #endregion

        #region .Net Standard Template
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.tbxTargetTag = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.cbxField = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.tbxAccessPassword = new System.Windows.Forms.TextBox();
            this.btnLock = new System.Windows.Forms.Button();
            this.btnUnLock = new System.Windows.Forms.Button();
            this.btnPermalock = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.tbxKillPassword = new System.Windows.Forms.TextBox();
            this.btnKill = new System.Windows.Forms.Button();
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
            this.label2.Text = "Field";
            // 
            // cbxField
            // 
            this.cbxField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxField.Items.Add("Kill password");
            this.cbxField.Items.Add("Access password");
            this.cbxField.Items.Add("EPC");
            this.cbxField.Items.Add("TID");
            this.cbxField.Items.Add("USER");
            this.cbxField.Location = new System.Drawing.Point(56, 28);
            this.cbxField.Name = "cbxField";
            this.cbxField.Size = new System.Drawing.Size(180, 22);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(4, 54);
            this.label3.Size = new System.Drawing.Size(50, 16);
            this.label3.Text = "Pwd";
            // 
            // tbxAccessPassword
            // 
            this.tbxAccessPassword.Location = new System.Drawing.Point(56, 52);
            this.tbxAccessPassword.Name = "tbxAccessPassword";
            this.tbxAccessPassword.Size = new System.Drawing.Size(180, 21);
            // 
            // btnLock
            // 
            this.btnLock.Location = new System.Drawing.Point(4, 76);
            this.btnLock.Name = "btnLock";
            this.btnLock.Size = new System.Drawing.Size(74, 22);
            this.btnLock.Text = "Lock";
            this.btnLock.Click += new System.EventHandler(this.btnLock_Click);
            // 
            // btnUnLock
            // 
            this.btnUnLock.Location = new System.Drawing.Point(83, 76);
            this.btnUnLock.Name = "btnUnLock";
            this.btnUnLock.Size = new System.Drawing.Size(74, 22);
            this.btnUnLock.Text = "UnLock";
            this.btnUnLock.Click += new System.EventHandler(this.btnUnLock_Click);
            // 
            // btnPermalock
            // 
            this.btnPermalock.Location = new System.Drawing.Point(162, 76);
            this.btnPermalock.Name = "btnPermalock";
            this.btnPermalock.Size = new System.Drawing.Size(74, 22);
            this.btnPermalock.Text = "Permalock";
            this.btnPermalock.Click += new System.EventHandler(this.btnPermalock_Click);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(4, 106);
            this.label4.Size = new System.Drawing.Size(50, 16);
            this.label4.Text = "Kill Pwd";
            // 
            // tbxKillPassword
            // 
            this.tbxKillPassword.Location = new System.Drawing.Point(56, 104);
            this.tbxKillPassword.Name = "tbxKillPassword";
            this.tbxKillPassword.Size = new System.Drawing.Size(112, 21);
            // 
            // btnKill
            // 
            this.btnKill.Location = new System.Drawing.Point(176, 104);
            this.btnKill.Name = "btnKill";
            this.btnKill.Size = new System.Drawing.Size(60, 22);
            this.btnKill.Text = "Kill";
            this.btnKill.Click += new System.EventHandler(this.btnKill_Click);
            // 
            // listBox1
            // 
            this.listBox1.Location = new System.Drawing.Point(4, 132);
            this.listBox1.Name = "listBox1";
            this.listBox1.Size = new System.Drawing.Size(232, 132);
            // 
            // frmLockKill
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(240, 268);
            this.Controls.Add(this.listBox1);
            this.Controls.Add(this.btnKill);
            this.Controls.Add(this.tbxKillPassword);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.btnPermalock);
            this.Controls.Add(this.btnUnLock);
            this.Controls.Add(this.btnLock);
            this.Controls.Add(this.tbxAccessPassword);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.cbxField);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.tbxTargetTag);
            this.Controls.Add(this.label1);
            this.MinimizeBox = false;
            this.Name = "frmLockKill";
            this.Text = "Lock/Kill";
            this.ResumeLayout(false);
        }
        #endregion

        public frmLockKill(string epc)
        {
            InitializeComponent();
            // The EPC passed in becomes the target, and EPC (index 2) is the field chosen at
            // start.
            tbxTargetTag.Text = epc;
            cbxField.SelectedIndex = 2;
        }

        public void AddString(string str)
        {
            listBox1.Items.Add(str);
            // Selecting the last item keeps the newest result in view.
            listBox1.SelectedIndex = listBox1.Items.Count - 1;
        }

        /// <summary>
        /// With a target EPC the command reaches only the tag whose EPC (after CRC and PC) matches.
        /// </summary>
        private RFIDMASKPARAMS TargetMask()
        {
            RFIDMASKPARAMS mask = new RFIDMASKPARAMS();
            // Text that is empty or only spaces leaves the mask as newly constructed, with no
            // member set here.
            if (tbxTargetTag.Text.Trim().Length > 0)
            {
                mask.MemBank = MEM_BANK.MEM_BANK_EPC;
                mask.nOffSet = 8;
                mask.MaskPattern = tbxTargetTag.Text.Trim();
            }
            return mask;
        }

        /// <summary>
        /// The field list holds kill password, access password, EPC, TID and USER in this order.
        /// </summary>
        private LOCKUNLOCKFIELD SelectedFields()
        {
            LOCKUNLOCKFIELD fields = new LOCKUNLOCKFIELD();
            // With an item selected, exactly one flag is true; index 4 sets only bUSER.
            fields.bKillPassword = (cbxField.SelectedIndex == 0);
            fields.bAccessPassword = (cbxField.SelectedIndex == 1);
            fields.bEPC = (cbxField.SelectedIndex == 2);
            fields.bTID = (cbxField.SelectedIndex == 3);
            fields.bUSER = (cbxField.SelectedIndex == 4);
            return fields;
        }

        private void btnLock_Click(object sender, System.EventArgs e)
        {
            // The mask is rebuilt on every click, so edits to the target take effect at once.
            RFIDMASKPARAMS mask = TargetMask();
            RFID_RESULT result = frmMain.rfid880api.LockField(true, SelectedFields(), false, tbxAccessPassword.Text.Trim(), ref mask);
            AddString("Lock : " + result.ToString());
        }

        private void btnUnLock_Click(object sender, System.EventArgs e)
        {
            RFIDMASKPARAMS mask = TargetMask();
            RFID_RESULT result = frmMain.rfid880api.UnLockField(true, SelectedFields(), false, tbxAccessPassword.Text.Trim(), ref mask);
            AddString("UnLock : " + result.ToString());
        }

        private void btnPermalock_Click(object sender, System.EventArgs e)
        {
            // Indexed by cbxField.SelectedIndex, so its order must match the combo's items: index
            // 3, TID, picks PERMALOCK_TID.
            PERMALOCK_FIELD[] fields = { PERMALOCK_FIELD.PERMALOCK_KILLPWD, PERMALOCK_FIELD.PERMALOCK_ACCEPWD,
                PERMALOCK_FIELD.PERMALOCK_EPC, PERMALOCK_FIELD.PERMALOCK_TID, PERMALOCK_FIELD.PERMALOCK_USER };
            RFIDMASKPARAMS mask = TargetMask();
            RFID_RESULT result = frmMain.rfid880api.Permalock(true, fields[cbxField.SelectedIndex], true, false, tbxAccessPassword.Text.Trim(), ref mask);
            AddString("Permalock : " + result.ToString());
        }

        private void btnKill_Click(object sender, System.EventArgs e)
        {
            RFIDMASKPARAMS mask = TargetMask();
            // Kill takes the kill password box and uses neither the field combo nor the access
            // password.
            RFID_RESULT result = frmMain.rfid880api.KillTag(true, tbxKillPassword.Text.Trim(), false, ref mask);
            AddString("Kill : " + result.ToString());
        }
    }
}
