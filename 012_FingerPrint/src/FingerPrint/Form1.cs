/*
 * Runs a fingerprint reader from a small form. The constructor checks the hardware options, opens
 * the reader, shows its firmware version and registered-ID count, and creates two timers.
 * Registration and authentication each take two steps: a button click starts the operation on the
 * reader and enables a timer, and the timer's Tick handler polls ReadResult every 250 ms until it
 * returns FPR_OK, then unhooks itself, stops and reports the ID. Handlers share the fingerPrint
 * and result fields and return at once when fingerPrint is null.
 */
using System;
using System.Windows.Forms;

namespace FingerPrint
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Program.Main also uses this to find a running instance by window title, so the
        /// constructor copies it into Text.
        /// </summary>
        public const string title = "FingerPrint Example";
        /// <summary>
        /// Kept only while fingerprint hardware is reported, and disposed in Form1_Closing.
        /// </summary>
        public NSysSvcApi.SysSvcApi sysService = null;
        /// <summary>
        /// Stays null when no hardware is reported, and is set back to null when reading the
        /// version or the count fails.
        /// </summary>
        public NFingerPrintApi.FingerPrintApi fingerPrint = null;
        /// <summary>
        /// Holds the result of the last reader call; it reads FPR_CANNOT_OPEN until Open runs.
        /// </summary>
        private NFingerPrintApi.FPR_RESULT result = NFingerPrintApi.FPR_RESULT.FPR_CANNOT_OPEN;
        
        /// <summary>
        /// Both timers are created only after the version and the ID count have been read.
        /// </summary>
        private Timer timer_Registration = null;
        private Timer timer_Authentication = null;

        public Form1()
        {
            InitializeComponent();

            this.Text = title;
            MinimizeBox = false;
            MaximizeBox = false;

            // On Windows CE the main menu is dropped and the panel is pinned to the top-left
            // corner.
            if (_Native.Utils.IsWinCE)
            {
                Menu = null;
                panel1.Location = new System.Drawing.Point(0, 0);
            }

            // Ten IDs, 0 to 9, are added in order, so a selected index equals the ID it shows and
            // handlers convert SelectedIndex directly.
            comboBoxID.Items.Add("0");
            comboBoxID.Items.Add("1");
            comboBoxID.Items.Add("2");
            comboBoxID.Items.Add("3");
            comboBoxID.Items.Add("4");
            comboBoxID.Items.Add("5");
            comboBoxID.Items.Add("6");
            comboBoxID.Items.Add("7");
            comboBoxID.Items.Add("8");
            comboBoxID.Items.Add("9");
            comboBoxID.SelectedIndex = 0;

            // The same byte is reused for the firmware version and then for the ID count.
            byte version = 0;
            sysService = new NSysSvcApi.SysSvcApi();
            NSysSvcApi.HW_OPTIONS hw_option = new NSysSvcApi.HW_OPTIONS();
            sysService.GetHardwareOptions(ref hw_option);
            if(hw_option.FingerPrint == NSysSvcApi.HW_TYPE_FINGERPRINT.HW_TYPE_NONE)
            {
                // Without fingerprint hardware the system service is released at once, and
                // fingerPrint stays null.
                sysService.Dispose();
                sysService = null;
                MessageBox.Show("FingerPrint is not found!");
            }
            else
            {
                fingerPrint = new NFingerPrintApi.FingerPrintApi();
                this.result = fingerPrint.Open();
                if(this.result != NFingerPrintApi.FPR_RESULT.FPR_OK)
                {
                    MessageBox.Show("Open : " + this.result.ToString());
                }
                else
                {
                    this.result = fingerPrint.GetFirmwareVersion(ref version);
                    if(this.result != NFingerPrintApi.FPR_RESULT.FPR_OK)
                    {
                        // The reader is closed and fingerPrint set to null, so the handlers and
                        // Closing leave the closed reader alone.
                        fingerPrint.Close();
                        fingerPrint = null;
                        MessageBox.Show("GetFirmwareVersion : " + this.result.ToString());
                    }
                    else
                    {
                        // Formatted in hex, so a version byte of 0x1A shows as "1A".
                        this.textBoxVersion.Text = string.Format("{0:X}", version);

                        this.result = fingerPrint.GetIdCount(ref version);
                        if (this.result != NFingerPrintApi.FPR_RESULT.FPR_OK)
                        {
                            fingerPrint.Close();
                            fingerPrint = null;
                            MessageBox.Show("GetIdCount : " + this.result.ToString());
                        }
                        else
                        {
                            // Formatted in decimal, so a count of 12 shows as "12".
                            this.textBoxIdCount.Text = string.Format("{0:D}", version);
                        
                            // Intervals and Tick handlers are set on each button start, not here.
                            timer_Authentication = new Timer();
                            timer_Registration = new Timer();
                        }
                    }
                }
            }
        }

        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The timers stop first, so no Tick polls the reader while it is being cancelled and
            // closed.
            if (timer_Authentication != null) timer_Authentication.Enabled = false;
            if (timer_Registration != null) timer_Registration.Enabled = false;

            if (this.fingerPrint != null)
            {
                // Cancel comes before Close to stop any registration or authentication still
                // pending on the reader.
                this.fingerPrint.Cancel();
                this.fingerPrint.Close();
                this.fingerPrint = null;
            }

            if(this.sysService != null)
            {
                this.sysService.Dispose();
                this.sysService = null;
            }
        }

        public void SetStatusText(string Msg)
        {
            this.labelStatus.Text = Msg;
        }

        /// <summary>
        /// On a failed GetIdCount the box is cleared rather than showing a count it did not read.
        /// </summary>
        public void RefreshIDCount()
        {
            if (fingerPrint == null) return;

            byte count = 0;
            // Uses a local result, so the shared result field keeps the outcome of the erase or
            // registration that called this.
            NFingerPrintApi.FPR_RESULT countResult = this.fingerPrint.GetIdCount(ref count);
            this.textBoxIdCount.Text = countResult == NFingerPrintApi.FPR_RESULT.FPR_OK ? string.Format("{0:D}", count) : "";
        }

        private void timer_Registration_Tick(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            string Msg = "";
            byte id = 0;

            // A result other than FPR_OK leaves the timer running, so the next tick asks again 250
            // ms later; polling goes on until the reader answers, Cancel is pressed or the form
            // closes.
            this.result = fingerPrint.ReadResult(Convert.ToByte(NFingerPrintApi.FPR_CMD.FPR_READ_REGISTER), ref id);
            if (this.result != NFingerPrintApi.FPR_RESULT.FPR_OK) return;

            // The handler is unhooked here because buttonRegist_Click adds it again on every
            // start.
            this.timer_Registration.Tick -= new EventHandler(timer_Registration_Tick);
            timer_Registration.Enabled = false;
            // Only IDs 0 to 9, the combo's range, count as success; any other ID the reader
            // returns is reported as a failure.
            if ((id >= 0) && (id <= 9))
            {
                Msg = string.Format("Registration Success ID = {0:D}", id);
                SetStatusText(Msg);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
                RefreshIDCount();
            }
            else
            {
                SetStatusText("Registration Failed");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
        }

        private void buttonRegist_Click(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            // Selecting index 3, for example, starts registration for ID 3.
            byte id = Convert.ToByte(comboBoxID.SelectedIndex);
            this.result = fingerPrint.StartRegistration(id);
            if(this.result != NFingerPrintApi.FPR_RESULT.FPR_OK)
            {
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                SetStatusText("StartRegistration failed");
            }
            else
            {
                SetStatusText("Wait...");
                // 250 ms between ReadResult polls.
                this.timer_Registration.Interval = 250;
                // Unhooked first, so a click while a registration is pending or after a Cancel
                // leaves one subscription.
                this.timer_Registration.Tick -= new EventHandler(timer_Registration_Tick);
                this.timer_Registration.Tick += new EventHandler(timer_Registration_Tick);
                this.timer_Registration.Enabled = true;
            }
        }

        private void buttonErase_Click(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            string Msg = "";
            byte id = Convert.ToByte(comboBoxID.SelectedIndex);
            // The count is refreshed afterwards whether or not the erase succeeded.
            this.result = fingerPrint.DeRegister(id);
            if (this.result == NFingerPrintApi.FPR_RESULT.FPR_OK)
            {
                Msg = string.Format("Erase ID = {0:D} Success",id);
                SetStatusText(Msg);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                Msg = string.Format("Erase ID = {0:D} Failed", id);
                SetStatusText(Msg);
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
            RefreshIDCount();
            
        }

        private void buttonEraseAll_Click(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            // The constant 0x3A is passed in place of a selected ID, and an FPR_OK result is
            // reported as all IDs erased.
            this.result = fingerPrint.DeRegister(0x3A);
            if (this.result == NFingerPrintApi.FPR_RESULT.FPR_OK)
            {
                SetStatusText("Erase All ID Success");
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                SetStatusText("Erase All ID Fail");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
            RefreshIDCount();
        }

        private void timer_Authentication_Tick(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            string Msg = "";
            byte id = 0;

            // Same polling rule as registration: a result other than FPR_OK waits for the next
            // tick.
            this.result = fingerPrint.ReadResult(Convert.ToByte(NFingerPrintApi.FPR_CMD.FPR_READ_AUTHENTICATION), ref id);
            if (this.result != NFingerPrintApi.FPR_RESULT.FPR_OK) return;

            // Unhooked because buttonAuth_Click subscribes again on each start.
            this.timer_Authentication.Tick -= new EventHandler(timer_Authentication_Tick);
            timer_Authentication.Enabled = false;
            // An ID from 0 to 9 is reported as success with that ID; anything else is reported as
            // a failed authentication.
            if ((id >= 0) && (id <= 9))
            {
                Msg = string.Format("Authentication Success ID = {0:D}", id);
                SetStatusText(Msg);
                _Native.Utils.PlaySound("\\Windows\\Success.wav");
            }
            else
            {
                SetStatusText("Authentication Failed");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
        }

        private void buttonAuth_Click(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            // No ID is passed here; the reader gives back the ID later through ReadResult.
            this.result = fingerPrint.StartAuthentication();
            if (this.result != NFingerPrintApi.FPR_RESULT.FPR_OK)
            {
                this.SetStatusText("Authentication Failed");
                _Native.Utils.PlaySound("\\Windows\\Fail.wav");
            }
            else
            {
                SetStatusText("Wait...");
                this.timer_Authentication.Interval = 250;
                // Unhooked first so that repeated clicks leave one subscription.
                this.timer_Authentication.Tick -= new EventHandler(timer_Authentication_Tick);
                this.timer_Authentication.Tick += new EventHandler(timer_Authentication_Tick);
                this.timer_Authentication.Enabled = true;
            }
        }

        /// <summary>
        /// Only the polling is stopped here. The Tick handlers stay subscribed; the next start
        /// unhooks them before it hooks them again.
        /// </summary>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            if (fingerPrint == null) return;

            if (this.timer_Authentication != null) this.timer_Authentication.Enabled = false;
            if (this.timer_Registration != null) this.timer_Registration.Enabled = false;
            // The reader is cancelled only after both timers stop; its result is stored but not
            // shown.
            this.result = this.fingerPrint.Cancel();
            this.SetStatusText("");
        }
    }
}
