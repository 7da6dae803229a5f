/*
 * Runs the main window of a modem controller. It creates a DeviceManager, subscribes to its modem,
 * network, RAS and SIM authentication events, and shows the results in two status lists, an auth
 * text box and a tray icon. Button handlers disable the controls and call PowerUp, PowerDown,
 * DialUp or HangUp; the controls come back at once on failure, or later when the matching event
 * arrives. Handlers that may run off the UI thread re-post themselves through BeginInvoke with the
 * private delegates at the end of the class. ConnectingIconThreadProc, handed to DialUp as a
 * WaitCallback, animates the tray icon while dialing and polls rasConnState, which the RAS event
 * handler writes, to know when to stop.
 */
using modemControl.Properties;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

namespace modemControl
{
	public class fmMain : Form
	{
		/// <summary>
		/// Dial timeout in milliseconds, checked in ConnectingIconThreadProc against the ticks
		/// elapsed since it started. At 250 ms per loop pass, that is about 60 animation frames
		/// before HangUp.
		/// </summary>
		private const int RAS_TIME_OUT = 15000;

		public const string XML_FILE_DEST = "ApnList.xml";

		public const string XML_FILE_SOURCE = "OperatorParameters.xml";

		public const string WindowsName = "ModemControl";

		/// <summary>
		/// Tray icon. It is created at the end of init, and removed and set to null when the user
		/// confirms exit.
		/// </summary>
		private NotifyIcon notifyIcon;

		/// <summary>
		/// Null before init and after exit is confirmed in Form1_Closing; the button handlers check
		/// for null.
		/// </summary>
		private DeviceManager devManager;

		private Thread m_ConnectingIconThread;

		private bool m_isExitIconThread;

		/// <summary>
		/// Icon currently shown in the tray. It stays null until init picks the LTE or non-LTE off
		/// icon, so DisplayNetworkStatusIcon does nothing if init failed before that point.
		/// </summary>
		private Icon m_iconStatus;

		private readonly object m_iconLock = new object();

		/// <summary>
		/// Last RAS state from devManager_RasStatusChangedEvent. btnConnect_Click and
		/// ConnectingIconThreadProc reset it to Unknown before a dial, and the animation loop stops
		/// once it becomes Connected or Disconnected.
		/// </summary>
		private _Native.RAS.RasConnState rasConnState = _Native.RAS.RasConnState.RASCS_Unknown;

		private IContainer components;

		private Button btnHide;

		private Label label1;

		private ListBox lbxModemStatus;

		private Label label2;

		private ListBox lbxRasStatus;

		private Label label3;

		private TextBox tbxAuthStatus;

		private Button btnPwrUp;

		private Button btnPwrDown;

		private Button btnConnect;

		private Button btnDisconnect;

		private Button btnSetting;

		private Button btnIdentification;

		/// <summary>
		/// InitializeComponent must run first because init reads and disables controls it creates;
		/// the Text set here then replaces the designer's "Form1".
		/// </summary>
		public fmMain()
		{
			this.InitializeComponent();
			base.Text = "ModemControl";
			this.lbxRasStatus.Focus();
			this.init();
		}

