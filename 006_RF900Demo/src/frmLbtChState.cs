/*
 * Lists the reader's hopping mode and maximum power, read from the static frmMain.rfid880api, in a
 * dialog that the OK button closes through its DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NRfidApi;

namespace RF900Demo
{
    /// <summary>
    /// Shows the LBT (listen before talk) state of the reader: its hopping mode and maximum power.
    /// </summary>
    public class frmLbtChState : System.Windows.Forms.Form
    {
        #region Form Controls
        private System.Windows.Forms.ListBox listBox1;
        private System.Windows.Forms.Button btnOK;
        #endregion

        #region .Net Standard Template
        private void InitializeComponent()
        {
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // listBox1
            // 
            this.listBox1.Location = new System.Drawing.Point(4, 4);
            this.listBox1.Name = "listBox1";
            this.listBox1.Size = new System.Drawing.Size(232, 80);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(90, 90);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(60, 22);
            this.btnOK.Text = "OK";
            // 
            // frmLbtChState
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(240, 120);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.listBox1);
            this.MinimizeBox = false;
            this.Name = "frmLbtChState";
            this.Text = "LBT Ch State";
            this.ResumeLayout(false);
        }
        #endregion

        public frmLbtChState()
        {
            InitializeComponent();
            // Both values are read once here, so the list does not change while the form stays
            // open.
            listBox1.Items.Add("Hopping Mode : " + frmMain.rfid880api.HoppingMode.ToString());
            listBox1.Items.Add("Max Power : " + frmMain.rfid880api.MaxPwr.ToString());
        }
    }
}
