/*
 * One list dialog serves three pickers through its constructors, each setting the title and
 * handing its strings to fill. The APN picker takes OpParams and lists their APN values; it passes
 * no current value, so its first entry is selected. After OK the caller reads SelectedItem.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace modemControl
{
    /// <summary>
    /// Lets the user pick a country, an operator of a country, or an APN of an operator. The
    /// current value is selected at first; OK returns the selected item.
    /// </summary>
    public class fmList : Form
    {
        public fmList(List<string> countries, string current)
        {
            InitializeComponent();
            this.Text = "Country";
            fill(countries, current);
        }

        public fmList(string country, List<string> operators, string current)
        {
            InitializeComponent();
            this.Text = country;
            fill(operators, current);
        }

        public fmList(string country, string op, List<OpParams> entries)
        {
            InitializeComponent();
            this.Text = country + " / " + op;
            List<string> apns = new List<string>();
            foreach (OpParams opParams in entries)
            {
                apns.Add(opParams.APN);
            }
            fill(apns, string.Empty);
        }

        public string SelectedItem
        {
            // Null when the list is empty, since fill then selects nothing.
            get { return (string)lbxItems.SelectedItem; }
        }

        private void fill(List<string> items, string current)
        {
            foreach (string item in items)
            {
                lbxItems.Items.Add(item);
            }
            // IndexOf gives -1 when current is absent, e.g. a country no longer in the list, which
            // clears the selection; the next step then falls back to the first item. With
            // duplicates the first one is selected.
            lbxItems.SelectedIndex = lbxItems.Items.IndexOf(current);
            if (lbxItems.SelectedIndex < 0 && lbxItems.Items.Count > 0)
            {
                lbxItems.SelectedIndex = 0;
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lbxItems = new System.Windows.Forms.ListBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lbxItems
            // 
            this.lbxItems.Location = new System.Drawing.Point(4, 4);
            this.lbxItems.Name = "lbxItems";
            this.lbxItems.Size = new System.Drawing.Size(230, 212);
            this.lbxItems.TabIndex = 0;
            // 
            // btnOK
            // 
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.Location = new System.Drawing.Point(24, 226);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(92, 32);
            this.btnOK.TabIndex = 1;
            this.btnOK.Text = "OK";
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(124, 226);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(92, 32);
            this.btnCancel.TabIndex = 2;
            this.btnCancel.Text = "Cancel";
            // 
            // fmList
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.lbxItems);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fmList";
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.ListBox lbxItems;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;

        #endregion
    }
}
