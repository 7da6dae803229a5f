/*
 * Edits the reader settings held by the static frmMain.rfid880api. The constructor copies power,
 * session, target and Q into the controls, and OK writes them back and sets DialogResult.OK. Power
 * is converted through nMaxPower in both directions, and the two enum arrays turn combo indexes
 * into reader values and back.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NRfidApi;

namespace RF900Demo
{
    /// <summary>
    /// Shows the reader's power, session, inventory target and Q value; OK sets them.
    /// </summary>
    public class frmOptions : System.Windows.Forms.Form
    {
        #region Form Controls
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.NumericUpDown nudPower;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox cbxSession;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ComboBox cbxTarget;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.NumericUpDown nudQValue;
        private System.Windows.Forms.Button btnOK;
        #endregion

        #region Fields
        // The list orders of the session and target combos.
        SESSION_TYPE[] sessions = { SESSION_TYPE.S0, SESSION_TYPE.S1, SESSION_TYPE.S2, SESSION_TYPE.S3 };
        INVENTORIED_STATE[] targets = { INVENTORIED_STATE.A, INVENTORIED_STATE.B, INVENTORIED_STATE.AB };
        /// <summary>
        /// Whole-dBm maximum, worked out once in the constructor and reused by btnOK_Click so both
        /// conversions agree.
        /// </summary>
        int nMaxPower;
        #endregion

        #region .Net Standard Template
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.nudPower = new System.Windows.Forms.NumericUpDown();
            this.label2 = new System.Windows.Forms.Label();
            this.cbxSession = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.cbxTarget = new System.Windows.Forms.ComboBox();
            this.label4 = new System.Windows.Forms.Label();
            this.nudQValue = new System.Windows.Forms.NumericUpDown();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 8);
            this.label1.Size = new System.Drawing.Size(90, 16);
            this.label1.Text = "Power (dBm)";
            // 
            // nudPower
            // 
            this.nudPower.Location = new System.Drawing.Point(100, 6);
            this.nudPower.Name = "nudPower";
            this.nudPower.Size = new System.Drawing.Size(80, 22);
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 36);
            this.label2.Size = new System.Drawing.Size(90, 16);
            this.label2.Text = "Session";
            // 
            // cbxSession
            // 
            this.cbxSession.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxSession.Items.Add("S0");
            this.cbxSession.Items.Add("S1");
            this.cbxSession.Items.Add("S2");
            this.cbxSession.Items.Add("S3");
            this.cbxSession.Location = new System.Drawing.Point(100, 34);
            this.cbxSession.Name = "cbxSession";
            this.cbxSession.Size = new System.Drawing.Size(80, 22);
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(4, 64);
            this.label3.Size = new System.Drawing.Size(90, 16);
            this.label3.Text = "Target";
            // 
            // cbxTarget
            // 
            this.cbxTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxTarget.Items.Add("A");
            this.cbxTarget.Items.Add("B");
            this.cbxTarget.Items.Add("AB");
            this.cbxTarget.Location = new System.Drawing.Point(100, 62);
            this.cbxTarget.Name = "cbxTarget";
            this.cbxTarget.Size = new System.Drawing.Size(80, 22);
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(4, 92);
            this.label4.Size = new System.Drawing.Size(90, 16);
            this.label4.Text = "Q";
            // 
            // nudQValue
            // 
            this.nudQValue.Location = new System.Drawing.Point(100, 90);
            this.nudQValue.Maximum = new decimal(15);
            this.nudQValue.Name = "nudQValue";
            this.nudQValue.Size = new System.Drawing.Size(80, 22);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(100, 122);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(60, 22);
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // frmOptions
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(240, 150);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.nudQValue);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.cbxTarget);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.cbxSession);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.nudPower);
            this.Controls.Add(this.label1);
            this.MinimizeBox = false;
            this.Name = "frmOptions";
            this.Text = "Options";
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// MaxPwr is in tenths of a dBm, and PowerLevel counts down from that maximum, so with
        /// MaxPwr 300 and PowerLevel 5 the power shown is 25.
        /// </summary>
        public frmOptions()
        {
            InitializeComponent();
            // The fraction is dropped: a MaxPwr of 305 gives 30.
            nMaxPower = (int)(frmMain.rfid880api.MaxPwr / 10);
            nudPower.Maximum = nMaxPower;
            nudPower.Value = nMaxPower - (int)frmMain.rfid880api.PowerLevel;
            // Array.IndexOf finds the reader's current value in the array whose order matches the
            // combo.
            cbxSession.SelectedIndex = Array.IndexOf(sessions, frmMain.rfid880api.Session);
            cbxTarget.SelectedIndex = Array.IndexOf(targets, frmMain.rfid880api.InventoryTarget);
            nudQValue.Value = frmMain.rfid880api.QValue;
        }

        private void btnOK_Click(object sender, System.EventArgs e)
        {
            // Inverse of the constructor's conversion: with nMaxPower 30 and 22 chosen, PowerLevel
            // becomes 8.
            frmMain.rfid880api.PowerLevel = (uint)(nMaxPower - (int)nudPower.Value);
            frmMain.rfid880api.Session = sessions[cbxSession.SelectedIndex];
            frmMain.rfid880api.InventoryTarget = targets[cbxTarget.SelectedIndex];
            // nudQValue allows 0 to 15, so the cast to uint cannot go negative.
            frmMain.rfid880api.QValue = (uint)nudQValue.Value;
            this.DialogResult = DialogResult.OK;
        }
    }
}
