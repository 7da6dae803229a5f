/*
 * Builds a small test form laid out in four columns, Power, USB, FFUART and Sleep, each with a
 * read-only status box above an On and an Off button. The constructor creates and positions every
 * control through the designer method, then sets the caption.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;

namespace modemControl {
	public class fmTest : Form {
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.TextBox tbxPowerStatus;
		private System.Windows.Forms.TextBox tbxUsbStatus;
		private System.Windows.Forms.TextBox tbxFfuartStatus;
		private System.Windows.Forms.TextBox tbxSleepStatus;
		private System.Windows.Forms.Button btnPowerOn;
		private System.Windows.Forms.Button btnPowerOff;
		private System.Windows.Forms.Button btnUsbOff;
		private System.Windows.Forms.Button btnUsbOn;
		private System.Windows.Forms.Button btnFfuartOff;
		private System.Windows.Forms.Button btnFfuartOn;
		private System.Windows.Forms.Button btnSleepOff;
		private System.Windows.Forms.Button btnSleepOn;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// The designer container is released only on an explicit dispose; the base form call runs
		/// in both cases.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if( disposing && components != null ) {
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.tbxPowerStatus = new System.Windows.Forms.TextBox();
			this.tbxUsbStatus = new System.Windows.Forms.TextBox();
			this.tbxFfuartStatus = new System.Windows.Forms.TextBox();
			this.tbxSleepStatus = new System.Windows.Forms.TextBox();
			this.btnPowerOn = new System.Windows.Forms.Button();
			this.btnPowerOff = new System.Windows.Forms.Button();
			this.btnUsbOff = new System.Windows.Forms.Button();
			this.btnUsbOn = new System.Windows.Forms.Button();
			this.btnFfuartOff = new System.Windows.Forms.Button();
			this.btnFfuartOn = new System.Windows.Forms.Button();
			this.btnSleepOff = new System.Windows.Forms.Button();
			this.btnSleepOn = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label1.Location = new System.Drawing.Point(13, 2);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(38, 12);
			this.label1.Text = "Power";
			// 
			// label2
			// 
			this.label2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label2.Location = new System.Drawing.Point(77, 2);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(27, 12);
			this.label2.Text = "USB";
			// 
			// label3
			// 
			this.label3.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label3.Location = new System.Drawing.Point(128, 2);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(44, 12);
			this.label3.Text = "FFUART";
			// 
			// label4
			// 
			this.label4.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.label4.Location = new System.Drawing.Point(191, 2);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(38, 12);
			this.label4.Text = "Sleep";
			// 
			// tbxPowerStatus
			// 
			this.tbxPowerStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.tbxPowerStatus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.tbxPowerStatus.Location = new System.Drawing.Point(6, 15);
			this.tbxPowerStatus.Name = "tbxPowerStatus";
			this.tbxPowerStatus.ReadOnly = true;
			this.tbxPowerStatus.Size = new System.Drawing.Size(49, 19);
			this.tbxPowerStatus.TabIndex = 12;
			// 
			// tbxUsbStatus
			// 
			this.tbxUsbStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.tbxUsbStatus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.tbxUsbStatus.Location = new System.Drawing.Point(65, 15);
			this.tbxUsbStatus.Name = "tbxUsbStatus";
			this.tbxUsbStatus.ReadOnly = true;
			this.tbxUsbStatus.Size = new System.Drawing.Size(49, 19);
			this.tbxUsbStatus.TabIndex = 13;
			// 
			// tbxFfuartStatus
			// 
			this.tbxFfuartStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.tbxFfuartStatus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.tbxFfuartStatus.Location = new System.Drawing.Point(124, 15);
			this.tbxFfuartStatus.Name = "tbxFfuartStatus";
			this.tbxFfuartStatus.ReadOnly = true;
			this.tbxFfuartStatus.Size = new System.Drawing.Size(49, 19);
			this.tbxFfuartStatus.TabIndex = 14;
			// 
			// tbxSleepStatus
			// 
			this.tbxSleepStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.tbxSleepStatus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.tbxSleepStatus.Location = new System.Drawing.Point(183, 15);
			this.tbxSleepStatus.Name = "tbxSleepStatus";
			this.tbxSleepStatus.ReadOnly = true;
			this.tbxSleepStatus.Size = new System.Drawing.Size(49, 19);
			this.tbxSleepStatus.TabIndex = 15;
			// 
			// btnPowerOn
			// 
			this.btnPowerOn.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnPowerOn.Location = new System.Drawing.Point(6, 36);
			this.btnPowerOn.Name = "btnPowerOn";
			this.btnPowerOn.Size = new System.Drawing.Size(23, 18);
			this.btnPowerOn.TabIndex = 16;
			this.btnPowerOn.Text = "On";
			// 
			// btnPowerOff
			// 
			this.btnPowerOff.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnPowerOff.Location = new System.Drawing.Point(30, 36);
			this.btnPowerOff.Name = "btnPowerOff";
			this.btnPowerOff.Size = new System.Drawing.Size(25, 18);
			this.btnPowerOff.TabIndex = 17;
			this.btnPowerOff.Text = "Off";
			// 
			// btnUsbOff
			// 
			this.btnUsbOff.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnUsbOff.Location = new System.Drawing.Point(89, 36);
			this.btnUsbOff.Name = "btnUsbOff";
			this.btnUsbOff.Size = new System.Drawing.Size(25, 18);
			this.btnUsbOff.TabIndex = 19;
			this.btnUsbOff.Text = "Off";
			// 
			// btnUsbOn
			// 
			this.btnUsbOn.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnUsbOn.Location = new System.Drawing.Point(65, 36);
			this.btnUsbOn.Name = "btnUsbOn";
			this.btnUsbOn.Size = new System.Drawing.Size(23, 18);
			this.btnUsbOn.TabIndex = 18;
			this.btnUsbOn.Text = "On";
			// 
			// btnFfuartOff
			// 
			this.btnFfuartOff.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnFfuartOff.Location = new System.Drawing.Point(148, 36);
			this.btnFfuartOff.Name = "btnFfuartOff";
			this.btnFfuartOff.Size = new System.Drawing.Size(25, 18);
			this.btnFfuartOff.TabIndex = 21;
			this.btnFfuartOff.Text = "Off";
			// 
			// btnFfuartOn
			// 
			this.btnFfuartOn.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnFfuartOn.Location = new System.Drawing.Point(124, 36);
			this.btnFfuartOn.Name = "btnFfuartOn";
			this.btnFfuartOn.Size = new System.Drawing.Size(23, 18);
			this.btnFfuartOn.TabIndex = 20;
			this.btnFfuartOn.Text = "On";
			// 
			// btnSleepOff
			// 
			this.btnSleepOff.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnSleepOff.Location = new System.Drawing.Point(207, 36);
			this.btnSleepOff.Name = "btnSleepOff";
			this.btnSleepOff.Size = new System.Drawing.Size(25, 18);
			this.btnSleepOff.TabIndex = 23;
			this.btnSleepOff.Text = "Off";
			// 
			// btnSleepOn
			// 
			this.btnSleepOn.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
			this.btnSleepOn.Location = new System.Drawing.Point(183, 36);
			this.btnSleepOn.Name = "btnSleepOn";
			this.btnSleepOn.Size = new System.Drawing.Size(23, 18);
			this.btnSleepOn.TabIndex = 22;
			this.btnSleepOn.Text = "On";
			// 
			// fmTest
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			this.AutoScroll = true;
			this.ClientSize = new System.Drawing.Size(238, 270);
			this.Controls.Add(this.btnSleepOff);
			this.Controls.Add(this.btnSleepOn);
			this.Controls.Add(this.btnFfuartOff);
			this.Controls.Add(this.btnFfuartOn);
			this.Controls.Add(this.btnUsbOff);
			this.Controls.Add(this.btnUsbOn);
			this.Controls.Add(this.btnPowerOff);
			this.Controls.Add(this.btnPowerOn);
			this.Controls.Add(this.tbxSleepStatus);
			this.Controls.Add(this.tbxFfuartStatus);
			this.Controls.Add(this.tbxUsbStatus);
			this.Controls.Add(this.tbxPowerStatus);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "fmTest";
			this.Text = "fmTest";
			this.ResumeLayout(false);

		}
		#endregion

		public fmTest() {
			InitializeComponent();
			// Replaces the "fmTest" caption that InitializeComponent just set, so this line must
			// stay after that call.
			Text = "Modem Test";
		}
	}
}
