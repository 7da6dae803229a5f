using System;
using System.Drawing;
using System.Windows.Forms;

namespace RFID_GetEPCValueOfAccessedTag {
	public partial class Form1 {
		private System.ComponentModel.IContainer components = null;
		private MainMenu mainMenu1;
		private Panel panel1;
		private ListBox listBox1;
		private CheckBox chkGetEPC;
		private Label label1;
		private Button btnAccess;
		private Label label2;
		private Label label3;
		private Label label15;
		private ComboBox cbxWordCnt;
		private ComboBox cbxWordPtr;
		private ComboBox cbxMemBank;
		private RadioButton radioAsync;
		private RadioButton radioSync;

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
			this.mainMenu1 = new MainMenu();
			this.panel1 = new Panel();
			this.listBox1 = new ListBox();
			this.chkGetEPC = new CheckBox();
			this.label1 = new Label();
			this.btnAccess = new Button();
			this.label2 = new Label();
			this.label3 = new Label();
			this.label15 = new Label();
			this.cbxWordCnt = new ComboBox();
			this.cbxWordPtr = new ComboBox();
			this.cbxMemBank = new ComboBox();
			this.radioSync = new RadioButton();
			this.radioAsync = new RadioButton();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.radioAsync);
			this.panel1.Controls.Add(this.radioSync);
			this.panel1.Controls.Add(this.label2);
			this.panel1.Controls.Add(this.label3);
			this.panel1.Controls.Add(this.label15);
			this.panel1.Controls.Add(this.cbxWordCnt);
			this.panel1.Controls.Add(this.cbxWordPtr);
			this.panel1.Controls.Add(this.cbxMemBank);
			this.panel1.Controls.Add(this.btnAccess);
			this.panel1.Controls.Add(this.label1);
			this.panel1.Controls.Add(this.chkGetEPC);
			this.panel1.Controls.Add(this.listBox1);
			this.panel1.Dock = DockStyle.Fill;
			this.panel1.Location = new Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Size = new Size(238, 270);
			// 
			// listBox1
			// 
			this.listBox1.Dock = DockStyle.Top;
			this.listBox1.Font = new Font("Tahoma", 8F, FontStyle.Regular);
			this.listBox1.Location = new Point(0, 0);
			this.listBox1.Name = "listBox1";
			this.listBox1.Size = new Size(238, 106);
			this.listBox1.TabIndex = 3;
			// 
			// chkGetEPC
			// 
			this.chkGetEPC.Location = new Point(23, 124);
			this.chkGetEPC.Name = "chkGetEPC";
			this.chkGetEPC.Size = new Size(29, 34);
			this.chkGetEPC.TabIndex = 4;
			// 
			// label1
			// 
			this.label1.Location = new Point(58, 124);
			this.label1.Name = "label1";
			this.label1.Size = new Size(160, 34);
			this.label1.Text = "Get EPC value of Tag that had been accessed";
			// 
			// btnAccess
			// 
			this.btnAccess.Location = new Point(120, 227);
			this.btnAccess.Name = "btnAccess";
			this.btnAccess.Size = new Size(115, 37);
			this.btnAccess.TabIndex = 6;
			this.btnAccess.Text = "Access(Read)";
			this.btnAccess.Click += new EventHandler(this.btnAccess_Click);
			// 
			// label2
			// 
			this.label2.Font = new Font("Tahoma", 8F, FontStyle.Regular);
			this.label2.Location = new Point(108, 172);
			this.label2.Name = "label2";
			this.label2.Size = new Size(44, 12);
			this.label2.Text = "WordPtr";
			// 
			// label3
			// 
			this.label3.Font = new Font("Tahoma", 8F, FontStyle.Regular);
			this.label3.Location = new Point(172, 172);
			this.label3.Name = "label3";
			this.label3.Size = new Size(46, 12);
			this.label3.Text = "WordCnt";
			// 
			// label15
			// 
			this.label15.Font = new Font("Tahoma", 8F, FontStyle.Regular);
			this.label15.Location = new Point(24, 172);
			this.label15.Name = "label15";
			this.label15.Size = new Size(51, 12);
			this.label15.Text = "MemBank";
			// 
			// cbxWordCnt
			// 
			this.cbxWordCnt.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cbxWordCnt.Location = new Point(166, 187);
			this.cbxWordCnt.Name = "cbxWordCnt";
			this.cbxWordCnt.Size = new Size(59, 23);
			this.cbxWordCnt.TabIndex = 12;
			// 
			// cbxWordPtr
			// 
			this.cbxWordPtr.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cbxWordPtr.Location = new Point(101, 187);
			this.cbxWordPtr.Name = "cbxWordPtr";
			this.cbxWordPtr.Size = new Size(59, 23);
			this.cbxWordPtr.TabIndex = 11;
			// 
			// cbxMemBank
			// 
			this.cbxMemBank.DropDownStyle = ComboBoxStyle.DropDownList;
			this.cbxMemBank.Location = new Point(10, 187);
			this.cbxMemBank.Name = "cbxMemBank";
			this.cbxMemBank.Size = new Size(85, 23);
			this.cbxMemBank.TabIndex = 10;
			// 
			// radioSync
			// 
			this.radioSync.Location = new Point(5, 228);
			this.radioSync.Name = "radioSync";
			this.radioSync.Size = new Size(113, 16);
			this.radioSync.TabIndex = 16;
			this.radioSync.TabStop = false;
			this.radioSync.Text = "Synchronously";
			this.radioSync.CheckedChanged += new EventHandler(this.radioSync_CheckedChanged);
			// 
			// radioAsync
			// 
			this.radioAsync.Checked = true;
			this.radioAsync.Location = new Point(5, 248);
			this.radioAsync.Name = "radioAsync";
			this.radioAsync.Size = new Size(115, 16);
			this.radioAsync.TabIndex = 17;
			this.radioAsync.Text = "Asynchronously";
			// 
			// Form1
			// 
			this.AutoScaleDimensions = new SizeF(96F, 96F);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.AutoScroll = true;
			this.ClientSize = new Size(238, 270);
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
