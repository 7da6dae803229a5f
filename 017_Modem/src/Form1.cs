/*
 * A Windows Forms sample that drives a device modem through ModemApi and opens data connections
 * through RAS. The constructor reads the hardware options from SysSvcApi, allocates the modem
 * context, registers the sleep and modem callbacks, and fills in the input fields for the detected
 * modem type. Button handlers power the modem up or down, dial or hang up, and query signal,
 * network and SIM state. Power results come back through modemCallbackProc and asynchronous dial
 * states through msgWnd_OnWndMsg, and both of these turn back on the controls the handlers turned
 * off. The connection handle pRasConn and the isConnected flag are set by dialing and cleared by
 * hang-up, sleep and closing.
 */
namespace Modem
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    using _Native;

    using NModemApi;
    using NSysSvcApi;

    /// <summary>
    /// The single form that holds every modem and RAS resource of the sample; modemType, chosen
    /// once in the constructor, decides per call which steps apply.
    /// </summary>
    public class Form1 : System.Windows.Forms.Form
    {
        public const string	title			= "Modem Example";

        /// <summary>
        /// Stays null when the platform check or the modem check in the constructor returns early,
        /// so each button handler tests it before use.
        /// </summary>
        public NModemApi.ModemApi modem		= null;
        public NSysSvcApi.SysSvcApi sysService	= null;

        /// <summary>
        /// The last status from a modem call; handlers overwrite it and never reset it.
        /// </summary>
        public NModemApi.MODEM_RESULT result	= MODEM_RESULT.FAIL;
        /// <summary>
        /// The last status from a RAS call, written by DoRasDial and btnRasHangUp_Click.
        /// </summary>
        public RAS.RASError error			= RAS.RASError.SUCCESS;

        /// <summary>
        /// Read once from the hardware options. The two types MODEM_CDMA_EVDO_SAMSUNG and
        /// MODEM_CDMA_EVDO_QUALCOMM skip the APN command, the status buttons and the port
        /// Open/Close steps throughout the form.
        /// </summary>
        public NSysSvcApi.HW_TYPE_MODEM modemType = HW_TYPE_MODEM.MODEM_NONE;

        public string szUserName	= string.Empty;
        public string szPassword	= string.Empty;
        /// <summary>
        /// Connection handle that RasDial fills in; zero means no connection, and every hang-up
        /// path sets it back to zero.
        /// </summary>
        public IntPtr pRasConn		= new IntPtr(0);

        public NotiMsgWindow msgWnd = null;
        /// <summary>
        /// Set true by msgWnd_OnWndMsg on Connected, or by DoRasDial in synchronous mode; the dial,
        /// hang-up, power-down, sleep and closing paths read it to decide whether a hang-up is due.
        /// </summary>
        public bool isConnected = false;
        /// <summary>
        /// When false, RasDial gets msgWnd's window as its notifier. The constructor creates msgWnd
        /// only in that case, and DoRasDial reads msgWnd.Hwnd only then.
        /// </summary>
        public bool isSynchronously = false;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button btnRasHangUp;
        private System.Windows.Forms.Button btnRasDial;
        private System.Windows.Forms.Button btnPowerDown;
        private System.Windows.Forms.Button btnPowerUp;
        private System.Windows.Forms.ListBox lbxLog;
        private System.Windows.Forms.Button btnGetNetStatus;
        private System.Windows.Forms.Button btnGetRssi;
        private System.Windows.Forms.TextBox tbxPassword;
        private System.Windows.Forms.TextBox tbxUserName;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnAuthStatus;
        private System.Windows.Forms.Button btnCardStatus;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox tbxAPN;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox tbxEntryName;

        /// <summary>
        /// Service setup runs only on WinCE and only when a modem is reported; either early return
        /// leaves modem null.
        /// </summary>
        public Form1()
        {
            InitializeComponent();
            this.Text = title;
            this.MinimizeBox = false;
            this.MaximizeBox = false;

            // On WinCE the menu is removed and the panel moved to the top corner; on other
            // platforms a message is shown and nothing below runs, so closing later finds no
            // service or modem to release.
            if (Utils.IsWinCE)
            {
                this.Menu = null;		
                this.panel1.Location = new Point(0, 0);
            }
            else
            {
                MessageBox.Show("in Windows Mobile, you can not use this sample. Please refer to the Windows Mobile 6 SDK");

                return;
            }

            this.sysService = new SysSvcApi();
            // The sleep callback is registered before the modem check, so the no-modem branch
            // below must reset it again.
            this.sysService.SleepWakeupNotificationSet(new NSysSvcApi.SysSvcApi.SleepWakeupNotifyCALLBACK(notifyCallbackProc));

            NSysSvcApi.HW_OPTIONS hwOptions = new NSysSvcApi.HW_OPTIONS();
            this.sysService.GetHardwareOptions(ref hwOptions);
            this.modemType = hwOptions.Modem;

            // Without a modem the notification is reset and the service disposed, then the
            // constructor returns with modem still null.
            if (modemType == HW_TYPE_MODEM.MODEM_NONE)
            {
                this.sysService.SleepWakeupNotificationReset();
                this.sysService.Dispose();

                MessageBox.Show("Modem is not found!");

                return;
            }

            // The context is allocated before the callback is set; Form1_Closing pairs it with
            // DeallocContext.
            this.modem = new NModemApi.ModemApi();
            this.modem.AllocContext();
            this.modem.SetCallback(this.modemCallbackProc);

            if (isSynchronously == false)
            {
                // Receives the RAS state messages that RasDial sends in asynchronous mode.
                this.msgWnd = new NotiMsgWindow();
                this.msgWnd.OnWndMsg += new _Native.NotiMsgWindow.OnWndMsgEventHandler(msgWnd_OnWndMsg);
            }

            this.tbxEntryName.Text = "MyRasEntry";
            // Fills in the dial fields for the detected type. The entry name is always set, and
            // the default case leaves APN, user name and password empty.
            switch (modemType)
            {
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG:
                    this.tbxAPN.Text = "do not use this value";
                    this.tbxUserName.Text = "019";
                    break;
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM:
                    this.tbxAPN.Text = "do not use this value";
                    this.tbxUserName.Text = "phone number";
                    break;
                case HW_TYPE_MODEM.MODEM_GOBI2K_THROUGHPUT:
                    this.tbxAPN.Text = "do not use this value";
                    break;
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_GOBI_PHH:
                case HW_TYPE_MODEM.MODEM_UMTS_HSDPA_WSHDA_PHH:
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_SIERRA_WIRELESS:
                case HW_TYPE_MODEM.MODEM_GSM_CDMA_WSHDA_PHH:
                    this.tbxAPN.Text = "www.apn.example";
                    this.tbxUserName.Text = "apnuser@carrier.example";
                    this.tbxPassword.Text = "YOUR_PASSWORD";
                    break;
                default:
                    break;
            }

            // For these two types the APN box and status buttons start off; EnableControls never
            // turns them on, so they stay off for the whole session.
            if (modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG
                || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM)
            {
                this.tbxAPN.Enabled = false;
                this.btnCardStatus.Enabled = false;
                this.btnAuthStatus.Enabled = false;
                this.btnGetRssi.Enabled = false;
                this.btnGetNetStatus.Enabled = false;
            }
        }

        /// <summary>
        /// For the two EVDO types listed below, closing is refused while the modem power is not
        /// off, so the user must power down first. Otherwise resources are released in order: the
        /// sleep notification, the RAS connection, the modem port, the power, the context and the
        /// message window.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG
                || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM)
            {
                if (this.modem != null && this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_OFF)
                {
                    MessageBox.Show("Turn off the modem power");
                    e.Cancel = true;

                    return;
                }
            }

            if (this.sysService != null)
            {
                this.sysService.SleepWakeupNotificationReset();
                this.sysService.Dispose();

                this.sysService = null;
            }

            // The connection is hung up before the port is closed and the power turned off.
            if (this.isConnected == true)
            {
                RAS.RasHangUp(this.pRasConn);
                this.pRasConn = IntPtr.Zero;
            }

            if (this.modem != null)
            {
                // The port is opened only by the status buttons, which these two types never
                // enable, so only the other types close it here.
                if (!(modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG
                    || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM))
                {
                    if (this.modem.IsOpen() == true)
                        this.modem.Close();
                }

                // Power is turned off only when the status is exactly POWER_ON.
                if (modem.GetPowerStatus() == MODEM_POWER_STATUS.POWER_ON)
                    this.modem.PowerEnable(false);

                // Releases the context from the constructor's AllocContext; clearing the field
                // makes later handler calls report "Modem is null".
                this.modem.DeallocContext();
                this.modem = null;
            }

            if (this.msgWnd != null)
            {
                this.msgWnd.Dispose();
                this.msgWnd = null;
            }
        }

        /// <summary>
        /// Handles every message the notification window raises. The state is logged for every RAS
        /// message, including states that change nothing.
        /// </summary>
        private void msgWnd_OnWndMsg(int nMessage, IntPtr wParam, IntPtr lParam)
        {
            // Only this message number carries RAS connection state; any other message is ignored.
            // wParam holds the state value, lParam a non-zero error when the dial failed at it.
            if (nMessage == 52429)
            {
                // The state value is cut to 32 bits and cast to the enum. Connected and
                // Disconnected both turn back on the controls that btnRasDial_Click left off.
                RAS.RasConnState connState = (RAS.RasConnState)(uint)wParam.ToInt32();

                if (connState == RAS.RasConnState.RASCS_Connected)
                {
                    this.isConnected = true;
                    EnableControls(true);
                }
                else if (connState == RAS.RasConnState.RASCS_Disconnected || lParam != IntPtr.Zero)
                {
                    this.isConnected = false;
                    EnableControls(true);

                    // On disconnect or a dial error the handle is released and cleared, so later
                    // hang-up or close steps do not reuse it.
                    RAS.RasHangUp(this.pRasConn);
                    this.pRasConn = IntPtr.Zero;
                }

                AddString("RAS : " + connState);
            }
        }

        /// <summary>
        /// Appends one line to the on-screen log and scrolls to it. The log is capped: when it
        /// already holds more than 1024 items it is cleared first, so at 1025 items the next call
        /// leaves a single item.
        /// </summary>
        public void AddString(string str)
        {
            if (lbxLog.Items.Count > 1024)
                this.lbxLog.Items.Clear();

            this.lbxLog.Items.Add(str);
            this.lbxLog.SelectedIndex = this.lbxLog.Items.Count - 1;
        }

        #region Event Functions
        /// <summary>
        /// Called by the system service on sleep or wake; only entering sleep does anything. It
        /// drops the connection, then for types other than the two EVDO types closes the port and
        /// turns the power off. On wake the modem stays off until Power Up is pressed.
        /// </summary>
        public void notifyCallbackProc(bool enterSleep)
        {
            if (enterSleep)
            {
                if (this.isConnected == true)
                {
                    RAS.RasHangUp(this.pRasConn);
                    this.pRasConn = IntPtr.Zero;
                    this.isConnected = false;
                }

                if (!(modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG
                    || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM))
                {
                    if (this.modem.IsOpen() == true)
                        this.modem.Close();

                    if (modem.GetPowerStatus() == MODEM_POWER_STATUS.POWER_ON)
                        this.modem.PowerEnable(false);
                }
            }
        }

        /// <summary>
        /// Receives power notifications from the modem API. Success and failure results turn back
        /// on the controls that the power button handlers turned off. POWER_UP_INITIALIZE leaves
        /// them off, since a final result is still to come.
        /// </summary>
        public void modemCallbackProc(MODEM_CALLBACK_DATA cbData)
        {
            switch ((MODEM_SYS_NOTI)cbData.m_UserWnMsg)
            {
                case MODEM_SYS_NOTI.POWER_UP_INITIALIZE:
                    AddString("PowerUp Initialize...");
                    break;
                case MODEM_SYS_NOTI.POWER_UP_SUCCESS:
                    AddString("PowerUp : SUCCESS");

                    if (modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM)
                    {
                        // For this type the user name is taken from the first item of the
                        // multi-string PhoneNumber value, with the given array as default when the
                        // value is absent; "as string[]" yields null for any other value type,
                        // which the check below covers.
                        string[] szPhoneNumber = Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\\Software\\DRADERIO", "PhoneNumber", new string[] { "01000000000" }) as string[];

                        if (szPhoneNumber != null && szPhoneNumber.Length > 0)
                            this.tbxUserName.Text = szPhoneNumber[0];
                    }

                    EnableControls(true);
                    break;
                case MODEM_SYS_NOTI.POWER_DOWN_SUCCESS:
                    AddString("PowerDown : SUCCESS");
                    EnableControls(true);
                    break;
                case MODEM_SYS_NOTI.POWER_UP_FAIL:
                    AddString("PowerUp : FAIL");
                    EnableControls(true);
                    break;
                case MODEM_SYS_NOTI.POWER_DOWN_FAIL:
                    AddString("PowerDown : FAIL");
                    EnableControls(true);
                    break;
                default:
					break;
            }
        }
        #endregion

        #region Modem Utility Functions
        /// <summary>
        /// Builds a RASENTRY and its device-specific buffer for the current modem type and writes
        /// them under the name in tbxEntryName. On success it also writes three dialing locations.
        /// It returns the RAS result, or ERROR_UNKNOWN for an unsupported type or an APN that does
        /// not fit.
        /// </summary>
        public RAS.RASError CreateRasEntryName(string APN)
        {
            string str = string.Empty;
            RAS.RASError error = RAS.RASError.ERROR_UNKNOWN;
            RAS.RASENTRY rasEntry = new RAS.RASENTRY();
            string szPhoneNumber = string.Empty;

            string szEntryName = tbxEntryName.Text.Trim();

            // Each type gets its own device name and dial string; an unlisted type returns before
            // anything is written.
            switch (modemType)
            {
                case HW_TYPE_MODEM.MODEM_GOBI2K_THROUGHPUT:
                    rasEntry.szDeviceName = "LTE NMEA Port";
                    szPhoneNumber = "*98#";
                    break;
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_GOBI_PHH:
                case HW_TYPE_MODEM.MODEM_UMTS_HSDPA_WSHDA_PHH:
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_SIERRA_WIRELESS:
                    rasEntry.szDeviceName = "HSDPA-MDM";
                    szPhoneNumber = "*99#";
                    break;
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG:
                    rasEntry.szDeviceName = "Modem(COM8):";
                    szPhoneNumber = "019";
                    break;
                case HW_TYPE_MODEM.MODEM_GSM_CDMA_WSHDA_PHH:
                    rasEntry.szDeviceName = "Modem(COM8):";
                    szPhoneNumber = "*99***1#";
                    break;
                case HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM:
                    rasEntry.szDeviceName = "ACM1.0 Modem,cdc";
                    szPhoneNumber = "#777";
                    break;
                default:
                    System.Diagnostics.Debug.WriteLine(string.Format("ModemType:{0}, Not supported!", modemType.ToString()));
                    return RAS.RASError.ERROR_UNKNOWN;

            }

            // These size, option, country and protocol values are written as fixed literals and
            // are the same for every modem type.
            rasEntry.dwSize = 3472;
            rasEntry.dwfOptions = 4194824;
            rasEntry.dwCountryCode = 82;

            rasEntry.szAreaCode = "2";
            rasEntry.szLocalPhoneNumber = szPhoneNumber;
            rasEntry.dwfNetProtocols = 4;
            rasEntry.dwFramingProtocol = (uint)RAS.RASFRAMINGPROTOCOL.RASFP_Ppp;

            rasEntry.szDeviceType = "modem";

            // The device-specific buffer is 104 bytes; a few fixed bytes come before the command
            // area, which starts at offset 22 and is shared with modifyAPN.
            byte[] buf = new byte[104];
            for (int i = 0; i < 104; i++)
                buf[i] = 0x00;

            buf[0] = 0x30;

            buf[4] = 0x05;
            buf[8] = 0x10;	// 16

            buf[9] = 0x01;

            buf[13] = 0xC2;
            buf[14] = 0x01;

            buf[18] = 0x08;	// 8

            // The command string is written only for types other than these three; DoRasDial
            // passes an empty APN for the same three, and an empty APN also leaves the command
            // area zero.
            if (!(modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG
                || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM
                || modemType == HW_TYPE_MODEM.MODEM_GOBI2K_THROUGHPUT))
            {

                // The command takes 18 characters plus the APN. Each character goes into every
                // second byte from offset 22, with the byte between left zero. So the command must
                // fit in 41 characters, which limits the APN to 23; a longer one is refused. For
                // example, APN "a.b" gives a 21-character command in bytes 22 to 62.
                str = string.Format("+CGDCONT=1,\"IP\",\"{0}\"", APN);

                int j = 22;
                if (APN.Length != 0 && j + 2 * (str.Length - 1) >= buf.Length)
                    return RAS.RASError.ERROR_UNKNOWN;

                if (APN.Length != 0)
                {
                    foreach (char c in str)
                    {
                        buf[j] = Convert.ToByte(c);
                        j += 2;
                    }
                }
            }

            // A null phonebook is passed. The entry and the buffer are written in one call, and
            // the dialing locations follow only if that call succeeds.
            error = RAS.RasSetEntryProperties(null, szEntryName, ref rasEntry, rasEntry.dwSize, buf, buf.Length);

            if (error != RAS.RASError.SUCCESS)
            {
                return error;
            }
            else
            {
                // Locations 0, 1 and 2 get the same override values. Their results are ignored, so
                // the method returns the entry write result.
                RAS.SetDialingParameters(
                    "0", // Location ID(Work)
                    "Work",	// Location Name(Work)
                    "G", // Override Pattern(Work)
                    "G", // Area Code(Work)
                    "G", // Long Distance Access(Work)
                    "", // Local Access
                    "", // Long Access
                    "", // Inter Access
                    "1" // Flag
                );

                RAS.SetDialingParameters(
                    "1", // Location ID(Home)
                    "Home",	// Location Name(Home)
                    "G", // Override Pattern(Home)
                    "G", // Area Code(Home)
                    "G", // Long Distance Access(Home)
                    "", // Local Access
                    "", // Long Access
                    "", // Inter Access
                    "1" // Flag
                );

                RAS.SetDialingParameters(
                    "2", // Location ID(Data)
                    "Data",	// Location Name(Data)
                    "G", // Override Pattern(Data)
                    "G", // Area Code(Data)
                    "G", // Long Distance Access(Data)
                    "", // Local Access
                    "", // Long Access
                    "", // Inter Access
                    "1" // Flag
                );

                return error;
            }
        }

        /// <summary>
        /// Rewrites the APN command inside an existing entry. It reads the entry and its buffer,
        /// replaces bytes from offset 22 with the new command, and writes both back. It returns
        /// false on an empty name, a failed read, an APN that is too long or a failed write, and
        /// logs each failure except the empty name.
        /// </summary>
        public bool modifyAPN(string entryName, string APN)
        {
            bool bRet = false;
            RAS.RASENTRY rasEntry = new RAS.RASENTRY();
            string str = string.Empty;

            // dwSize and bufSize are in/out sizes for the read, so each holds the full structure
            // or buffer length going in.
            rasEntry.dwSize = Marshal.SizeOf(rasEntry);
            int dwSize = Marshal.SizeOf(rasEntry);

            byte[] buf = new byte[104];
            int bufSize = buf.Length;

            // A null or empty entry name returns false before any RAS call.
            if (string.IsNullOrEmpty(entryName) == true)
                return bRet;

            RAS.RASError error = RAS.RasGetEntryProperties(null, entryName, ref rasEntry, ref dwSize, buf, ref bufSize);
            if (error != RAS.RASError.SUCCESS)
            {
                AddString("RasGetEntryProperties : " + error);

                return bRet;
            }

            str = string.Format("+CGDCONT=1,\"IP\",\"{0}\"", APN);

            // Everything from offset 22 on is cleared first, so a shorter new APN leaves no tail
            // of the old command. Bytes before 22 keep what was read back. A command that would
            // run past the buffer (an APN over 23 characters) is refused, as in CreateRasEntryName.
            int i = 22;
            if (APN.Length != 0 && i + 2 * (str.Length - 1) >= buf.Length)
            {
                AddString("modifyAPN : APN too long");

                return bRet;
            }

            for (int j = i; j < buf.Length; j++)
                buf[j] = 0x00;

            if (APN.Length != 0)
            {
                foreach (char c in str)
                {
                    buf[i] = Convert.ToByte(c);
                    i += 2;
                }
            }

            error = RAS.RasSetEntryProperties(null, entryName, ref rasEntry, rasEntry.dwSize, buf, buf.Length);
            if (error != RAS.RASError.SUCCESS)
            {
                bRet = false;

                AddString("RasSetEntryProperties : " + error);
            }
            else
            {
                bRet = true;
            }

            return bRet;
        }

        /// <summary>
        /// Makes sure the entry exists with the current APN, then dials it with the user name and
        /// password from the text boxes. It returns true only when RasDial reports success, which
        /// in asynchronous mode means the dial has started, not that it has connected.
        /// </summary>
        public bool DoRasDial()
        {
            bool bRet = false;
            RAS.RASDIALPARAMS rasDialParm = new RAS.RASDIALPARAMS();

            string szEntryName = tbxEntryName.Text.Trim();
            string szEntryNameAPN = tbxAPN.Text.Trim();

            // For these three types no APN command is written, so the APN text is dropped.
            if (modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG ||
                modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM ||
                modemType == HW_TYPE_MODEM.MODEM_GOBI2K_THROUGHPUT)
                szEntryNameAPN = string.Empty;

            // Success from RasValidateEntryName means the name is valid and not yet used, so a new
            // entry is created. Any other result, such as an existing entry, goes to modifyAPN,
            // whose bool is ignored, so dialing proceeds even if that update fails.
            this.error = RAS.RasValidateEntryName(null, szEntryName);
            if (this.error == RAS.RASError.SUCCESS)
            {
                this.error = CreateRasEntryName(szEntryNameAPN);

                if (this.error != RAS.RASError.SUCCESS)
                {
                    Utils.PlaySound("\\Windows\\Fail.wav");

                    AddString("CreateRasEntryName : " + this.error);

                    return bRet;
                }
            }
            else
            {
                modifyAPN(szEntryName, szEntryNameAPN);
            }

            rasDialParm.dwSize = Marshal.SizeOf(rasDialParm);
            rasDialParm.szEntryName = szEntryName;
            rasDialParm.szUserName = tbxUserName.Text.Trim();
            rasDialParm.szPassword = tbxPassword.Text.Trim();

            // With msgWnd's window as notifier, RasDial returns at once and sends state messages
            // to msgWnd_OnWndMsg. With IntPtr.Zero it returns only after the dial ends. Either way
            // the handle is written into pRasConn.
            this.error = RAS.RasDial(
                        IntPtr.Zero,
                        IntPtr.Zero,
                        ref rasDialParm,
                        0xFFFFFFFF,
                        isSynchronously == true ? IntPtr.Zero : this.msgWnd.Hwnd,
                        ref this.pRasConn);

            AddString("RasDial : " + this.error);

            // On failure the returned handle is hung up and cleared, so a failed dial leaves no
            // open connection behind.
            if (this.error != RAS.RASError.SUCCESS)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");

                RAS.RasHangUp(this.pRasConn);
                this.pRasConn = IntPtr.Zero;
            }
            else
            {
                bRet = true;
            }

            // Only synchronous mode sets the flag here; in asynchronous mode the message handler
            // sets it when Connected arrives.
            if (isSynchronously == true)
                this.isConnected = (this.error == 0) ? true : false;

            return bRet;
        }
        #endregion

        #region Modem Button Event Functions
        /// <summary>
        /// Turns the power, dial and credential controls on or off together. For every type except
        /// the two EVDO types tested below, it also toggles the status buttons and the APN box. So
        /// those two types keep the settings the constructor gave them.
        /// </summary>
        public void EnableControls(bool enable)
        {
            this.btnPowerUp.Enabled = enable;
            this.btnPowerDown.Enabled = enable;
            this.tbxEntryName.Enabled = enable;
            this.tbxUserName.Enabled = enable;
            this.tbxPassword.Enabled = enable;
            this.btnRasDial.Enabled = enable;
            this.btnRasHangUp.Enabled = enable;
            if (modemType == HW_TYPE_MODEM.MODEM_GOBI2K_THROUGHPUT)
            {
                this.btnGetRssi.Enabled = enable;
                this.btnGetNetStatus.Enabled = enable;
                this.btnCardStatus.Enabled = enable;
                this.btnAuthStatus.Enabled = enable;
                this.tbxAPN.Enabled = enable;
            }
            else
            {
                if (!(modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM))
                {
                    this.btnGetRssi.Enabled = enable;
                    this.btnGetNetStatus.Enabled = enable;
                    this.btnCardStatus.Enabled = enable;
                    this.btnAuthStatus.Enabled = enable;
                    this.tbxAPN.Enabled = enable;
                }
            }
        }

        /// <summary>
        /// Turns the controls off and starts the power-up. If PowerUp fails at once, the controls
        /// come back here; otherwise they stay off until modemCallbackProc reports success or
        /// failure.
        /// </summary>
        private void btnPowerUp_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            EnableControls(false);

            this.result = this.modem.PowerUp();
            if (this.result != MODEM_RESULT.SUCCESS)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");

                AddString("PowerUp : " + this.result);
                EnableControls(true);
            };
        }

        /// <summary>
        /// Powers the modem down in order: hangs up any connection, closes the port for types that
        /// open it, then calls PowerDown. As with power-up, the controls stay off until the
        /// callback reports, unless the call fails at once.
        /// </summary>
        private void btnPowerDown_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            if (this.isConnected == true)
            {
                EnableControls(false);

                // The hang-up result is not checked; the handle and flag are cleared regardless so
                // PowerDown can follow.
                RAS.RasHangUp(this.pRasConn);
                this.pRasConn = IntPtr.Zero;
                this.isConnected = false;
            }

            if (!(modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_SAMSUNG
                || modemType == HW_TYPE_MODEM.MODEM_CDMA_EVDO_QUALCOMM))
            {
                if (this.modem.IsOpen() == true)
                {
                    EnableControls(false);

                    this.modem.Close();
                }
            }

            EnableControls(false);

            this.result = this.modem.PowerDown();
            if (this.result != MODEM_RESULT.SUCCESS)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");

                AddString("PowerDown : " + this.result);
                EnableControls(true);
            };
        }

        /// <summary>
        /// Dials only when a modem exists, its power is on and no connection is marked; each
        /// refusal is logged with a fail sound.
        /// </summary>
        private void btnRasDial_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            if (this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Not powered on");
                return;
            }

            if (this.isConnected == true)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Already connectd");

                return;
            }

            EnableControls(false);

            // In asynchronous mode a started dial keeps the controls off until the RAS message
            // handler sees Connected or Disconnected; a dial that failed to start sends no message.
            if (DoRasDial() == false || isSynchronously == true)
                EnableControls(true);
        }

        /// <summary>
        /// Hangs up only when a modem exists, its power is on and a connection is marked.
        /// </summary>
        private void btnRasHangUp_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            if (this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Not powered on");
                return;
            }

            if (this.isConnected == false)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Not connectd");

                return;
            }

            EnableControls(false);

            // The handle and isConnected are cleared only if the hang-up succeeds, so another
            // hang-up can still be tried with the same handle.
            this.error = RAS.RasHangUp(this.pRasConn);

            if (this.error == RAS.RASError.SUCCESS)
            {
                this.pRasConn = IntPtr.Zero;
                this.isConnected = false;
            }

            EnableControls(true);

            AddString("RasHangUp : " + this.error);

        }

        /// <summary>
        /// Reads the signal strength and logs it. The port is opened on first use and stays open
        /// until power-down, sleep or closing. The query runs on the UI thread, with the controls
        /// off while it lasts.
        /// </summary>
        private void btnGetRssi_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            int rssi = 0;

            if (this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Not powered on");
                return;
            }

            if (this.modem.IsOpen() != true)
            {
                EnableControls(false);
                this.modem.Open();
            }

            EnableControls(false);
			result = this.modem.GetRSSI(ref rssi);
            EnableControls(true);
            if (result != MODEM_RESULT.SUCCESS)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");

                AddString("GetRSSI : " + result);
                return;
            }

            AddString("RSSI : " + rssi.ToString());
        }

        /// <summary>
        /// Logs the network registration status by its enum name. It opens the port on first use
        /// like the RSSI query, and the initial CANCELED value is always overwritten before
        /// logging.
        /// </summary>
        private void btnGetNetStatus_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            MODEM_NETWORK_REGISTRATION_STATUS netStatus = MODEM_NETWORK_REGISTRATION_STATUS.CANCELED;

            if (this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Not powered on");
                return;
            }

            if (this.modem.IsOpen() != true)
            {
                EnableControls(false);
                this.modem.Open();
            }

            EnableControls(false);
            netStatus = this.modem.GetNetworkRegistrationStatus();
            AddString(netStatus.ToString());
            EnableControls(true);
        }

        /// <summary>
        /// Logs the SIM card holder status by its enum name, opening the port first if needed.
        /// </summary>
        private void btnCardStatus_Click(object sender, System.EventArgs e)
        {
            if (this.modem == null)
            {
                AddString("Modem is null");
                return;
            }

            MODEM_SIM_PIN_AUTH_STATUS pinStatus = MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_UNKNOWN;

            if (this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
            {
                Utils.PlaySound("\\Windows\\Fail.wav");
                AddString("Not powered on");
                return;
            }

            if (this.modem.IsOpen() != true)
            {
                EnableControls(false);
                this.modem.Open();
            }

            EnableControls(false);
            pinStatus = this.modem.SimQueryCardHolderStatus();
            AddString(pinStatus.ToString());
            EnableControls(true);
        }

		/// <summary>
		/// Checks SIM authorization. When a PIN or PUK is required, it asks for it in a Form2
		/// dialog and submits it. Specific failure results are logged, and then the status is
		/// queried again to log "Ready" or a failure line. A cancelled dialog submits nothing.
		/// READYWAITING and any status not listed log nothing. The dialog is disposed whether or
		/// not it was confirmed.
		/// </summary>
		private void btnAuthStatus_Click(object sender, System.EventArgs e)
		{
			if (this.modem == null)
			{
				AddString("Modem is null");
				return;
			}

			MODEM_SIM_PIN_AUTH_STATUS pinStatus = MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_UNKNOWN;
            Form2 d;
            string code, newCode;
            code = string.Empty;
            newCode= string.Empty;

            if (this.modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");
				AddString("Not powered on");
				return;
			}

			if (this.modem.IsOpen() != true)
			{
				EnableControls(false);
				this.modem.Open();
			}

			EnableControls(false);
			pinStatus = this.modem.SimQueryAuthStatus();

			switch (pinStatus)
			{
				case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY:
					AddString("Ready");
					break;
				case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PINREQUIRED:
					AddString("PIN");
					// The string passed to Form2 selects which codes the dialog asks for; the PIN
					// case reads only Code.
					d = new Form2("SIM_PIN");
					if (d.ShowDialog() == DialogResult.OK)
					{
						code = d.Code;
                        pinStatus = this.modem.SimEnterPin(code);
						switch (pinStatus)
						{
							case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTPASSWORD:
								AddString("Incorrect password");
								break;
							case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTVALUE:
								AddString("Incorrect input value");
								break;
						}
						if (this.modem.SimQueryAuthStatus() == MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY)
							AddString("Ready");
						else
							AddString("SimEnterPin failed");
					}
					d.Dispose();
					break;
				case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PUKREQUIRED:
					AddString("PUK");
					// The PUK case reads both Code and NewCode from the dialog and passes them
					// together.
					d = new Form2("SIM_PUK");
					if (d.ShowDialog() == DialogResult.OK)
					{
						code = d.Code;
						newCode = d.NewCode;
                        pinStatus = this.modem.SimEnterPuk(code, newCode);
						switch (pinStatus)
						{
							case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTPASSWORD:
								AddString("Incorrect password");
								break;
							case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTVALUE:
								AddString("Incorrect input value");
								break;
						}
						if (this.modem.SimQueryAuthStatus() == MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY)
							AddString("Ready");
						else
							AddString("SimEnterPuk failed");
					}
					d.Dispose();
					break;
				case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_SIMNOTINSERTED:
					AddString("SIM not inserted");
					break;
				case MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READYWAITING:
					break;
			}

			// Controls come back on after every branch, including a cancelled dialog.
			EnableControls(true);
		}
        #endregion

        /// <summary>
        /// Disposes the designer container, then the base form; the modem and RAS resources are
        /// released in Form1_Closing instead.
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
        /// Designer layout: the panel fills the form, with the log list docked at its top. The menu
        /// set here is removed by the constructor on WinCE, and the Closing handler that releases
        /// resources is hooked here.
        /// </summary>
        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.panel1 = new System.Windows.Forms.Panel();
            this.tbxEntryName = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.tbxAPN = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.btnAuthStatus = new System.Windows.Forms.Button();
            this.btnCardStatus = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.tbxPassword = new System.Windows.Forms.TextBox();
            this.tbxUserName = new System.Windows.Forms.TextBox();
            this.btnGetNetStatus = new System.Windows.Forms.Button();
            this.btnGetRssi = new System.Windows.Forms.Button();
            this.btnRasHangUp = new System.Windows.Forms.Button();
            this.btnRasDial = new System.Windows.Forms.Button();
            this.btnPowerDown = new System.Windows.Forms.Button();
            this.btnPowerUp = new System.Windows.Forms.Button();
            this.lbxLog = new System.Windows.Forms.ListBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.tbxEntryName);
            this.panel1.Controls.Add(this.label4);
            this.panel1.Controls.Add(this.tbxAPN);
            this.panel1.Controls.Add(this.label3);
            this.panel1.Controls.Add(this.btnAuthStatus);
            this.panel1.Controls.Add(this.btnCardStatus);
            this.panel1.Controls.Add(this.label2);
            this.panel1.Controls.Add(this.label1);
            this.panel1.Controls.Add(this.tbxPassword);
            this.panel1.Controls.Add(this.tbxUserName);
            this.panel1.Controls.Add(this.btnGetNetStatus);
            this.panel1.Controls.Add(this.btnGetRssi);
            this.panel1.Controls.Add(this.btnRasHangUp);
            this.panel1.Controls.Add(this.btnRasDial);
            this.panel1.Controls.Add(this.btnPowerDown);
            this.panel1.Controls.Add(this.btnPowerUp);
            this.panel1.Controls.Add(this.lbxLog);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);
            // 
            // tbxEntryName
            // 
            this.tbxEntryName.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxEntryName.Location = new System.Drawing.Point(4, 182);
            this.tbxEntryName.Name = "tbxEntryName";
            this.tbxEntryName.Size = new System.Drawing.Size(112, 19);
            this.tbxEntryName.TabIndex = 19;
            // 
            // label4
            // 
            this.label4.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.label4.Location = new System.Drawing.Point(20, 167);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(88, 13);
            this.label4.Text = "RAS Entry Name";
            // 
            // tbxAPN
            // 
            this.tbxAPN.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxAPN.Location = new System.Drawing.Point(120, 182);
            this.tbxAPN.Name = "tbxAPN";
            this.tbxAPN.Size = new System.Drawing.Size(112, 19);
            this.tbxAPN.TabIndex = 16;
            // 
            // label3
            // 
            this.label3.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.label3.Location = new System.Drawing.Point(163, 167);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(25, 13);
            this.label3.Text = "APN";
            // 
            // btnAuthStatus
            // 
            this.btnAuthStatus.Location = new System.Drawing.Point(120, 137);
            this.btnAuthStatus.Name = "btnAuthStatus";
            this.btnAuthStatus.Size = new System.Drawing.Size(112, 25);
            this.btnAuthStatus.TabIndex = 13;
            this.btnAuthStatus.Text = "Auth Status";
            this.btnAuthStatus.Click += new System.EventHandler(this.btnAuthStatus_Click);
            // 
            // btnCardStatus
            // 
            this.btnCardStatus.Location = new System.Drawing.Point(4, 136);
            this.btnCardStatus.Name = "btnCardStatus";
            this.btnCardStatus.Size = new System.Drawing.Size(112, 25);
            this.btnCardStatus.TabIndex = 12;
            this.btnCardStatus.Text = "SIM Card Status";
            this.btnCardStatus.Click += new System.EventHandler(this.btnCardStatus_Click);
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.label2.Location = new System.Drawing.Point(148, 204);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(67, 13);
            this.label2.Text = "Password";
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.label1.Location = new System.Drawing.Point(34, 203);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(67, 14);
            this.label1.Text = "UserName";
            // 
            // tbxPassword
            // 
            this.tbxPassword.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxPassword.Location = new System.Drawing.Point(120, 218);
            this.tbxPassword.Name = "tbxPassword";
            this.tbxPassword.Size = new System.Drawing.Size(112, 19);
            this.tbxPassword.TabIndex = 8;
            // 
            // tbxUserName
            // 
            this.tbxUserName.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.tbxUserName.Location = new System.Drawing.Point(4, 218);
            this.tbxUserName.Name = "tbxUserName";
            this.tbxUserName.Size = new System.Drawing.Size(112, 19);
            this.tbxUserName.TabIndex = 7;
            // 
            // btnGetNetStatus
            // 
            this.btnGetNetStatus.Location = new System.Drawing.Point(120, 110);
            this.btnGetNetStatus.Name = "btnGetNetStatus";
            this.btnGetNetStatus.Size = new System.Drawing.Size(112, 25);
            this.btnGetNetStatus.TabIndex = 6;
            this.btnGetNetStatus.Text = "Network Status";
            this.btnGetNetStatus.Click += new System.EventHandler(this.btnGetNetStatus_Click);
            // 
            // btnGetRssi
            // 
            this.btnGetRssi.Location = new System.Drawing.Point(4, 109);
            this.btnGetRssi.Name = "btnGetRssi";
            this.btnGetRssi.Size = new System.Drawing.Size(112, 25);
            this.btnGetRssi.TabIndex = 5;
            this.btnGetRssi.Text = "RSSI";
            this.btnGetRssi.Click += new System.EventHandler(this.btnGetRssi_Click);
            // 
            // btnRasHangUp
            // 
            this.btnRasHangUp.Location = new System.Drawing.Point(120, 242);
            this.btnRasHangUp.Name = "btnRasHangUp";
            this.btnRasHangUp.Size = new System.Drawing.Size(112, 25);
            this.btnRasHangUp.TabIndex = 4;
            this.btnRasHangUp.Text = "RAS HangUp";
            this.btnRasHangUp.Click += new System.EventHandler(this.btnRasHangUp_Click);
            // 
            // btnRasDial
            // 
            this.btnRasDial.Location = new System.Drawing.Point(4, 242);
            this.btnRasDial.Name = "btnRasDial";
            this.btnRasDial.Size = new System.Drawing.Size(112, 25);
            this.btnRasDial.TabIndex = 3;
            this.btnRasDial.Text = "RAS Dial";
            this.btnRasDial.Click += new System.EventHandler(this.btnRasDial_Click);
            // 
            // btnPowerDown
            // 
            this.btnPowerDown.Location = new System.Drawing.Point(120, 82);
            this.btnPowerDown.Name = "btnPowerDown";
            this.btnPowerDown.Size = new System.Drawing.Size(112, 25);
            this.btnPowerDown.TabIndex = 2;
            this.btnPowerDown.Text = "Power Down";
            this.btnPowerDown.Click += new System.EventHandler(this.btnPowerDown_Click);
            // 
            // btnPowerUp
            // 
            this.btnPowerUp.Location = new System.Drawing.Point(4, 82);
            this.btnPowerUp.Name = "btnPowerUp";
            this.btnPowerUp.Size = new System.Drawing.Size(112, 25);
            this.btnPowerUp.TabIndex = 1;
            this.btnPowerUp.Text = "Power Up";
            this.btnPowerUp.Click += new System.EventHandler(this.btnPowerUp_Click);
            // 
            // lbxLog
            // 
            this.lbxLog.Dock = System.Windows.Forms.DockStyle.Top;
            this.lbxLog.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.lbxLog.Location = new System.Drawing.Point(0, 0);
            this.lbxLog.Name = "lbxLog";
            this.lbxLog.Size = new System.Drawing.Size(238, 80);
            this.lbxLog.TabIndex = 0;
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
    }
}