		/// <summary>
		/// While the device manager is busy, the close is refused outright. Otherwise fmExit
		/// decides: OK lets the form close after the tray icon is removed and the device manager
		/// disposed, Retry hides the window instead, and any other result cancels the close.
		/// </summary>
		private void Form1_Closing(object sender, CancelEventArgs e)
		{
			if (this.devManager.isBusy)
			{
				e.Cancel = true;
				return;
			}
			fmExit exitForm = new fmExit();
			exitForm.Location = new Point(7, 110);
			_Native.Utils.PlaySound("Windows\\question.wav");
			DialogResult dialogResult = exitForm.ShowDialog();
			if (dialogResult == DialogResult.OK)
			{
				if (this.notifyIcon != null)
				{
					this.notifyIcon.Remove();
					this.notifyIcon = null;
				}
				// e.Cancel stays false on this path, so the form closes whether or not a device
				// manager was left to dispose.
				if (this.devManager != null)
				{
					this.devManager.Dispose();
					this.devManager = null;
					return;
				}
			}
			else
			{
				if (dialogResult == DialogResult.Retry)
				{
					e.Cancel = true;
					// Hiding leaves the tray icon as the way back (a double click shows the form),
					// so the icon is refreshed to match the current registration and connection
					// state.
					base.Hide();
					this.DisplayNetworkStatusIcon(this.devManager.NetworkStatus, this.devManager.Connected);
					return;
				}
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Only DeviceManagerException is caught here. In that case a message is shown, the
		/// application exits and the tray icon is never created, leaving m_iconStatus null.
		/// Exceptions from the file copy propagate to the constructor's caller.
		/// </summary>
		private void init()
		{
			try
			{
				this.devManager = new DeviceManager();
				this.devManager.ModemStatusChangedEvent += new DeviceManager.ModemStatusChangedEventHandler(this.devManager_ModemStatusChangedEvent);
				this.devManager.NetworkStatusChangedEvent += new DeviceManager.NetworkStatusChangedEventHandler(this.devManager_NetworkStatusChangedEvent);
				this.devManager.RasStatusChangedEvent += new DeviceManager.RasStatusChangedEventHandler(this.devManager_RasStatusChangedEvent);
				this.devManager.ModemAuthStatusChangedEvent += new DeviceManager.ModemAuthStatusChangedEventHandler(this.devManager_ModemAuthStatusChangedEvent);
				// Without APN settings the Settings button starts off, and EnableControl keeps it
				// off later too.
				if (!this.devManager.ApnRequired)
				{
					this.btnSetting.Enabled = false;
				}
				// When network registration is tracked, Connect and Disconnect start disabled
				// until devManager_NetworkStatusChangedEvent reports HOME or ROAMING.
				if (this.devManager.NetworkStatusThreadRequired)
				{
					this.EnableRasButtons(false);
				}
				string sourcePath = "\\Windows\\OperatorParameters.xml";
				string destPath = Program.FullAppPath() + "\\ApnList.xml";
				// The operator list is copied to the application folder only when ApnList.xml is
				// absent; an existing copy is kept. Setting Normal clears attributes carried over
				// from the source, such as read-only, which leaves the copy writable.
				if (!System.IO.File.Exists(destPath))
				{
					System.IO.File.Copy(sourcePath, destPath);
					System.IO.FileInfo fileInfo = new System.IO.FileInfo(destPath);
					fileInfo.Attributes = System.IO.FileAttributes.Normal;
				}
			}
			catch (DeviceManagerException ex)
			{
				MessageBox.Show(ex.Message);
				Application.Exit();
				return;
			}
			// The starting icon is always an off icon; DisplayNetworkStatusIcon replaces it as
			// status events arrive.
			if (this.devManager.isLTE)
			{
				this.m_iconStatus = Resources.lte_ico_off_2;
			}
			else
			{
				this.m_iconStatus = Resources.disconnect;
			}
			this.notifyIcon = new NotifyIcon();
			this.notifyIcon.OnDblClick += new NotifyIcon.DblClick(this.notifyIcon_OnDblClick);
			this.notifyIcon.Add(this.m_iconStatus.Handle);
		}

		public void showAuthDialog(string PIN)
		{
		}

		public void showAuthDialog(string PUK, string PIN)
		{
		}

		/// <summary>
		/// Off the UI thread, this method queues itself with BeginInvoke and returns at once, so
		/// the buttons change later on the UI thread.
		/// </summary>
		private void EnableRasButtons(bool enabled)
		{
			if (base.InvokeRequired)
			{
				fmMain.EnableRasButtonsHandler method = new fmMain.EnableRasButtonsHandler(this.EnableRasButtons);
				base.BeginInvoke(method, new object[]
				{
					enabled
				});
				return;
			}
			this.btnConnect.Enabled = enabled;
			this.btnDisconnect.Enabled = enabled;
		}

		/// <summary>
		/// Enables or disables the power, identification, RAS and Settings buttons together, and
		/// re-posts itself when called off the UI thread. isDialing true leaves Disconnect as it
		/// is, so it stays usable as the Cancel button during a dial. Example: EnableControl(false,
		/// true) while registered HOME disables everything but Disconnect. When registration is
		/// tracked and the status is neither HOME nor ROAMING, Connect and Disconnect are disabled
		/// whatever enabled says.
		/// </summary>
		public void EnableControl(bool enabled, bool isDialing)
		{
			if (base.InvokeRequired)
			{
				fmMain.EnableControlHandler method = new fmMain.EnableControlHandler(this.EnableControl);
				base.BeginInvoke(method, new object[]
				{
					enabled,
					isDialing
				});
				return;
			}
			this.btnPwrUp.Enabled = enabled;
			this.btnPwrDown.Enabled = enabled;
			this.btnIdentification.Enabled = enabled;
			if (this.devManager.NetworkStatusThreadRequired)
			{
				if (this.devManager.NetworkStatus == NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_HOME || this.devManager.NetworkStatus == NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_ROAMING)
				{
					this.btnConnect.Enabled = enabled;
					if (!isDialing)
					{
						this.btnDisconnect.Enabled = enabled;
					}
				}
				else
				{
					this.btnConnect.Enabled = false;
					this.btnDisconnect.Enabled = false;
				}
			}
			else
			{
				this.btnConnect.Enabled = enabled;
				if (!isDialing)
				{
					this.btnDisconnect.Enabled = enabled;
				}
			}
			if (!this.devManager.ApnRequired)
			{
				this.btnSetting.Enabled = false;
			}
			else
			{
				this.btnSetting.Enabled = enabled;
			}
			// The cursor follows enabled, so every disable call also shows the wait cursor.
			Cursor.Current = (enabled ? Cursors.Default : Cursors.WaitCursor);
		}

		/// <summary>
		/// Returns false when no code was entered: the dialog was cancelled or the status asks for
		/// none.
		/// </summary>
		private bool DisplayAuthWindow(NModemApi.MODEM_SIM_PIN_AUTH_STATUS AuthStatus)
		{
			fmAuth authForm = null;
			NModemApi.MODEM_SIM_PIN_AUTH_STATUS result = NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_NO_ERROR;
			string code = string.Empty;
			string newCode = string.Empty;
			string message = string.Empty;
			if (AuthStatus != NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PIN)
			{
				if (AuthStatus == NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PUK)
				{
					this.tbxAuthStatus.Text = "PUK";
					authForm = new fmAuth(AuthStatus);
					authForm.Location = new Point(30, 75);
					if (authForm.ShowDialog() == DialogResult.OK)
					{
						code = authForm.Code;
						newCode = authForm.NewCode;
						result = this.devManager.EnterPUK(code, newCode);
						// Any entered code, right or wrong, returns true. btnConnect_Click then
						// dials again, and a PIN or PUK result from that dial shows the dialog
						// again.
						switch (result)
						{
						case NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_NOT_READY:
							message = "Incorrect input value";
							this.tbxAuthStatus.Text = message;
							MessageBox.Show(message);
							return true;
						case NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_AUTHENTICATION_FAILURE:
							message = "Incorrect password";
							this.tbxAuthStatus.Text = message;
							MessageBox.Show(message);
							return true;
						default:
							// Blocks the calling thread, which is the UI thread in both callers,
							// polling every 250 ms with no time limit until AuthStatus leaves
							// AUTHROZING.
							while (this.devManager.AuthStatus == NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_AUTHROZING)
							{
								Thread.Sleep(250);
							}
							if (this.devManager.AuthStatus == NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_READY)
							{
								message = "Ready";
							}
							else
							{
								message = "EnterPUK Failed";
							}
							this.tbxAuthStatus.Text = message;
							return true;
						}
					}
				}
			}
			else
			{
				this.tbxAuthStatus.Text = "PIN";
				authForm = new fmAuth(AuthStatus);
				authForm.Location = new Point(30, 75);
				if (authForm.ShowDialog() == DialogResult.OK)
				{
					code = authForm.Code;
					result = this.devManager.EnterPIN(code);
					// The two rejection results only show a message here and then fall through to
					// the wait below, so the text box ends with Ready or EnterPIN Failed.
					switch (result)
					{
					case NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_NOT_READY:
						message = "Incorrect input value";
						this.tbxAuthStatus.Text = message;
						MessageBox.Show(message);
						break;
					case NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_AUTHENTICATION_FAILURE:
						message = "Incorrect password";
						this.tbxAuthStatus.Text = message;
						MessageBox.Show(message);
						break;
					}
					while ((result = this.devManager.AuthStatus) == NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_AUTHROZING)
					{
						Thread.Sleep(250);
					}
					if (result == NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_READY)
					{
						message = "Ready";
					}
					else
					{
						message = "EnterPIN Failed";
					}
					this.tbxAuthStatus.Text = message;
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Runs on the UI thread, re-posting itself if needed, because it may open modal dialogs.
		/// PIN and PUK open the auth dialog, READY and a missing SIM update the text box, and other
		/// states change nothing visible. WakeupProcessDone is called once per event, on the UI
		/// pass and only after any dialog has closed.
		/// </summary>
		public void ModemAuthStatusChangeEvent(NModemApi.MODEM_SIM_PIN_AUTH_STATUS AuthStatus)
		{
			if (base.InvokeRequired)
			{
				fmMain.ModemAuthStatusChangeEventHandler method = new fmMain.ModemAuthStatusChangeEventHandler(this.ModemAuthStatusChangeEvent);
				base.BeginInvoke(method, new object[]
				{
					AuthStatus
				});
				return;
			}
			if (AuthStatus != NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PIN)
			{
				if (AuthStatus != NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PUK)
				{
					if (AuthStatus != NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_READY)
					{
						if (AuthStatus == NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_NOT_INSERT_SIM)
						{
							this.tbxAuthStatus.Text = "SIM not inserted!";
							_Native.Utils.PlaySound("\\Windows\\exclam.wav");
							MessageBox.Show(this.tbxAuthStatus.Text);
						}
					}
					else
					{
						this.tbxAuthStatus.Text = "Ready";
					}
				}
				else
				{
					this.DisplayAuthWindow(AuthStatus);
				}
			}
			else
			{
				this.DisplayAuthWindow(AuthStatus);
			}
			this.devManager.WakeupProcessDone();
		}

		private void devManager_ModemAuthStatusChangedEvent(NModemApi.MODEM_SIM_PIN_AUTH_STATUS AuthStatus)
		{
			this.ModemAuthStatusChangeEvent(AuthStatus);
		}

		/// <summary>
		/// Appends a line and selects it, which keeps the newest entry in view. The lock is taken
		/// only after the call is on the UI thread.
		/// </summary>
		public void AddModemStatusString(string status)
		{
			if (base.InvokeRequired)
			{
				fmMain.AddStatusStringEventHandler method = new fmMain.AddStatusStringEventHandler(this.AddModemStatusString);
				base.BeginInvoke(method, new object[]
				{
					status
				});
				return;
			}
			lock (this.lbxModemStatus)
			{
				this.lbxModemStatus.Items.Add(status);
				this.lbxModemStatus.SelectedIndex = this.lbxModemStatus.Items.Count - 1;
				this.lbxModemStatus.Refresh();
			}
		}

		/// <summary>
		/// Works like AddModemStatusString for the RAS list. It is the only step of
		/// devManager_RasStatusChangedEvent that re-posts to the UI thread.
		/// </summary>
		public void AddRasStatusString(string status)
		{
			if (base.InvokeRequired)
			{
				fmMain.AddStatusStringEventHandler method = new fmMain.AddStatusStringEventHandler(this.AddRasStatusString);
				base.BeginInvoke(method, new object[]
				{
					status
				});
				return;
			}
			lock (this.lbxRasStatus)
			{
				this.lbxRasStatus.Items.Add(status);
				this.lbxRasStatus.SelectedIndex = this.lbxRasStatus.Items.Count - 1;
				this.lbxRasStatus.Refresh();
			}
		}

		/// <summary>
		/// Sets the exit flag, then Join blocks the caller until the thread ends. Does nothing when
		/// no thread is stored.
		/// </summary>
		public void DestroyConnectingIconThread()
		{
			if (this.m_ConnectingIconThread != null)
			{
				this.m_isExitIconThread = true;
				this.m_ConnectingIconThread.Join();
				this.m_ConnectingIconThread = null;
			}
		}

		/// <summary>
		/// Chooses the tray icon from the connection state first, then from LTE, then from the
		/// registration status. Example: not connected, non-LTE and ROAMING gives _3g_ico_off;
		/// connected, non-LTE and SEARCHING gives the disconnect icon.
		/// </summary>
		public void DisplayNetworkStatusIcon(NModemApi.MODEM_NETWORK_REGISTRATION_STATUS networkStatus, bool rasConnected)
		{
			if (this.m_iconStatus == null)
			{
				return;
			}
			// The lock is taken on an object of its own, since the icon field is reassigned inside
			// it; callers from the network status thread and the UI thread take turns.
			lock (this.m_iconLock)
			{
				if (rasConnected)
				{
					if (this.devManager.isLTE)
					{
						this.m_iconStatus = Resources.lte_ico_on;
					}
					else
					{
						switch (networkStatus)
						{
						case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_HOME:
							this.m_iconStatus = Resources._2g_ico_on;
							break;
						case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_ROAMING:
							this.m_iconStatus = Resources._3g_ico_on;
							break;
						default:
							this.m_iconStatus = Resources.disconnect;
							break;
						}
					}
				}
				else if (this.devManager.isLTE)
				{
					this.m_iconStatus = Resources.lte_ico_off_2;
				}
				else
				{
					switch (networkStatus)
					{
					case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_HOME:
						this.m_iconStatus = Resources._2g_ico_off;
						break;
					case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_ROAMING:
						this.m_iconStatus = Resources._3g_ico_off;
						break;
					default:
						this.m_iconStatus = Resources.disconnect;
						break;
					}
				}
				this.notifyIcon.Modify(this.m_iconStatus.Handle);
			}
		}

		/// <summary>
		/// Logs power notifications. The done and failed results re-enable the controls that
		/// btnPwrUp_Click or btnPwrDown_Click disabled. POWER_UP_INIT only sets the wait cursor and
		/// keeps them disabled; any other notification is ignored.
		/// </summary>
		private void devManager_ModemStatusChangedEvent(NModemApi.MODEM_SYS_NOTI ModemStatus)
		{
			if (base.InvokeRequired)
			{
				fmMain.ModemStatusChangeEventHandler method = new fmMain.ModemStatusChangeEventHandler(this.devManager_ModemStatusChangedEvent);
				base.BeginInvoke(method, new object[]
				{
					ModemStatus
				});
				return;
			}
			switch (ModemStatus)
			{
			case NModemApi.MODEM_SYS_NOTI.MDM_NOTI_POWER_UP_INIT:
				this.AddModemStatusString("PowerUp Initialize...");
				Cursor.Current = Cursors.WaitCursor;
				return;
			case NModemApi.MODEM_SYS_NOTI.MDM_NOTI_POWER_UP_DONE:
				this.AddModemStatusString("PowerUp Succeeded");
				this.EnableControl(true, false);
				Cursor.Current = Cursors.Default;
				return;
			case NModemApi.MODEM_SYS_NOTI.MDM_NOTI_POWER_UP_FAILED:
				this.AddModemStatusString("PowerUp Failed");
				this.EnableControl(true, false);
				Cursor.Current = Cursors.Default;
				return;
			case NModemApi.MODEM_SYS_NOTI.MDM_NOTI_POWER_DOWN_DONE:
				this.AddModemStatusString("PowerDown Succeeded");
				this.EnableControl(true, false);
				Cursor.Current = Cursors.Default;
				return;
			case NModemApi.MODEM_SYS_NOTI.MDM_NOTI_POWER_DOWN_FAILED:
				Cursor.Current = Cursors.Default;
				this.EnableControl(true, false);
				this.AddModemStatusString("PowerDown Failed");
				return;
			case NModemApi.MODEM_SYS_NOTI.MDM_NOTI_OPEN_PORT_FAILED:
				Cursor.Current = Cursors.Default;
				this.EnableControl(true, false);
				this.AddModemStatusString("Port Open Failed");
				return;
			default:
				return;
			}
		}

		/// <summary>
		/// Every RAS state is logged, but only Connected and Disconnected end a dial: the animation
		/// is stopped, the tray icon set, the Disconnect text restored from Cancel and the controls
		/// re-enabled. rasConnState is written last; ConnectingIconThreadProc polls it to end its
		/// loop.
		/// </summary>
		private void devManager_RasStatusChangedEvent(_Native.RAS.RasConnState RasStatus)
		{
			this.AddRasStatusString(RasStatus.ToString());
			if (RasStatus == _Native.RAS.RasConnState.RASCS_Connected)
			{
				this.DestroyConnectingIconThread();
				this.DisplayNetworkStatusIcon(this.devManager.NetworkStatus, true);
				_Native.Utils.PlaySound("Windows\\infbeg.wav");
				this.btnDisconnect.Text = "Disconnect";
				this.EnableControl(true, false);
				Cursor.Current = Cursors.Default;
			}
			else if (RasStatus == _Native.RAS.RasConnState.RASCS_Disconnected)
			{
				this.DestroyConnectingIconThread();
				this.DisplayNetworkStatusIcon(this.devManager.NetworkStatus, false);
				_Native.Utils.PlaySound("Windows\\infend.wav");
				this.btnDisconnect.Text = "Disconnect";
				this.EnableControl(true, false);
				Cursor.Current = Cursors.Default;
			}
			this.rasConnState = RasStatus;
		}

		/// <summary>
		/// The tray icon is refreshed for every status. The log line and RAS button update are
		/// skipped only when no SIM is inserted and the modem is not powered on. Example: no SIM
		/// with power on still logs and updates the buttons.
		/// </summary>
		private void devManager_NetworkStatusChangedEvent(NModemApi.MODEM_NETWORK_REGISTRATION_STATUS NetworkStatus)
		{
			this.DisplayNetworkStatusIcon(NetworkStatus, this.devManager.Connected);
			if (!this.devManager.isSimInserted && this.devManager.PowerStatus != NModemApi.MODEM_POWER_STATUS.MODEM_POWER_STATUS_ON)
			{
				return;
			}
			switch (NetworkStatus)
			{
			case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_NONE:
				this.AddModemStatusString("Registering with Network...");
				this.EnableRasButtons(false);
				return;
			case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_SEARCHING:
				this.AddModemStatusString("Registering with Network...");
				this.EnableRasButtons(false);
				return;
			case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_DENIED:
				this.AddModemStatusString("Registration denied.");
				this.EnableRasButtons(false);
				return;
			case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_HOME:
				this.AddModemStatusString("Registered, 2G Network");
				this.EnableRasButtons(true);
				return;
			case NModemApi.MODEM_NETWORK_REGISTRATION_STATUS.REGIST_ROAMING:
				this.AddModemStatusString("Registered, 3G Network");
				this.EnableRasButtons(true);
				return;
			default:
				return;
			}
		}

		/// <summary>
		/// Runs the tray animation while dialing. It shows arrow_ani01 to arrow_ani03 in turn, one
		/// frame per 250 ms, so a full cycle takes 750 ms. EnableControl marshals these calls to
		/// the UI thread, and the closing call with isDialing true keeps Disconnect as it was.
		/// </summary>
		public void ConnectingIconThreadProc(object obj)
		{
			int frame = 0;
			int startTick = Environment.TickCount;
			this.EnableControl(false, true);
			this.rasConnState = _Native.RAS.RasConnState.RASCS_Unknown;
			// The loop ends when a RAS event reports Connected or Disconnected, or when the device
			// manager already reports a connection or no longer a dial in progress (a dial that
			// ended before this worker started). rasConnState is reset to Unknown first, so a
			// state left from an earlier dial does not end the animation at once.
			while (this.rasConnState != _Native.RAS.RasConnState.RASCS_Connected && this.rasConnState != _Native.RAS.RasConnState.RASCS_Disconnected && !this.devManager.Connected && this.devManager.isBusy)
			{
				switch (frame)
				{
				case 0:
					this.notifyIcon.Modify(Resources.arrow_ani01.Handle);
					break;
				case 1:
					this.notifyIcon.Modify(Resources.arrow_ani02.Handle);
					break;
				case 2:
					this.notifyIcon.Modify(Resources.arrow_ani03.Handle);
					break;
				}
				// Subtracting two TickCount readings stays correct across the counter's wrap to
				// negative, because int arithmetic is unchecked by default.
				int elapsed = Environment.TickCount - startTick;
				// Dialing gives up after RAS_TIME_OUT ms of elapsed ticks. HangUp is called from this
				// worker thread, not the UI thread.
				if (elapsed > fmMain.RAS_TIME_OUT)
				{
					this.devManager.HangUp();
					break;
				}
				Thread.Sleep(250);
				frame++;
				if (frame == 3)
				{
					frame = 0;
				}
			}
			this.EnableControl(true, true);
		}

		private void notifyIcon_OnDblClick()
		{
			base.Show();
		}

		/// <summary>
		/// Controls stay disabled when PowerUp accepts the request, and
		/// devManager_ModemStatusChangedEvent re-enables them on POWER_UP_DONE or POWER_UP_FAILED.
		/// A false return re-enables them at once.
		/// </summary>
		private void btnPwrUp_Click(object sender, EventArgs e)
		{
			if (this.devManager == null)
			{
				return;
			}
			this.EnableControl(false, false);
			if (!this.devManager.PowerUp())
			{
				this.EnableControl(true, false);
			}
		}

		/// <summary>
		/// Follows the same pattern as btnPwrUp_Click, using the power-down notifications.
		/// </summary>
		private void btnPwrDown_Click(object sender, EventArgs e)
		{
			if (this.devManager == null)
			{
				return;
			}
			this.EnableControl(false, false);
			if (!this.devManager.PowerDown())
			{
				this.EnableControl(true, false);
			}
		}

		/// <summary>
		/// Does nothing when already connected. Otherwise it disables everything but Disconnect,
		/// then dials with the tray animation as the callback.
		/// </summary>
		private void btnConnect_Click(object sender, EventArgs e)
		{
			if (this.devManager == null)
			{
				return;
			}
			if (this.devManager.Connected)
			{
				return;
			}
			this.rasConnState = _Native.RAS.RasConnState.RASCS_Unknown;
			this.EnableControl(false, true);
			DIAL_RESULT dialResult;
			// A SIM PIN or PUK result shows the auth dialog and then dials again. Success, missing
			// dial settings, a missing SIM, a cancelled dialog or any other result leaves the loop.
			while (true)
			{
				dialResult = this.devManager.DialUp(new WaitCallback(this.ConnectingIconThreadProc));
				if (dialResult == DIAL_RESULT.SUCCEEDED)
				{
					if (this.m_ConnectingIconThread != null)
					{
						this.m_isExitIconThread = true;
						this.m_ConnectingIconThread.Join();
						this.m_ConnectingIconThread = null;
					}
					// On success the controls stay disabled and Disconnect reads Cancel. The RAS
					// Connected or Disconnected event, or the end of the animation, re-enables
					// them.
					this.btnDisconnect.Text = "Cancel";
					return;
				}
				// Missing dial settings open the operator dialog and do not dial again, so the
				// user presses Connect after saving.
				if (dialResult == DIAL_RESULT.INI_FILE_AND_ENTRY_NAME_NOT_FOUND)
				{
					new fmOperator().ShowDialog();
					this.EnableControl(true, true);
					return;
				}
				if (dialResult == DIAL_RESULT.SIM_NOT_INSERTED)
				{
					this.tbxAuthStatus.Text = "SIM not inserted!";
					this.EnableControl(true, true);
					return;
				}
				if (dialResult == DIAL_RESULT.SIM_PIN)
				{
					if (!this.DisplayAuthWindow(NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PIN))
					{
						break;
					}
				}
				else
				{
					if (dialResult != DIAL_RESULT.SIM_PUK)
					{
						break;
					}
					if (!this.DisplayAuthWindow(NModemApi.MODEM_SIM_PIN_AUTH_STATUS.MODEM_AUTH_STATUS_SIM_PUK))
					{
						break;
					}
				}
			}
			// POWER_OFF also clears the auth text; any other result that left the loop just
			// re-enables the controls.
			if (dialResult == DIAL_RESULT.POWER_OFF)
			{
				this.tbxAuthStatus.Text = "";
				this.EnableControl(true, true);
				return;
			}
			this.EnableControl(true, true);
		}

		/// <summary>
		/// HangUp runs on the UI thread between the disable and enable calls. During a dial this
		/// button reads Cancel and stays enabled, because EnableControl was called with isDialing
		/// true.
		/// </summary>
		private void btnDisconnect_Click(object sender, EventArgs e)
		{
			if (this.devManager == null)
			{
				return;
			}
			this.EnableControl(false, false);
			this.devManager.HangUp();
			this.EnableControl(true, false);
		}

		/// <summary>
		/// Opens the operator dialog; the button is enabled only when the device manager needs an
		/// APN.
		/// </summary>
		private void btnSetting_Click(object sender, EventArgs e)
		{
			new fmOperator().ShowDialog();
		}

		/// <summary>
		/// Hides the window; notifyIcon_OnDblClick shows it again.
		/// </summary>
		private void btnHide_Click(object sender, EventArgs e)
		{
			base.Hide();
			this.DisplayNetworkStatusIcon(this.devManager.NetworkStatus, this.devManager.Connected);
		}

		private void btnIdentification_Click(object sender, EventArgs e)
		{
			fmIdentification identificationForm = new fmIdentification();
			identificationForm.Location = new Point(30, 47);
			identificationForm.ShowDialog();
			// A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
			identificationForm.Dispose();
			identificationForm = null;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout for a 238 by 270 client area. The button Click handlers and the Closing
		/// handler are wired here.
		/// </summary>
		private void InitializeComponent()
		{
			this.btnHide = new Button();
			this.label1 = new Label();
			this.lbxModemStatus = new ListBox();
			this.label2 = new Label();
			this.lbxRasStatus = new ListBox();
			this.label3 = new Label();
			this.tbxAuthStatus = new TextBox();
			this.btnPwrUp = new Button();
			this.btnPwrDown = new Button();
			this.btnConnect = new Button();
			this.btnDisconnect = new Button();
			this.btnSetting = new Button();
			this.btnIdentification = new Button();
			base.SuspendLayout();
			this.btnHide.Location = new Point(118, 250);
			this.btnHide.Name = "btnHide";
			this.btnHide.Size = new Size(113, 20);
			this.btnHide.TabIndex = 0;
			this.btnHide.Text = "Hide this window";
			this.btnHide.Click += new EventHandler(this.btnHide_Click);
			this.label1.Location = new Point(4, 3);
			this.label1.Name = "label1";
			this.label1.Size = new Size(96, 17);
			this.label1.Text = "Modem Status";
			this.lbxModemStatus.Font = new Font("Tahoma", 8f, FontStyle.Regular);
			this.lbxModemStatus.Location = new Point(2, 21);
			this.lbxModemStatus.Name = "lbxModemStatus";
			this.lbxModemStatus.Size = new Size(234, 54);
			this.lbxModemStatus.TabIndex = 2;
			this.label2.Location = new Point(2, 119);
			this.label2.Name = "label2";
			this.label2.Size = new Size(118, 17);
			this.label2.Text = "PIN Authentication";
			this.lbxRasStatus.Font = new Font("Tahoma", 8f, FontStyle.Regular);
			this.lbxRasStatus.Location = new Point(2, 165);
			this.lbxRasStatus.Name = "lbxRasStatus";
			this.lbxRasStatus.Size = new Size(234, 54);
			this.lbxRasStatus.TabIndex = 6;
			this.label3.Location = new Point(4, 145);
			this.label3.Name = "label3";
			this.label3.Size = new Size(71, 17);
			this.label3.Text = "RAS Status";
			this.tbxAuthStatus.Location = new Point(115, 116);
			this.tbxAuthStatus.Name = "tbxAuthStatus";
			this.tbxAuthStatus.ReadOnly = true;
			this.tbxAuthStatus.Size = new Size(118, 23);
			this.tbxAuthStatus.TabIndex = 8;
			this.btnPwrUp.Location = new Point(3, 79);
			this.btnPwrUp.Name = "btnPwrUp";
			this.btnPwrUp.Size = new Size(114, 27);
			this.btnPwrUp.TabIndex = 9;
			this.btnPwrUp.Text = "Power Up";
			this.btnPwrUp.Click += new EventHandler(this.btnPwrUp_Click);
			this.btnPwrDown.Location = new Point(121, 79);
			this.btnPwrDown.Name = "btnPwrDown";
			this.btnPwrDown.Size = new Size(114, 27);
			this.btnPwrDown.TabIndex = 10;
			this.btnPwrDown.Text = "Power Down";
			this.btnPwrDown.Click += new EventHandler(this.btnPwrDown_Click);
			this.btnConnect.Location = new Point(4, 222);
			this.btnConnect.Name = "btnConnect";
			this.btnConnect.Size = new Size(75, 27);
			this.btnConnect.TabIndex = 11;
			this.btnConnect.Text = "Connect";
			this.btnConnect.Click += new EventHandler(this.btnConnect_Click);
			this.btnDisconnect.Location = new Point(80, 222);
			this.btnDisconnect.Name = "btnDisconnect";
			this.btnDisconnect.Size = new Size(75, 27);
			this.btnDisconnect.TabIndex = 12;
			this.btnDisconnect.Text = "Disconnect";
			this.btnDisconnect.Click += new EventHandler(this.btnDisconnect_Click);
			this.btnSetting.Location = new Point(156, 222);
			this.btnSetting.Name = "btnSetting";
			this.btnSetting.Size = new Size(75, 27);
			this.btnSetting.TabIndex = 13;
			this.btnSetting.Text = "Settings";
			this.btnSetting.Click += new EventHandler(this.btnSetting_Click);
			this.btnIdentification.Location = new Point(4, 250);
			this.btnIdentification.Name = "btnIdentification";
			this.btnIdentification.Size = new Size(113, 20);
			this.btnIdentification.TabIndex = 17;
			this.btnIdentification.Text = "Identification";
			this.btnIdentification.Click += new EventHandler(this.btnIdentification_Click);
			this.AutoScaleDimensions = new SizeF(96f, 96f);
			this.AutoScaleMode = AutoScaleMode.Dpi;
			this.AutoScroll = true;
			base.ClientSize = new Size(238, 270);
			base.Controls.Add(this.btnIdentification);
			base.Controls.Add(this.btnSetting);
			base.Controls.Add(this.btnDisconnect);
			base.Controls.Add(this.btnConnect);
			base.Controls.Add(this.btnPwrDown);
			base.Controls.Add(this.btnPwrUp);
			base.Controls.Add(this.tbxAuthStatus);
			base.Controls.Add(this.lbxRasStatus);
			base.Controls.Add(this.label3);
			base.Controls.Add(this.lbxModemStatus);
			base.Controls.Add(this.label1);
			base.Controls.Add(this.btnHide);
			base.Controls.Add(this.label2);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			base.Name = "fmMain";
			this.Text = "Form1";
			base.Closing += new CancelEventHandler(this.Form1_Closing);
			base.ResumeLayout(false);
		}

		/// <summary>
		/// Delegates used with BeginInvoke to re-run a method on the UI thread with the same
		/// arguments.
		/// </summary>
		private delegate void AddStatusStringEventHandler(string status);

		private delegate void EnableControlHandler(bool enabled, bool isDialing);

		private delegate void EnableRasButtonsHandler(bool enabled);

		private delegate void ModemAuthStatusChangeEventHandler(NModemApi.MODEM_SIM_PIN_AUTH_STATUS authStatus);

		private delegate void ModemStatusChangeEventHandler(NModemApi.MODEM_SYS_NOTI mdmStatus);
	}
}
