/*
 * Shows the PIN row alone, or, for "SIM_PUK", relabels it to PUK and adds the new-PIN row. OK is
 * both the accept button and a DialogResult.OK button, so Enter or a tap closes a dialog opened
 * with ShowDialog, and the caller then reads Code and NewCode.
 */
namespace Modem
{
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// Asks for the SIM codes: "SIM_PIN" asks for the PIN, "SIM_PUK" for the PUK and a new PIN.
    /// OK submits them.
    /// </summary>
    public class Form2 : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tbxCode;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox tbxNewCode;
        private System.Windows.Forms.Button btnOK;

        public Form2(string mode)
        {
            InitializeComponent();

            // The match is exact and case-sensitive, so any other mode, null included, gets the
            // PIN-only layout.
            if (mode == "SIM_PUK")
            {
                this.Text = "PUK";
                this.label1.Text = "PUK";
            }
            else
            {
                this.label2.Visible = false;
                this.tbxNewCode.Visible = false;
            }
        }

        public string Code
        {
            get { return this.tbxCode.Text; }
        }

        /// <summary>
        /// The new-PIN box is only hidden, not removed, so in PIN mode this returns an empty
        /// string.
        /// </summary>
        public string NewCode
        {
            get { return this.tbxNewCode.Text; }
        }

        #region Windows Form Designer generated code
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.tbxCode = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.tbxNewCode = new System.Windows.Forms.TextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 8);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(70, 20);
            this.label1.Text = "PIN";
            // 
            // tbxCode
            // 
            this.tbxCode.Location = new System.Drawing.Point(80, 6);
            this.tbxCode.Name = "tbxCode";
            this.tbxCode.PasswordChar = '*';
            this.tbxCode.Size = new System.Drawing.Size(112, 21);
            this.tbxCode.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 36);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(70, 20);
            this.label2.Text = "New PIN";
            // 
            // tbxNewCode
            // 
            this.tbxNewCode.Location = new System.Drawing.Point(80, 34);
            this.tbxNewCode.Name = "tbxNewCode";
            this.tbxNewCode.PasswordChar = '*';
            this.tbxNewCode.Size = new System.Drawing.Size(112, 21);
            this.tbxNewCode.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(80, 64);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(112, 25);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            // 
            // Form2
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(200, 96);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.tbxNewCode);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.tbxCode);
            this.Controls.Add(this.label1);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Form2";
            this.Text = "PIN";
            this.ResumeLayout(false);
        }
        #endregion
    }
}
