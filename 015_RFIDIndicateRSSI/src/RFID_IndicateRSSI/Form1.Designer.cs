namespace RFID_IndicateRSSI
{
    partial class Form1
    {
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnInventory;
        private System.Windows.Forms.CheckBox chkRSSI;
        private System.Windows.Forms.TextBox textBox1;
        private System.Windows.Forms.RadioButton radioAccess;
        private System.Windows.Forms.RadioButton radioInventory;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.panel1 = new System.Windows.Forms.Panel();
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.btnInventory = new System.Windows.Forms.Button();
            this.chkRSSI = new System.Windows.Forms.CheckBox();
            this.radioInventory = new System.Windows.Forms.RadioButton();
            this.radioAccess = new System.Windows.Forms.RadioButton();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.radioAccess);
            this.panel1.Controls.Add(this.radioInventory);
            this.panel1.Controls.Add(this.textBox1);
            this.panel1.Controls.Add(this.btnInventory);
            this.panel1.Controls.Add(this.chkRSSI);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);
            // 
            // textBox1
            // 
            this.textBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.textBox1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.textBox1.Location = new System.Drawing.Point(0, 0);
            this.textBox1.Multiline = true;
            this.textBox1.Name = "textBox1";
            this.textBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.textBox1.Size = new System.Drawing.Size(238, 184);
            this.textBox1.TabIndex = 7;
            this.textBox1.WordWrap = false;
            // 
            // btnInventory
            // 
            this.btnInventory.Location = new System.Drawing.Point(8, 227);
            this.btnInventory.Name = "btnInventory";
            this.btnInventory.Size = new System.Drawing.Size(223, 38);
            this.btnInventory.TabIndex = 6;
            this.btnInventory.Text = "Start";
            this.btnInventory.Click += new System.EventHandler(this.btnInventory_Click);
            // 
            // chkRSSI
            // 
            this.chkRSSI.Location = new System.Drawing.Point(8, 190);
            this.chkRSSI.Name = "chkRSSI";
            this.chkRSSI.Size = new System.Drawing.Size(117, 34);
            this.chkRSSI.TabIndex = 5;
            this.chkRSSI.Text = "Indicate RSSI";
            this.chkRSSI.CheckStateChanged += new System.EventHandler(this.chkRSSI_CheckStateChanged);
            // 
            // radioInventory
            // 
            this.radioInventory.Checked = true;
            this.radioInventory.Location = new System.Drawing.Point(133, 187);
            this.radioInventory.Name = "radioInventory";
            this.radioInventory.Size = new System.Drawing.Size(83, 19);
            this.radioInventory.TabIndex = 8;
            this.radioInventory.Text = "Inventory";
            // 
            // radioAccess
            // 
            this.radioAccess.Location = new System.Drawing.Point(133, 205);
            this.radioAccess.Name = "radioAccess";
            this.radioAccess.Size = new System.Drawing.Size(102, 19);
            this.radioAccess.TabIndex = 9;
            this.radioAccess.TabStop = false;
            this.radioAccess.Text = "Access(read)";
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
    }
}
