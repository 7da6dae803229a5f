namespace Camera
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
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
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
            this.pbxPreview = new System.Windows.Forms.PictureBox();
            this.btnPreview = new System.Windows.Forms.Button();
            this.btnStop = new System.Windows.Forms.Button();
            this.btnCapture = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.cbxWhiteBalance = new System.Windows.Forms.ComboBox();
            this.cbxFlipMirror = new System.Windows.Forms.ComboBox();
            this.cbxDigitalEffect = new System.Windows.Forms.ComboBox();
            this.btnAutoFocus = new System.Windows.Forms.Button();
            this.cbxFlashLight = new System.Windows.Forms.ComboBox();
            this.nudContrast = new System.Windows.Forms.NumericUpDown();
            this.nudSaturation = new System.Windows.Forms.NumericUpDown();
            this.nudBrightness = new System.Windows.Forms.NumericUpDown();
            this.cbxResolution = new System.Windows.Forms.ComboBox();
            this.label8 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // pbxPreview
            // 
            this.pbxPreview.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(64)))), ((int)(((byte)(64)))), ((int)(((byte)(128)))));
            this.pbxPreview.Location = new System.Drawing.Point(4, 3);
            this.pbxPreview.Name = "pbxPreview";
            this.pbxPreview.Size = new System.Drawing.Size(157, 131);
            // 
            // btnPreview
            // 
            this.btnPreview.Location = new System.Drawing.Point(166, 3);
            this.btnPreview.Name = "btnPreview";
            this.btnPreview.Size = new System.Drawing.Size(66, 42);
            this.btnPreview.TabIndex = 1;
            this.btnPreview.Text = "Preview";
            this.btnPreview.Click += new System.EventHandler(this.btnPreview_Click);
            // 
            // btnStop
            // 
            this.btnStop.Location = new System.Drawing.Point(166, 47);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(66, 42);
            this.btnStop.TabIndex = 2;
            this.btnStop.Text = "Stop";
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // btnCapture
            // 
            this.btnCapture.Location = new System.Drawing.Point(166, 91);
            this.btnCapture.Name = "btnCapture";
            this.btnCapture.Size = new System.Drawing.Size(66, 42);
            this.btnCapture.TabIndex = 3;
            this.btnCapture.Text = "Capture";
            this.btnCapture.Click += new System.EventHandler(this.btnCapture_Click);
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(122, 228);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(65, 18);
            this.label1.Text = "flash light";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(3, 137);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(88, 18);
            this.label2.Text = "white balance";
            this.label2.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(10, 205);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(54, 18);
            this.label3.Text = "contrast";
            this.label3.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(-2, 226);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(66, 18);
            this.label4.Text = "saturation";
            this.label4.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(-4, 249);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(68, 18);
            this.label5.Text = "brightness";
            this.label5.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(10, 178);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(81, 18);
            this.label6.Text = "digital effect";
            this.label6.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(23, 157);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(68, 18);
            this.label7.Text = "flip/mirror";
            this.label7.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // cbxWhiteBalance
            // 
            this.cbxWhiteBalance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxWhiteBalance.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.cbxWhiteBalance.Location = new System.Drawing.Point(92, 137);
            this.cbxWhiteBalance.Name = "cbxWhiteBalance";
            this.cbxWhiteBalance.Size = new System.Drawing.Size(140, 18);
            this.cbxWhiteBalance.TabIndex = 20;
            // 
            // cbxFlipMirror
            // 
            this.cbxFlipMirror.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxFlipMirror.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.cbxFlipMirror.Location = new System.Drawing.Point(92, 157);
            this.cbxFlipMirror.Name = "cbxFlipMirror";
            this.cbxFlipMirror.Size = new System.Drawing.Size(140, 18);
            this.cbxFlipMirror.TabIndex = 21;
            // 
            // cbxDigitalEffect
            // 
            this.cbxDigitalEffect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxDigitalEffect.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.cbxDigitalEffect.Location = new System.Drawing.Point(92, 177);
            this.cbxDigitalEffect.Name = "cbxDigitalEffect";
            this.cbxDigitalEffect.Size = new System.Drawing.Size(140, 18);
            this.cbxDigitalEffect.TabIndex = 22;
            // 
            // btnAutoFocus
            // 
            this.btnAutoFocus.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.btnAutoFocus.Location = new System.Drawing.Point(122, 249);
            this.btnAutoFocus.Name = "btnAutoFocus";
            this.btnAutoFocus.Size = new System.Drawing.Size(110, 18);
            this.btnAutoFocus.TabIndex = 23;
            this.btnAutoFocus.Text = "auto focus";
            this.btnAutoFocus.Click += new System.EventHandler(this.btnAutoFocus_Click);
            // 
            // cbxFlashLight
            // 
            this.cbxFlashLight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxFlashLight.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.cbxFlashLight.Location = new System.Drawing.Point(188, 226);
            this.cbxFlashLight.Name = "cbxFlashLight";
            this.cbxFlashLight.Size = new System.Drawing.Size(44, 18);
            this.cbxFlashLight.TabIndex = 24;
            // 
            // nudContrast
            // 
            this.nudContrast.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.nudContrast.Location = new System.Drawing.Point(69, 204);
            this.nudContrast.Name = "nudContrast";
            this.nudContrast.Size = new System.Drawing.Size(42, 19);
            this.nudContrast.TabIndex = 25;
            // 
            // nudSaturation
            // 
            this.nudSaturation.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.nudSaturation.Location = new System.Drawing.Point(69, 226);
            this.nudSaturation.Name = "nudSaturation";
            this.nudSaturation.Size = new System.Drawing.Size(42, 19);
            this.nudSaturation.TabIndex = 26;
            // 
            // nudBrightness
            // 
            this.nudBrightness.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.nudBrightness.Location = new System.Drawing.Point(69, 248);
            this.nudBrightness.Name = "nudBrightness";
            this.nudBrightness.Size = new System.Drawing.Size(42, 19);
            this.nudBrightness.TabIndex = 27;
            // 
            // cbxResolution
            // 
            this.cbxResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxResolution.Font = new System.Drawing.Font("Tahoma", 7F, System.Drawing.FontStyle.Regular);
            this.cbxResolution.Location = new System.Drawing.Point(166, 204);
            this.cbxResolution.Name = "cbxResolution";
            this.cbxResolution.Size = new System.Drawing.Size(66, 18);
            this.cbxResolution.TabIndex = 36;
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(122, 205);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(41, 18);
            this.label8.Text = "resol.";
            this.label8.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.cbxResolution);
            this.Controls.Add(this.nudBrightness);
            this.Controls.Add(this.nudSaturation);
            this.Controls.Add(this.nudContrast);
            this.Controls.Add(this.cbxFlashLight);
            this.Controls.Add(this.btnAutoFocus);
            this.Controls.Add(this.cbxDigitalEffect);
            this.Controls.Add(this.cbxFlipMirror);
            this.Controls.Add(this.cbxWhiteBalance);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btnCapture);
            this.Controls.Add(this.btnStop);
            this.Controls.Add(this.btnPreview);
            this.Controls.Add(this.pbxPreview);
            this.Menu = this.mainMenu1;
            this.Name = "Form1";
            this.Text = "Form1";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.PictureBox pbxPreview;
        private System.Windows.Forms.Button btnPreview;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Button btnCapture;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox cbxWhiteBalance;
        private System.Windows.Forms.ComboBox cbxFlipMirror;
        private System.Windows.Forms.ComboBox cbxDigitalEffect;
        private System.Windows.Forms.Button btnAutoFocus;
        private System.Windows.Forms.ComboBox cbxFlashLight;
        private System.Windows.Forms.NumericUpDown nudContrast;
        private System.Windows.Forms.NumericUpDown nudSaturation;
        private System.Windows.Forms.NumericUpDown nudBrightness;
        private System.Windows.Forms.ComboBox cbxResolution;
        private System.Windows.Forms.Label label8;
    }
}
