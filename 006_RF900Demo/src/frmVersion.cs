/*
 * Shows the firmware version of the RfidApi object given to the constructor, in a dialog that OK
 * closes through its DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using NRfidApi;

namespace RF900Demo
{
    /// <summary>
    /// Shows the reader's firmware version.
    /// </summary>
    public class frmVersion : System.Windows.Forms.Form
    {
        #region Form Controls
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label lbVersion;
        private System.Windows.Forms.Button btnOK;
        #endregion

        #region .Net Standard Template
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.lbVersion = new System.Windows.Forms.Label();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 8);
            this.label1.Size = new System.Drawing.Size(232, 16);
            this.label1.Text = "Firmware Version:";
            // 
            // lbVersion
            // 
            this.lbVersion.Location = new System.Drawing.Point(4, 28);
            this.lbVersion.Name = "lbVersion";
            this.lbVersion.Size = new System.Drawing.Size(232, 32);
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(90, 68);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(60, 22);
            this.btnOK.Text = "OK";
            // 
            // frmVersion
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(240, 100);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lbVersion);
            this.Controls.Add(this.label1);
            this.MinimizeBox = false;
            this.Name = "frmVersion";
            this.Text = "Version";
            this.ResumeLayout(false);
        }
        #endregion

        public frmVersion(RfidApi rfid)
        {
            InitializeComponent();
            // Read once at construction; the label does not refresh while open.
            lbVersion.Text = rfid.FirmwareVersion;
        }
    }
}
