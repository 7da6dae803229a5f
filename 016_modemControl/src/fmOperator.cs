/*
 * A Windows Forms dialog for editing one cellular data profile: country, operator, APN,
 * credentials, phone number, MNC and MCC, DHCP and DNS. A one-millisecond timer defers init until
 * the form runs in the message loop. init loads the operator catalog from ApnList.xml beside the
 * application and reads the Profile section of gprs.ini, creating the file with defaults first if
 * it does not exist. It then shows the profile. The "..." buttons open fmList pickers over the
 * catalog, and each choice clears every field below it before refilling. Save copies the text
 * boxes into the shared opParams, updates the catalog, writes the INI file and closes; it relies
 * on init having created opParams, opInfos and iniParser.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using System.IO;

namespace modemControl
{
    public class fmOperator : Form
    {
        /// <summary>
        /// Catalog of country, operator and APN parameter sets, built from ApnList.xml in init; the
        /// pickers read it and btnSave_Click may add the edited profile to it.
        /// </summary>
        private OperatorInfos opInfos = null;
        /// <summary>
        /// Profile read from gprs.ini by init; btnSave_Click refills it from the form and saveINI
        /// writes it back, so both need init to have run first.
        /// </summary>
        private OpParams opParams = null;
        /// <summary>
        /// In-memory copy of gprs.ini; setDefaultValues and saveINI change keys in it and then save
        /// the whole file.
        /// </summary>
        private IniFile iniParser = null;
        private System.Windows.Forms.Timer timerInit;
        /// <summary>
        /// Value of the File key in the Profile section, read by init; setDefaultValues stores
        /// "gprs" there and saveINI never rewrites it.
        /// </summary>
        private string rasEntryName = string.Empty;
        /// <summary>
        /// Key names of the Profile section; the ISP and Providor keys both receive
        /// OpParams.Operator, AreaCode holds MNC, RegionCode holds MCC, and UseDHCP is stored as
        /// "1" or "0".
        /// </summary>
        private class INI
        {
            public const string DIRECTORY_PATH = @"\Flash Disk\Phone_UI";
            public const string FILE_PATH = @"\Flash Disk\Phone_UI\gprs.ini";
            public const string SECTION = "Profile";
            public const string KEY_FILE = "File";
            public const string KEY_COUNTRYNAME = "CountryName";
            public const string KEY_ISP = "ISP";
            public const string KEY_PROVIDOR = "Providor";
            public const string KEY_APN = "Apn";
            public const string KEY_USERNAME = "UserName";
            public const string KEY_PASSWORD = "Password";
            public const string KEY_AREACODE = "AreaCode";
            public const string KEY_REGIONCODE = "RegionCode";
            public const string KEY_PHONENUMBER = "PhoneNumber";
            public const string KEY_USEDHCP = "UseDHCP";
            public const string KEY_IPADDRESS = "IPADDR";
            public const string KEY_PRIMARYDNS = "PrimaryDNS";
            public const string KEY_SECONDARYDNS = "SecondaryDNS";
            public const string KEY_LOCAL = "Local";
            public const string KEY_LONGDISTANCE = "LongDistance";
            public const string KEY_INTERNATIONAL = "International";
        }

        /// <summary>
        /// Signature used to marshal displayOpParams onto the UI thread through BeginInvoke.
        /// </summary>
        public delegate void displayOpParamsHandler(OpParams opParams);

        public fmOperator()
        {
            InitializeComponent();

            this.Text = "Operator Setting";

            // A 1 ms timer makes init run from the first tick, not inside the constructor.
            this.timerInit = new System.Windows.Forms.Timer();
            this.timerInit.Interval = 1;
            this.timerInit.Tick += new System.EventHandler(this.timerInit_Tick);
            this.timerInit.Enabled = true;
        }

        private void timerInit_Tick(object sender, EventArgs e)
        {
            // The timer is stopped first so init runs only once; the form stays disabled while
            // loading so no button can act on fields that are still null.
            this.timerInit.Enabled = false;
            Enabled = false;

            init(null);

            Enabled = true;
        }

        public void test()
        {
            OpParams test1 = new OpParams();
            test1.Country = "South Korea";
            test1.Operator = "SKT";
            test1.APN = "lte-internet.sktelecom.com";
        }
        /// <summary>
        /// Writes a complete Profile section with fixed values and saves it at once; init calls
        /// this only when gprs.ini is missing, just before reading the keys back, so the form then
        /// shows these values.
        /// </summary>
        public void setDefaultValues()
        {
            iniParser.AddSection(INI.SECTION);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_FILE, "gprs");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_COUNTRYNAME, "South Korea");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_ISP, "LANTELIN");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PROVIDOR, "LANTELIN");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_APN, "LANTELIN");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_USERNAME, "LANTELIN");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PASSWORD, "LANTELIN");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_AREACODE, "00");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_REGIONCODE, "450");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PHONENUMBER, "*99***1#");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_USEDHCP, "1");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_IPADDRESS, string.Empty);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PRIMARYDNS, string.Empty);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_SECONDARYDNS, string.Empty);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_LOCAL, "G");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_LONGDISTANCE, "G");
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_INTERNATIONAL, "G");
            iniParser.Save(INI.FILE_PATH);
        }

        /// <summary>
        /// Copies every OpParams field except Domain into the Profile keys, with Operator written
        /// to both ISP and Providor and DHCP as "1" or "0". It then overwrites gprs.ini; the File
        /// key keeps whatever it held.
        /// </summary>
        public void saveINI()
		{
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_COUNTRYNAME, opParams.Country);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_ISP, opParams.Operator);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PROVIDOR, opParams.Operator);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_APN, opParams.APN);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_USERNAME, opParams.UserName);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PASSWORD, opParams.Password);
            // The AreaCode key carries MNC and RegionCode carries MCC, matching how init reads
            // them; e.g. MNC 5 is stored as "5".
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_AREACODE, opParams.MNC.ToString());
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_REGIONCODE, opParams.MCC.ToString());
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PHONENUMBER, opParams.PhoneNum);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_USEDHCP, (opParams.DHCP == true ? "1" : "0"));
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_IPADDRESS, opParams.IPAddress);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_PRIMARYDNS, opParams.PrimaryDNS);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_SECONDARYDNS, opParams.SecondaryDNS);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_LOCAL, opParams.Local);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_LONGDISTANCE, opParams.Distance);
            iniParser.SetKeyValue(INI.SECTION, INI.KEY_INTERNATIONAL, opParams.International);
            iniParser.Save(INI.FILE_PATH);
		}

        /// <summary>
        /// Can be called from any thread: off the UI thread it queues itself with BeginInvoke and
        /// returns before the controls change; on the UI thread it copies the fields into the
        /// controls. Domain, Local, Distance and International have no control and are not shown.
        /// </summary>
        public void displayOpParams(OpParams opParams)
        {
            if (this.InvokeRequired)
            {
                displayOpParamsHandler handle = new displayOpParamsHandler(displayOpParams);
                this.BeginInvoke(handle, new object[] { opParams });
            }
            else
            {
                tbxCountry.Text = opParams.Country;
                tbxOperator.Text = opParams.Operator;
                tbxAPN.Text = opParams.APN;
                tbxUserName.Text = opParams.UserName;
                tbxPassword.Text = opParams.Password;
                tbxPhoneNum.Text = opParams.PhoneNum;
                tbxArea.Text = opParams.MNC.ToString();
                tbxRegion.Text = opParams.MCC.ToString();
                // Setting Checked raises CheckStateChanged, so the IP address box also turns
                // read-only whenever the profile uses DHCP.
                chkUseDHCP.Checked = opParams.DHCP;
                tbxIPAddress.Text = opParams.IPAddress;
                tbxPrimaryDNS.Text = opParams.PrimaryDNS;
                tbxSecondaryDNS.Text = opParams.SecondaryDNS;
            }
        }

        /// <summary>
        /// Order matters: the directory must exist before setDefaultValues can save the file, and
        /// the INI content must be loaded or created before the keys are read into a fresh
        /// OpParams.
        /// </summary>
        public void init(object obj)
        {
            Cursor.Current = Cursors.WaitCursor;

            opInfos = new OperatorInfos(modemControl.Program.FullAppPath() + @"\ApnList.xml");

            if (!Directory.Exists(INI.DIRECTORY_PATH))
            {
                Directory.CreateDirectory(INI.DIRECTORY_PATH);
            }

            iniParser = new IniFile();
            if (!File.Exists(INI.FILE_PATH))
            {
                setDefaultValues();
            }
            else
            {
                iniParser.Load(INI.FILE_PATH);
            }

            opParams = new OpParams();
            rasEntryName = iniParser.GetKeyValue(INI.SECTION, INI.KEY_FILE);
            opParams.Country = iniParser.GetKeyValue(INI.SECTION, INI.KEY_COUNTRYNAME);
            opParams.Operator = iniParser.GetKeyValue(INI.SECTION, INI.KEY_ISP);
            opParams.APN = iniParser.GetKeyValue(INI.SECTION, INI.KEY_APN);
            opParams.UserName = iniParser.GetKeyValue(INI.SECTION, INI.KEY_USERNAME);
            opParams.Password = iniParser.GetKeyValue(INI.SECTION, INI.KEY_PASSWORD);
            // A missing or non-numeric code falls back to 0 through the catch; e.g. "00" parses to
            // 0 and "abc" throws FormatException and also gives 0.
            try { opParams.MNC = Convert.ToInt32(iniParser.GetKeyValue(INI.SECTION, INI.KEY_AREACODE)); }
            catch (Exception) { opParams.MNC = 0; }
            try { opParams.MCC = Convert.ToInt32(iniParser.GetKeyValue(INI.SECTION, INI.KEY_REGIONCODE)); }
            catch (Exception) { opParams.MCC = 0; }
            opParams.PhoneNum = iniParser.GetKeyValue(INI.SECTION, INI.KEY_PHONENUMBER);
            // DHCP is on only for the exact text "1"; "0", "true" or an empty value all turn it
            // off.
            try { opParams.DHCP = (iniParser.GetKeyValue(INI.SECTION, INI.KEY_USEDHCP) == "1" ? true : false); }
            catch (Exception) { opParams.DHCP = true; }
            opParams.IPAddress = iniParser.GetKeyValue(INI.SECTION, INI.KEY_IPADDRESS);
            opParams.PrimaryDNS = iniParser.GetKeyValue(INI.SECTION, INI.KEY_PRIMARYDNS);
            opParams.SecondaryDNS = iniParser.GetKeyValue(INI.SECTION, INI.KEY_SECONDARYDNS);
            opParams.Local = iniParser.GetKeyValue(INI.SECTION, INI.KEY_LOCAL);
            opParams.Distance = iniParser.GetKeyValue(INI.SECTION, INI.KEY_LONGDISTANCE);
            opParams.International = iniParser.GetKeyValue(INI.SECTION, INI.KEY_INTERNATIONAL);
            // On this path init runs on the UI thread from the timer tick, so the controls are
            // filled directly.
            displayOpParams(opParams);

            Cursor.Current = Cursors.Default;
        }

        /// <summary>
        /// Clears every field below the APN; DHCP goes back to checked, which also makes the IP box
        /// read-only again.
        /// </summary>
        private void clearEtc()
        {
            tbxUserName.Text = string.Empty;
            tbxPassword.Text = string.Empty;
            tbxPhoneNum.Text = string.Empty;
            tbxArea.Text = string.Empty;
            tbxRegion.Text = string.Empty;
            chkUseDHCP.Checked = true;
            tbxIPAddress.Text = string.Empty;
            tbxPrimaryDNS.Text = string.Empty;
            tbxSecondaryDNS.Text = string.Empty;
        }

        private void clearAPN()
        {
            tbxAPN.Text = string.Empty;
        }

        private void clearOperator()
        {
            tbxOperator.Text = string.Empty;
        }

        /// <summary>
        /// Clear the items which are farther than changed item.
        /// </summary>
        /// <param name="changedItem"></param>
        public void clearItems(string changedItem)
        {
            // Clears the fields below the changed level in the order Country, then Operator, then
            // APN; e.g. "Operator" keeps the country but empties the APN and everything after it.
            // Any other name clears nothing.
            switch (changedItem)
            {
                case "Country":
                    clearOperator();
                    clearAPN();
                    clearEtc();
                    break;
                case "Operator":
                    clearAPN();
                    clearEtc();
                    break;
                case "APN":
                    clearEtc();
                    break;
            }
        }

        private void cbxCountry_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void cbxOperator_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void cbxAPN_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void chkUseDHCP_CheckStateChanged(object sender, EventArgs e)
        {
            // The IP address can only be typed when DHCP is off; the DNS boxes stay editable
            // either way.
            this.tbxIPAddress.ReadOnly = this.chkUseDHCP.Checked;
        }

        private void btnNew_Click(object sender, EventArgs e)
        {
            string country = "Taiwan";

            foreach (string op in opInfos.getOperators(country))
            {
                foreach (OpParams param in opInfos.getOperatorParms(country, op))
                {
                }
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// Opens the picker on the current country. On OK it clears all dependent fields, takes the
        /// alphabetically first operator of the new country and shows that operator's first
        /// parameter set. If the country has no operators or parameter sets, only the country box
        /// is refilled.
        /// </summary>
        private void btnEditCountry_Click(object sender, EventArgs e)
        {
            string country = tbxCountry.Text.Trim();
            fmList f = new fmList(opInfos.getCountries(), country);
            if (f.ShowDialog() == DialogResult.OK)
            {
                string selectedCountry = f.SelectedItem;
                clearItems("Country");
                tbxCountry.Text = selectedCountry;
                List<string> operators = opInfos.getOperators(selectedCountry);
                if (operators.Count > 0)
                {
                    // Sorting picks the default operator; e.g. operators "B" and "A" give "A".
                    operators.Sort();
                    string selectedOperator = operators[0];
                    tbxOperator.Text = selectedOperator;
                    List<OpParams> opsParams = opInfos.getOperatorParms(selectedCountry, selectedOperator);
                    if (opsParams.Count > 0)
                    {
                        // displayOpParams also rewrites the Country and Operator boxes, using the
                        // values stored in this parameter set.
                        displayOpParams(opsParams[0]);
                    }
                }
            }
        }

        /// <summary>
        /// Needs a country first. On OK it clears the APN and the fields below it, then shows the
        /// first parameter set of the chosen operator, if it has one.
        /// </summary>
        private void btnEditOperator_Click(object sender, EventArgs e)
        {
            string country = tbxCountry.Text.Trim();
            if (string.IsNullOrEmpty(country))
            {
                MessageBox.Show("Select the country!");
                return;
            }
            string selectedOperator = tbxOperator.Text.Trim();
            fmList f = new fmList(country, opInfos.getOperators(country), selectedOperator);
            if (f.ShowDialog() == DialogResult.OK)
            {
                string op = f.SelectedItem;
                clearItems("Operator");
                tbxOperator.Text = op;
                List<OpParams> opsParams = opInfos.getOperatorParms(country, op);
                if (opsParams.Count > 0)
                {
                    displayOpParams(opsParams[0]);
                }
            }
        }

        /// <summary>
        /// Needs both a country and an operator, then lists that operator's parameter sets for APN
        /// selection. On OK it clears the fields below the APN and fills them from the set whose
        /// country, operator and APN all match the choice. If several match, the last one wins; if
        /// none match, the fields stay empty.
        /// </summary>
        private void btnEditAPN_Click(object sender, EventArgs e)
        {
            string country = tbxCountry.Text.Trim();
            string Operator = tbxOperator.Text.Trim();
            List<OpParams> opParamsList = null;
            if (string.IsNullOrEmpty(country))
            {
                MessageBox.Show("Select the country!");
                return;
            }
            if (string.IsNullOrEmpty(Operator))
            {
                MessageBox.Show("Select the operator!");
                return;
            }

            opParamsList = opInfos.getOperatorParms(country, Operator);
            fmList f = new fmList(country, Operator, opParamsList);
            if (f.ShowDialog() == DialogResult.OK)
            {
                clearItems("APN");
                tbxAPN.Text = f.SelectedItem;
                foreach(OpParams opParams in opParamsList)
                {
                    // The country and operator compared here are the trimmed box texts, and Equals
                    // is case-sensitive, so a box that differs only in letter case matches no set.
                    if (opParams.Country.Equals(country) && opParams.Operator.Equals(Operator) && opParams.APN.Equals(f.SelectedItem))
                    {
                        tbxUserName.Text = opParams.UserName;
                        tbxPassword.Text = opParams.Password;
                        tbxPhoneNum.Text = opParams.PhoneNum;
                        tbxArea.Text = opParams.MNC.ToString();
                        tbxRegion.Text = opParams.MCC.ToString();
                        chkUseDHCP.Checked = opParams.DHCP;
                        tbxIPAddress.Text = opParams.IPAddress;
                        tbxPrimaryDNS.Text = opParams.PrimaryDNS;
                        tbxSecondaryDNS.Text = opParams.SecondaryDNS;
                    }
                }
            }
        }

        /// <summary>
        /// Country, operator, APN and phone number must not be empty; the check uses the untrimmed
        /// text, so a value of only spaces passes it and is saved as an empty string.
        /// </summary>
        private void btnSave_Click(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(tbxCountry.Text) ||
                string.IsNullOrEmpty(tbxOperator.Text) ||
                string.IsNullOrEmpty(tbxAPN.Text) ||
                string.IsNullOrEmpty(tbxPhoneNum.Text))
            {
                MessageBox.Show("Country, Operator, PhoneNumber and APN are mandatory items.");
                return;
            }

            // resetContents runs first so that any field not taken from the form gets its default.
            // Local, Distance and International therefore go back to "G" before saveINI writes
            // them, whatever init read.
            opParams.resetContents();
            opParams.Country = tbxCountry.Text.Trim();
            opParams.Operator = tbxOperator.Text.Trim();
            opParams.APN = tbxAPN.Text.Trim();
            opParams.UserName = tbxUserName.Text.Trim();
            opParams.Password = tbxPassword.Text.Trim();
            opParams.Domain = string.Empty;
            opParams.PhoneNum = tbxPhoneNum.Text.Trim();
            // Text that does not parse becomes 0; e.g. "05" gives 5 and an empty box throws
            // FormatException and gives 0.
            try { opParams.MNC = Convert.ToInt32(tbxArea.Text.Trim()); }
			catch (Exception){ opParams.MNC = 0; }
			try { opParams.MCC = Convert.ToInt32(tbxRegion.Text.Trim());}
			catch (Exception){ opParams.MCC = 0; }
            opParams.DHCP = chkUseDHCP.Checked;
            opParams.IPAddress = tbxIPAddress.Text.Trim();
            opParams.PrimaryDNS = tbxPrimaryDNS.Text.Trim();
            opParams.SecondaryDNS = tbxSecondaryDNS.Text.Trim();

            Cursor.Current = Cursors.WaitCursor;
            // updateOperatorParms decides whether the profile is new to the catalog; ApnList.xml
            // is rewritten only in that case, but gprs.ini is always rewritten.
            bool isNewOpParams = opInfos.updateOperatorParms(opParams);
            if (isNewOpParams == true)
            {
                opInfos.SaveXml();
            }

            saveINI();
            Cursor.Current = Cursors.Default;

            Close();
        }

        private void fmOperator_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
        }

        private void fmOperator_Load(object sender, EventArgs e)
        {
            // Forces a repaint as the form loads, before the init timer fills in the fields.
            this.Refresh();
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases designer components only during explicit disposal, not from the finalizer.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.tbxUserName = new System.Windows.Forms.TextBox();
            this.tbxPassword = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.tbxPhoneNum = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.tbxArea = new System.Windows.Forms.TextBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.tbxRegion = new System.Windows.Forms.TextBox();
            this.chkUseDHCP = new System.Windows.Forms.CheckBox();
            this.tbxIPAddress = new System.Windows.Forms.TextBox();
            this.label9 = new System.Windows.Forms.Label();
            this.tbxPrimaryDNS = new System.Windows.Forms.TextBox();
            this.tbxSecondaryDNS = new System.Windows.Forms.TextBox();
            this.label10 = new System.Windows.Forms.Label();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.tbxCountry = new System.Windows.Forms.TextBox();
            this.btnEditCountry = new System.Windows.Forms.Button();
            this.btnEditOperator = new System.Windows.Forms.Button();
            this.tbxOperator = new System.Windows.Forms.TextBox();
            this.btnEditAPN = new System.Windows.Forms.Button();
            this.tbxAPN = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // tbxUserName
            // 
            this.tbxUserName.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxUserName.Location = new System.Drawing.Point(101, 72);
            this.tbxUserName.Name = "tbxUserName";
            this.tbxUserName.Size = new System.Drawing.Size(136, 19);
            this.tbxUserName.TabIndex = 3;
            // 
            // tbxPassword
            // 
            this.tbxPassword.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxPassword.Location = new System.Drawing.Point(101, 93);
            this.tbxPassword.Name = "tbxPassword";
            this.tbxPassword.Size = new System.Drawing.Size(136, 19);
            this.tbxPassword.TabIndex = 4;
            // 
            // label1
            // 
            this.label1.Location = new System.Drawing.Point(12, 9);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(73, 16);
            this.label1.Text = "*Country :";
            // 
            // label2
            // 
            this.label2.Location = new System.Drawing.Point(12, 31);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(76, 16);
            this.label2.Text = "*Operator :";
            // 
            // label3
            // 
            this.label3.Location = new System.Drawing.Point(12, 49);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(73, 16);
            this.label3.Text = "*APN :";
            // 
            // label4
            // 
            this.label4.Location = new System.Drawing.Point(12, 72);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(88, 16);
            this.label4.Text = "User Name :";
            // 
            // label5
            // 
            this.label5.Location = new System.Drawing.Point(12, 92);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(79, 16);
            this.label5.Text = "Password :";
            // 
            // tbxPhoneNum
            // 
            this.tbxPhoneNum.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxPhoneNum.Location = new System.Drawing.Point(101, 114);
            this.tbxPhoneNum.Name = "tbxPhoneNum";
            this.tbxPhoneNum.Size = new System.Drawing.Size(136, 19);
            this.tbxPhoneNum.TabIndex = 5;
            // 
            // label6
            // 
            this.label6.Location = new System.Drawing.Point(9, 113);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(92, 16);
            this.label6.Text = "*Phone Num :";
            // 
            // tbxArea
            // 
            this.tbxArea.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxArea.Location = new System.Drawing.Point(47, 135);
            this.tbxArea.Name = "tbxArea";
            this.tbxArea.Size = new System.Drawing.Size(36, 19);
            this.tbxArea.TabIndex = 6;
            // 
            // label7
            // 
            this.label7.Location = new System.Drawing.Point(5, 135);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(42, 16);
            this.label7.Text = "Area :";
            // 
            // label8
            // 
            this.label8.Location = new System.Drawing.Point(89, 135);
            this.label8.Name = "label8";
            this.label8.Size = new System.Drawing.Size(108, 16);
            this.label8.Text = "Country/Region :";
            // 
            // tbxRegion
            // 
            this.tbxRegion.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxRegion.Location = new System.Drawing.Point(198, 135);
            this.tbxRegion.Name = "tbxRegion";
            this.tbxRegion.Size = new System.Drawing.Size(39, 19);
            this.tbxRegion.TabIndex = 7;
            // 
            // chkUseDHCP
            // 
            this.chkUseDHCP.Location = new System.Drawing.Point(3, 159);
            this.chkUseDHCP.Name = "chkUseDHCP";
            this.chkUseDHCP.Size = new System.Drawing.Size(89, 16);
            this.chkUseDHCP.TabIndex = 8;
            this.chkUseDHCP.Text = "Use DHCP";
            this.chkUseDHCP.CheckStateChanged += new System.EventHandler(this.chkUseDHCP_CheckStateChanged);
            // 
            // tbxIPAddress
            // 
            this.tbxIPAddress.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxIPAddress.Location = new System.Drawing.Point(101, 156);
            this.tbxIPAddress.Name = "tbxIPAddress";
            this.tbxIPAddress.Size = new System.Drawing.Size(136, 19);
            this.tbxIPAddress.TabIndex = 13;
            // 
            // label9
            // 
            this.label9.Location = new System.Drawing.Point(5, 178);
            this.label9.Name = "label9";
            this.label9.Size = new System.Drawing.Size(93, 16);
            this.label9.Text = "Primary DNS :";
            // 
            // tbxPrimaryDNS
            // 
            this.tbxPrimaryDNS.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxPrimaryDNS.Location = new System.Drawing.Point(101, 177);
            this.tbxPrimaryDNS.Name = "tbxPrimaryDNS";
            this.tbxPrimaryDNS.Size = new System.Drawing.Size(136, 19);
            this.tbxPrimaryDNS.TabIndex = 9;
            // 
            // tbxSecondaryDNS
            // 
            this.tbxSecondaryDNS.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxSecondaryDNS.Location = new System.Drawing.Point(101, 198);
            this.tbxSecondaryDNS.Name = "tbxSecondaryDNS";
            this.tbxSecondaryDNS.Size = new System.Drawing.Size(136, 19);
            this.tbxSecondaryDNS.TabIndex = 10;
            // 
            // label10
            // 
            this.label10.Location = new System.Drawing.Point(0, 198);
            this.label10.Name = "label10";
            this.label10.Size = new System.Drawing.Size(107, 16);
            this.label10.Text = "Secondary DNS :";
            // 
            // btnSave
            // 
            this.btnSave.Location = new System.Drawing.Point(24, 226);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(92, 32);
            this.btnSave.TabIndex = 11;
            this.btnSave.Text = "Save";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(124, 226);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(92, 32);
            this.btnCancel.TabIndex = 12;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // tbxCountry
            // 
            this.tbxCountry.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxCountry.Location = new System.Drawing.Point(101, 9);
            this.tbxCountry.Name = "tbxCountry";
            this.tbxCountry.Size = new System.Drawing.Size(116, 19);
            this.tbxCountry.TabIndex = 0;
            // 
            // btnEditCountry
            // 
            this.btnEditCountry.Location = new System.Drawing.Point(218, 8);
            this.btnEditCountry.Name = "btnEditCountry";
            this.btnEditCountry.Size = new System.Drawing.Size(19, 20);
            this.btnEditCountry.TabIndex = 45;
            this.btnEditCountry.Text = "...";
            this.btnEditCountry.Click += new System.EventHandler(this.btnEditCountry_Click);
            // 
            // btnEditOperator
            // 
            this.btnEditOperator.Location = new System.Drawing.Point(218, 29);
            this.btnEditOperator.Name = "btnEditOperator";
            this.btnEditOperator.Size = new System.Drawing.Size(19, 20);
            this.btnEditOperator.TabIndex = 47;
            this.btnEditOperator.Text = "...";
            this.btnEditOperator.Click += new System.EventHandler(this.btnEditOperator_Click);
            // 
            // tbxOperator
            // 
            this.tbxOperator.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxOperator.Location = new System.Drawing.Point(101, 30);
            this.tbxOperator.Name = "tbxOperator";
            this.tbxOperator.Size = new System.Drawing.Size(116, 19);
            this.tbxOperator.TabIndex = 1;
            // 
            // btnEditAPN
            // 
            this.btnEditAPN.Location = new System.Drawing.Point(218, 50);
            this.btnEditAPN.Name = "btnEditAPN";
            this.btnEditAPN.Size = new System.Drawing.Size(19, 20);
            this.btnEditAPN.TabIndex = 49;
            this.btnEditAPN.Text = "...";
            this.btnEditAPN.Click += new System.EventHandler(this.btnEditAPN_Click);
            // 
            // tbxAPN
            // 
            this.tbxAPN.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxAPN.Location = new System.Drawing.Point(101, 51);
            this.tbxAPN.Name = "tbxAPN";
            this.tbxAPN.Size = new System.Drawing.Size(116, 19);
            this.tbxAPN.TabIndex = 2;
            // 
            // fmOperator
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.btnEditAPN);
            this.Controls.Add(this.tbxAPN);
            this.Controls.Add(this.btnEditOperator);
            this.Controls.Add(this.tbxOperator);
            this.Controls.Add(this.btnEditCountry);
            this.Controls.Add(this.tbxCountry);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.tbxSecondaryDNS);
            this.Controls.Add(this.tbxPrimaryDNS);
            this.Controls.Add(this.label9);
            this.Controls.Add(this.tbxIPAddress);
            this.Controls.Add(this.chkUseDHCP);
            this.Controls.Add(this.label8);
            this.Controls.Add(this.tbxRegion);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.tbxArea);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.tbxPhoneNum);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.tbxPassword);
            this.Controls.Add(this.tbxUserName);
            this.Controls.Add(this.label10);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fmOperator";
            this.Text = "fmOperator";
            this.Load += new System.EventHandler(this.fmOperator_Load);
            this.Closing += new System.ComponentModel.CancelEventHandler(this.fmOperator_Closing);
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.TextBox tbxUserName;
        private System.Windows.Forms.TextBox tbxPassword;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox tbxPhoneNum;
        private System.Windows.Forms.Label label6;
        /// <summary>
        /// Shows MNC, under the "Area" label.
        /// </summary>
        private System.Windows.Forms.TextBox tbxArea;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label8;
        /// <summary>
        /// Shows MCC, under the "Country/Region" label.
        /// </summary>
        private System.Windows.Forms.TextBox tbxRegion;
        private System.Windows.Forms.CheckBox chkUseDHCP;
        private System.Windows.Forms.TextBox tbxIPAddress;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.TextBox tbxPrimaryDNS;
        private System.Windows.Forms.TextBox tbxSecondaryDNS;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.TextBox tbxCountry;
        private System.Windows.Forms.Button btnEditCountry;
        private System.Windows.Forms.Button btnEditOperator;
        private System.Windows.Forms.TextBox tbxOperator;
        private System.Windows.Forms.Button btnEditAPN;
        private System.Windows.Forms.TextBox tbxAPN;

        #endregion
    }
}
