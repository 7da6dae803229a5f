/*
 * Fills two read-only boxes once, when the form is built: the modem type from the system service's
 * hardware options and the power state from the modem API. Nothing refreshes them while the form
 * is open.
 */
using System.Windows.Forms;
using NModemApi;
using NSysSvcApi;

namespace modemControl
{
    /// <summary>
    /// Shows which modem the unit has and whether it is powered.
    /// </summary>
    public class fmIdentification : Form
    {
        public fmIdentification()
        {
            InitializeComponent();

            HW_OPTIONS hwOptions = new HW_OPTIONS();
            SysSvcApi systemService = new SysSvcApi();
            // hwOptions is filled through the ref parameter; the service object is disposed
            // straight after the call.
            systemService.GetHardwareOptions(ref hwOptions);
            systemService.Dispose();
            tbxModem.Text = hwOptions.Modem.ToString();

            ModemApi modem = new ModemApi();
            // Any status other than MODEM_POWER_ON shows "Off".
            tbxPower.Text = (modem.GetPowerStatus() == MODEM_POWER_STATUS.MODEM_POWER_ON ? "On" : "Off");
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.tbxModem = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.tbxPower = new System.Windows.Forms.TextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(4, 10);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(56, 16);
            this.label1.Text = "Modem :";
            // 
            // tbxModem
            // 
            this.tbxModem.Location = new System.Drawing.Point(60, 8);
            this.tbxModem.Name = "tbxModem";
            this.tbxModem.ReadOnly = true;
            this.tbxModem.Size = new System.Drawing.Size(112, 19);
            this.tbxModem.TabIndex = 0;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(4, 34);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(56, 16);
            this.label2.Text = "Power :";
            // 
            // tbxPower
            // 
            this.tbxPower.Location = new System.Drawing.Point(60, 32);
            this.tbxPower.Name = "tbxPower";
            this.tbxPower.ReadOnly = true;
            this.tbxPower.Size = new System.Drawing.Size(112, 19);
            this.tbxPower.TabIndex = 1;
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(56, 60);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(72, 24);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            // 
            // fmIdentification
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(180, 92);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.tbxPower);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.tbxModem);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fmIdentification";
            this.Text = "Identification";
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tbxModem;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox tbxPower;
        private System.Windows.Forms.Button btnOK;

        #endregion
    }
}
