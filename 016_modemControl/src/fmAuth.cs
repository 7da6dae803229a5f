/*
 * A modal code dialog: the caller passes the SIM's authentication status, shows the form and, when
 * it closes with OK, reads Code and NewCode. Cancel gives DialogResult.Cancel, and the text boxes
 * mask what is typed.
 */
using System;
using System.Windows.Forms;
using NModemApi;

namespace modemControl
{
    /// <summary>
    /// Asks for the SIM's PIN, or for its PUK and a new PIN. OK submits the codes.
    /// </summary>
    public class fmAuth : Form
    {
        public fmAuth(MODEM_SIM_PIN_AUTH_STATUS authStatus)
        {
            InitializeComponent();

            // The new PIN is asked for only with the PUK.
            if (authStatus == MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PUK)
            {
                this.lblCode.Text = "PUK :";
            }
            else
            {
                // Any status other than PUK gets this PIN-only layout.
                this.lblNewCode.Visible = false;
                this.tbxNewCode.Visible = false;
            }
        }

        public string Code
        {
            // The text as typed, not checked for length or digits; empty when nothing was entered.
            get { return tbxCode.Text; }
        }

        public string NewCode
        {
            // Holds input only in the PUK layout; otherwise the hidden box's text, normally empty.
            get { return tbxNewCode.Text; }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblCode = new System.Windows.Forms.Label();
            this.tbxCode = new System.Windows.Forms.TextBox();
            this.lblNewCode = new System.Windows.Forms.Label();
            this.tbxNewCode = new System.Windows.Forms.TextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lblCode
            // 
            this.lblCode.Location = new System.Drawing.Point(8, 10);
            this.lblCode.Name = "lblCode";
            this.lblCode.Size = new System.Drawing.Size(72, 16);
            this.lblCode.Text = "PIN :";
            // 
            // tbxCode
            // 
            this.tbxCode.Location = new System.Drawing.Point(80, 8);
            this.tbxCode.Name = "tbxCode";
            this.tbxCode.PasswordChar = '*';
            this.tbxCode.Size = new System.Drawing.Size(96, 19);
            this.tbxCode.TabIndex = 0;
            // 
            // lblNewCode
            // 
            this.lblNewCode.Location = new System.Drawing.Point(8, 34);
            this.lblNewCode.Name = "lblNewCode";
            this.lblNewCode.Size = new System.Drawing.Size(72, 16);
            this.lblNewCode.Text = "New PIN :";
            // 
            // tbxNewCode
            // 
            this.tbxNewCode.Location = new System.Drawing.Point(80, 32);
            this.tbxNewCode.Name = "tbxNewCode";
            this.tbxNewCode.PasswordChar = '*';
            this.tbxNewCode.Size = new System.Drawing.Size(96, 19);
            this.tbxNewCode.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(16, 60);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(72, 24);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(96, 60);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(72, 24);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "Cancel";
            // 
            // fmAuth
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(184, 92);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.tbxNewCode);
            this.Controls.Add(this.lblNewCode);
            this.Controls.Add(this.tbxCode);
            this.Controls.Add(this.lblCode);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fmAuth";
            this.Text = "SIM Authentication";
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Label lblCode;
        private System.Windows.Forms.TextBox tbxCode;
        private System.Windows.Forms.Label lblNewCode;
        private System.Windows.Forms.TextBox tbxNewCode;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        #endregion
    }
}
