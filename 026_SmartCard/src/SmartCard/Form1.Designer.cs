namespace SmartCard
{
    partial class Form1
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tbxError = new System.Windows.Forms.TextBox();
            this.tbxStatus = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.txtData = new System.Windows.Forms.TextBox();
            this.btnDefault = new System.Windows.Forms.Button();
            this.btnPowerOff = new System.Windows.Forms.Button();
            this.btnFwVersion = new System.Windows.Forms.Button();
            this.btnTxBlock = new System.Windows.Forms.Button();
            this.btnGetParam = new System.Windows.Forms.Button();
            this.btnSetParam = new System.Windows.Forms.Button();
            this.btnPowerOn = new System.Windows.Forms.Button();
            this.btnSlotStatus = new System.Windows.Forms.Button();
            this.cmbMode = new System.Windows.Forms.ComboBox();
            this.cmbVolt = new System.Windows.Forms.ComboBox();
            this.cmbSlot = new System.Windows.Forms.ComboBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.tbxError);
            this.panel1.Controls.Add(this.tbxStatus);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.txtData);
            this.panel1.Controls.Add(this.btnDefault);
            this.panel1.Controls.Add(this.btnPowerOff);
            this.panel1.Controls.Add(this.btnFwVersion);
            this.panel1.Controls.Add(this.btnTxBlock);
            this.panel1.Controls.Add(this.btnGetParam);
            this.panel1.Controls.Add(this.btnSetParam);
            this.panel1.Controls.Add(this.btnPowerOn);
            this.panel1.Controls.Add(this.btnSlotStatus);
            this.panel1.Controls.Add(this.cmbMode);
            this.panel1.Controls.Add(this.cmbVolt);
            this.panel1.Controls.Add(this.cmbSlot);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);
            // 
            // tbxError
            // 
            this.tbxError.BackColor = System.Drawing.SystemColors.Control;
            this.tbxError.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxError.Location = new System.Drawing.Point(122, 238);
            this.tbxError.Name = "tbxError";
            this.tbxError.ReadOnly = true;
            this.tbxError.Size = new System.Drawing.Size(115, 19);
            this.tbxError.TabIndex = 21;
            // 
            // tbxStatus
            // 
            this.tbxStatus.BackColor = System.Drawing.SystemColors.Control;
            this.tbxStatus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxStatus.Location = new System.Drawing.Point(3, 238);
            this.tbxStatus.Name = "tbxStatus";
            this.tbxStatus.ReadOnly = true;
            this.tbxStatus.Size = new System.Drawing.Size(115, 19);
            this.tbxStatus.TabIndex = 20;
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(124, 221);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(113, 15);
            this.label2.Text = "Cmd Error";
            this.label2.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(3, 221);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(115, 15);
            this.label1.Text = "ICC Status";
            this.label1.TextAlign = System.Drawing.ContentAlignment.TopCenter;
            // 
            // txtData
            // 
            this.txtData.Location = new System.Drawing.Point(3, 149);
            this.txtData.Multiline = true;
            this.txtData.Name = "txtData";
            this.txtData.Size = new System.Drawing.Size(234, 70);
            this.txtData.TabIndex = 19;
            this.txtData.Text = "textBox1";
            // 
            // btnDefault
            // 
            this.btnDefault.Location = new System.Drawing.Point(160, 76);
            this.btnDefault.Name = "btnDefault";
            this.btnDefault.Size = new System.Drawing.Size(78, 34);
            this.btnDefault.TabIndex = 16;
            this.btnDefault.Text = "Default";
            this.btnDefault.Click += new System.EventHandler(this.btnDefault_Click);
            // 
            // btnPowerOff
            // 
            this.btnPowerOff.Location = new System.Drawing.Point(160, 39);
            this.btnPowerOff.Name = "btnPowerOff";
            this.btnPowerOff.Size = new System.Drawing.Size(78, 34);
            this.btnPowerOff.TabIndex = 17;
            this.btnPowerOff.Text = "PowerOff";
            this.btnPowerOff.Click += new System.EventHandler(this.btnPowerOff_Click);
            // 
            // btnFwVersion
            // 
            this.btnFwVersion.Location = new System.Drawing.Point(80, 113);
            this.btnFwVersion.Name = "btnFwVersion";
            this.btnFwVersion.Size = new System.Drawing.Size(78, 34);
            this.btnFwVersion.TabIndex = 18;
            this.btnFwVersion.Text = "FwVersion";
            this.btnFwVersion.Click += new System.EventHandler(this.btnFwVersion_Click);
            // 
            // btnTxBlock
            // 
            this.btnTxBlock.Location = new System.Drawing.Point(0, 113);
            this.btnTxBlock.Name = "btnTxBlock";
            this.btnTxBlock.Size = new System.Drawing.Size(78, 34);
            this.btnTxBlock.TabIndex = 12;
            this.btnTxBlock.Text = "TxBlock";
            this.btnTxBlock.Click += new System.EventHandler(this.btnTxBlock_Click);
            // 
            // btnGetParam
            // 
            this.btnGetParam.Location = new System.Drawing.Point(80, 76);
            this.btnGetParam.Name = "btnGetParam";
            this.btnGetParam.Size = new System.Drawing.Size(78, 34);
            this.btnGetParam.TabIndex = 11;
            this.btnGetParam.Text = "GetParam";
            this.btnGetParam.Click += new System.EventHandler(this.btnGetParam_Click);
            // 
            // btnSetParam
            // 
            this.btnSetParam.Location = new System.Drawing.Point(0, 76);
            this.btnSetParam.Name = "btnSetParam";
            this.btnSetParam.Size = new System.Drawing.Size(78, 34);
            this.btnSetParam.TabIndex = 13;
            this.btnSetParam.Text = "SetParam";
            this.btnSetParam.Click += new System.EventHandler(this.btnSetParam_Click);
            // 
            // btnPowerOn
            // 
            this.btnPowerOn.Location = new System.Drawing.Point(80, 39);
            this.btnPowerOn.Name = "btnPowerOn";
            this.btnPowerOn.Size = new System.Drawing.Size(78, 34);
            this.btnPowerOn.TabIndex = 15;
            this.btnPowerOn.Text = "PowerOn";
            this.btnPowerOn.Click += new System.EventHandler(this.btnPowerOn_Click);
            // 
            // btnSlotStatus
            // 
            this.btnSlotStatus.Location = new System.Drawing.Point(0, 39);
            this.btnSlotStatus.Name = "btnSlotStatus";
            this.btnSlotStatus.Size = new System.Drawing.Size(78, 34);
            this.btnSlotStatus.TabIndex = 14;
            this.btnSlotStatus.Text = "SlotStatus";
            this.btnSlotStatus.Click += new System.EventHandler(this.btnSlotStatus_Click);
            // 
            // cmbMode
            // 
            this.cmbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbMode.Location = new System.Drawing.Point(160, 13);
            this.cmbMode.Name = "cmbMode";
            this.cmbMode.Size = new System.Drawing.Size(78, 23);
            this.cmbMode.TabIndex = 8;
            // 
            // cmbVolt
            // 
            this.cmbVolt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbVolt.Location = new System.Drawing.Point(80, 13);
            this.cmbVolt.Name = "cmbVolt";
            this.cmbVolt.Size = new System.Drawing.Size(78, 23);
            this.cmbVolt.TabIndex = 9;
            // 
            // cmbSlot
            // 
            this.cmbSlot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbSlot.Location = new System.Drawing.Point(1, 13);
            this.cmbSlot.Name = "cmbSlot";
            this.cmbSlot.Size = new System.Drawing.Size(78, 23);
            this.cmbSlot.TabIndex = 10;
            // 
            // Form1
            // 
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

        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.TextBox tbxError;
        private System.Windows.Forms.TextBox tbxStatus;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox txtData;
        private System.Windows.Forms.Button btnDefault;
        private System.Windows.Forms.Button btnPowerOff;
        private System.Windows.Forms.Button btnFwVersion;
        private System.Windows.Forms.Button btnTxBlock;
        private System.Windows.Forms.Button btnGetParam;
        private System.Windows.Forms.Button btnSetParam;
        private System.Windows.Forms.Button btnPowerOn;
        private System.Windows.Forms.Button btnSlotStatus;
        private System.Windows.Forms.ComboBox cmbMode;
        private System.Windows.Forms.ComboBox cmbVolt;
        private System.Windows.Forms.ComboBox cmbSlot;
    }
}
