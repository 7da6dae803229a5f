namespace RFID_SelectCommands
{
    partial class Form1
    {
        /// <summary>
        /// 필수 디자이너 변수입니다.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

		public const string title = "Select commands Example";

        /// <summary>
        /// 사용 중인 모든 리소스를 정리합니다.
        /// </summary>
        /// <param name="disposing">관리되는 리소스를 삭제해야 하면 true이고, 그렇지 않으면 false입니다.</param>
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
        /// 디자이너 지원에 필요한 메서드입니다.
        /// 이 메서드의 내용을 코드 편집기로 수정하지 마십시오.
        /// </summary>
        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnStop = new System.Windows.Forms.Button();
            this.radioNone = new System.Windows.Forms.RadioButton();
            this.radioSelMask = new System.Windows.Forms.RadioButton();
            this.radioMaskEx = new System.Windows.Forms.RadioButton();
            this.radioMask = new System.Windows.Forms.RadioButton();
            this.btnInventory = new System.Windows.Forms.Button();
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.tbxPattern1 = new System.Windows.Forms.TextBox();
            this.tbxPattern2 = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.cbxSession = new System.Windows.Forms.ComboBox();
            this.cbxTarget = new System.Windows.Forms.ComboBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.cbxTarget);
            this.panel1.Controls.Add(this.cbxSession);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.tbxPattern2);
            this.panel1.Controls.Add(this.tbxPattern1);
            this.panel1.Controls.Add(this.btnStop);
            this.panel1.Controls.Add(this.radioNone);
            this.panel1.Controls.Add(this.radioSelMask);
            this.panel1.Controls.Add(this.radioMaskEx);
            this.panel1.Controls.Add(this.radioMask);
            this.panel1.Controls.Add(this.btnInventory);
            this.panel1.Controls.Add(this.listBox1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);
            // 
            // btnStop
            // 
            this.btnStop.Location = new System.Drawing.Point(121, 239);
            this.btnStop.Name = "btnStop";
            this.btnStop.Size = new System.Drawing.Size(112, 28);
            this.btnStop.TabIndex = 13;
            this.btnStop.Text = "Stop";
            this.btnStop.Click += new System.EventHandler(this.btnStop_Click);
            // 
            // radioNone
            // 
            this.radioNone.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.radioNone.Location = new System.Drawing.Point(19, 176);
            this.radioNone.Name = "radioNone";
            this.radioNone.Size = new System.Drawing.Size(62, 21);
            this.radioNone.TabIndex = 12;
            this.radioNone.Text = "None";
            this.radioNone.CheckedChanged += new System.EventHandler(this.radioNone_CheckedChanged);
            // 
            // radioSelMask
            // 
            this.radioSelMask.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.radioSelMask.Location = new System.Drawing.Point(19, 216);
            this.radioSelMask.Name = "radioSelMask";
            this.radioSelMask.Size = new System.Drawing.Size(178, 21);
            this.radioSelMask.TabIndex = 11;
            this.radioSelMask.Text = "RFIDSELMASKPARAMS_EX[]";
            this.radioSelMask.CheckedChanged += new System.EventHandler(this.radioNone_CheckedChanged);
            // 
            // radioMaskEx
            // 
            this.radioMaskEx.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.radioMaskEx.Location = new System.Drawing.Point(19, 197);
            this.radioMaskEx.Name = "radioMaskEx";
            this.radioMaskEx.Size = new System.Drawing.Size(178, 21);
            this.radioMaskEx.TabIndex = 10;
            this.radioMaskEx.Text = "RFIDMASKPARAMS_EX";
            this.radioMaskEx.CheckedChanged += new System.EventHandler(this.radioNone_CheckedChanged);
            // 
            // radioMask
            // 
            this.radioMask.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.radioMask.Location = new System.Drawing.Point(105, 176);
            this.radioMask.Name = "radioMask";
            this.radioMask.Size = new System.Drawing.Size(123, 21);
            this.radioMask.TabIndex = 9;
            this.radioMask.Text = "RFIDMASKPARAMS";
            this.radioMask.CheckedChanged += new System.EventHandler(this.radioNone_CheckedChanged);
            // 
            // btnInventory
            // 
            this.btnInventory.Location = new System.Drawing.Point(5, 239);
            this.btnInventory.Name = "btnInventory";
            this.btnInventory.Size = new System.Drawing.Size(112, 28);
            this.btnInventory.TabIndex = 8;
            this.btnInventory.Text = "Inventory";
            this.btnInventory.Click += new System.EventHandler(this.btnInventory_Click);
            // 
            // listBox1
            // 
            this.listBox1.Dock = System.Windows.Forms.DockStyle.Top;
            this.listBox1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.listBox1.Location = new System.Drawing.Point(0, 0);
            this.listBox1.Name = "listBox1";
            this.listBox1.Size = new System.Drawing.Size(238, 106);
            this.listBox1.TabIndex = 5;
            // 
            // tbxPattern1
            // 
            this.tbxPattern1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxPattern1.Location = new System.Drawing.Point(92, 109);
            this.tbxPattern1.MaxLength = 64;
            this.tbxPattern1.Name = "tbxPattern1";
            this.tbxPattern1.Size = new System.Drawing.Size(138, 19);
            this.tbxPattern1.TabIndex = 14;
            // 
            // tbxPattern2
            // 
            this.tbxPattern2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxPattern2.Location = new System.Drawing.Point(92, 132);
            this.tbxPattern2.MaxLength = 64;
            this.tbxPattern2.Name = "tbxPattern2";
            this.tbxPattern2.Size = new System.Drawing.Size(138, 19);
            this.tbxPattern2.TabIndex = 15;
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.label1.Location = new System.Drawing.Point(11, 111);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(75, 14);
            this.label1.Text = "pattern 1(hex)";
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.label2.Location = new System.Drawing.Point(11, 134);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(75, 14);
            this.label2.Text = "pattern 2(hex)";
            // 
            // cbxSession
            // 
            this.cbxSession.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxSession.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.cbxSession.Location = new System.Drawing.Point(14, 155);
            this.cbxSession.Name = "cbxSession";
            this.cbxSession.Size = new System.Drawing.Size(98, 19);
            this.cbxSession.TabIndex = 19;
            // 
            // cbxTarget
            // 
            this.cbxTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbxTarget.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.cbxTarget.Location = new System.Drawing.Point(121, 155);
            this.cbxTarget.Name = "cbxTarget";
            this.cbxTarget.Size = new System.Drawing.Size(98, 19);
            this.cbxTarget.TabIndex = 20;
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
        private System.Windows.Forms.ListBox listBox1;
        private System.Windows.Forms.RadioButton radioSelMask;
        private System.Windows.Forms.RadioButton radioMaskEx;
        private System.Windows.Forms.RadioButton radioMask;
        private System.Windows.Forms.Button btnInventory;
        private System.Windows.Forms.RadioButton radioNone;
        private System.Windows.Forms.Button btnStop;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox tbxPattern2;
        private System.Windows.Forms.TextBox tbxPattern1;
        private System.Windows.Forms.ComboBox cbxSession;
        private System.Windows.Forms.ComboBox cbxTarget;
    }
}
