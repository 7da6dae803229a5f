/*
 * Drives one cellular modem through its power, port, SIM and dial-up stages and reports each
 * change to subscribers through four events. The constructor picks a RAS entry name from the
 * hardware options and registers for modem and sleep/wake callbacks. A port-open notification, or
 * the init check when the modem is already on, runs powerUpProcess on the thread pool: it opens
 * the port, checks the SIM, waits for WakeupProcessDone, then starts the registration-polling
 * thread. DialUp prepares or updates the RAS entry and dials asynchronously, with progress
 * arriving as window messages. Sleep records port and RAS state and tears both down, wake restores
 * them, and isBusy, kept under a lock, tells callers a flow is still running.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

using System.Threading;
using NModemApi;
using NSysSvcApi;
using _Native;
using Microsoft.WindowsCE.Forms;
using Microsoft.Win32;


namespace modemControl
{
	/// <summary>
	/// CDMA/WCDMA modem control
	/// </summary>
	class DeviceManager : IDisposable
	{
        /// <summary>
        /// Snapshot of the port and RAS state, taken at port open and on entering sleep;
        /// wakeUpProcess reads it to decide whether to reopen the port and redial.
        /// </summary>
        internal class LastStatus
        {
            private bool m_bPower;
            private bool m_bOpened;
            private bool m_bConnected;

            public LastStatus()
            {
                m_bPower = false;
                m_bOpened = false;
                m_bConnected = false;
            }
            public bool PowerEnabled
            {
                get { return m_bPower; }
                set { m_bPower = value; }
            }
            public bool PortOpened
            {
                get { return m_bOpened; }
                set { m_bOpened = value; }
            }
            public bool RasConnected
            {
                get { return m_bConnected; }
                set { m_bConnected = value; }
            }
        }

        /// <summary>
        /// Handlers run on whichever thread raises them: the status thread, a pool thread, the
        /// modem or sleep callback, or the message window's thread for RAS states.
        /// </summary>
        public delegate void ModemAuthStatusChangedEventHandler(MODEM_SIM_PIN_AUTH_STATUS AuthStatus);
        public delegate void ModemStatusChangedEventHandler(MODEM_SYS_NOTI ModemStatus);
        public delegate void NetworkStatusChangedEventHandler(MODEM_NETWORK_REGISTRATION_STATUS NetworkStatus);
        public delegate void RasStatusChangedEventHandler(RAS.RasConnState RasStatus);

		/// <summary>
		/// Read by DialUp only when ApnRequired; the Profile section supplies the Apn, PhoneNumber,
		/// UserName and Password keys.
		/// </summary>
		const string INI_FILE_PATH = @"\Flash Disk\Phone_UI\gprs.ini";
		/// <summary>
		/// Length of the device-config buffer passed to RasGetEntryProperties and
		/// RasSetEntryProperties; the Hayes command is written from offset 22 onward.
		/// </summary>
		const int SIZE_OF_DEVCONFIG = 684;
		/// <summary>
		/// Message that RasDial posts to the message window; wParam carries the connection state
		/// and lParam the error code.
		/// </summary>
		const int WM_RASDIALEVENT = 0xCCCD;

        public event NetworkStatusChangedEventHandler NetworkStatusChangedEvent;
        public event RasStatusChangedEventHandler RasStatusChangedEvent;
        public event ModemStatusChangedEventHandler ModemStatusChangedEvent;
        public event ModemAuthStatusChangedEventHandler ModemAuthStatusChangedEvent;

        private SysSvcApi m_SystemService = null;
        private HW_OPTIONS m_HWCFG;
		/// <summary>
		/// Set only on RASCS_Connected in m_MsgWnd_OnWndMsg, and cleared on any other state or by a
		/// successful HangUp.
		/// </summary>
		bool m_isConnected = false;
		private MODEM_SIM_PIN_AUTH_STATUS m_SimStatus = MODEM_SIM_PIN_AUTH_STATUS.AUTH_STATUS_UNKNOWN;

		/// <summary>
		/// Static, so every instance shares one modem context; Dispose on any instance deallocates
		/// it and nulls it.
		/// </summary>
		static ModemApi m_Modem = null;
		/// <summary>
		/// Stop flag the status thread checks every 100 ms; Create and Destroy set it before Join,
		/// and Create clears it before starting a new thread.
		/// </summary>
		static bool m_isExitNetworkStatusThread = false;
        static bool m_isPauseNetworkStatusThread = false;

		/// <summary>
		/// Its Hwnd is handed to RasDial, so dial progress arrives in m_MsgWnd_OnWndMsg rather than
		/// blocking the dialing call.
		/// </summary>
		NotiMsgWindow m_MsgWnd = null;

		/// <summary>
		/// Filled by RasDial; zero means there is no connection, so HangUp returns at once.
		/// </summary>
		IntPtr m_pRasConn = IntPtr.Zero;
		Thread  m_NetworkStatusThread = null;
		/// <summary>
		/// Cached result of the last isSimInserted read that found the port open.
		/// </summary>
		static bool m_isSimInserted = false;
        /// <summary>
        /// Reset before each auth-status event and waited on for up to 60 s in the power-up and
        /// wake flows; WakeupProcessDone and Dispose set it.
        /// </summary>
        private AutoResetEvent m_eventWakeupProcessDone = null;
        /// <summary>
        /// Written by the status thread, the sleep callback and the read-fail notification;
        /// powerUpProcess and wakeUpProcess poll it.
        /// </summary>
        private MODEM_NETWORK_REGISTRATION_STATUS m_NetworkStatus = MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_UNKNOWN;
        /// <summary>
        /// Stays empty for modem types the constructor switch doesn't list.
        /// </summary>
        private string m_RasEntryName = string.Empty;
        private LastStatus m_lastStatus = new LastStatus();
        /// <summary>
        /// Kept so wakeUpProcess can redial with the same callback after sleep.
        /// </summary>
        private WaitCallback m_WaitCallback;
        private MODEM_POWER_STATUS m_powerStatus;

        private static object lockObj = new object();
        /// <summary>
        /// True while a power, dial or hang-up flow is running; each flow's completion path clears
        /// it.
        /// </summary>
        private bool m_isBusy;

		public DeviceManager()
		{
			m_Modem = new ModemApi();
			m_Modem.AllocContext();
			m_Modem.SetCallback( modemCallback );

			m_SystemService = new SysSvcApi();
			m_SystemService.SleepWakeupNotificationSet( sleepWakeupCallback );

			m_HWCFG = new HW_OPTIONS();
			// A failed hardware query throws before the message window exists, and so does
			// MODEM_TYPE_NONE below.
			SYSSVC_RESULT result = m_SystemService.GetHardwareOptions( ref m_HWCFG );

			if ( result != SYSSVC_RESULT.SYSSVC_SUCCESS )
			{
				throw new DeviceManagerException( "GetHardwareOptions failed!" );
			}

			// The chosen name is the RAS phonebook entry that DialUp validates, creates or updates
			// and then dials.
			switch ( m_HWCFG.Modem )
			{
				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:
					m_RasEntryName = "gprs";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
					m_RasEntryName = "EVDO";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_HYPERS_DPC:
					m_RasEntryName = "LGT";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
					m_RasEntryName = "BPL-M210";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_HuaWei_EM820U:
					m_RasEntryName = "Huawei";
					break;

                case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                    m_RasEntryName = "TM40x";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_NONE:
					throw new DeviceManagerException( "Modem not found!" );
			}

			m_MsgWnd = new NotiMsgWindow();
			m_MsgWnd.OnWndMsg += new NotiMsgWindow.OnWndMsgEventHandler( m_MsgWnd_OnWndMsg );

            // Created before the init work is queued, since powerUpProcess resets and waits on it.
            m_eventWakeupProcessDone = new AutoResetEvent(false);

            // Runs on the pool so the constructor returns first; initCallback sleeps 100 ms before
            // raising any events.
            System.Threading.ThreadPool.QueueUserWorkItem(new WaitCallback(initCallback));
		}

        /// <summary>
        /// Covers a multi-port modem that is already on at construction by raising the same two
        /// notifications a port open would and running powerUpProcess directly on this pool thread;
        /// unlike modemCallback, it doesn't record m_lastStatus.
        /// </summary>
        private void initCallback(Object obj)
        {
            Thread.Sleep(100);
            if ((isMultiplePort == true) &&
                (this.PowerStatus == MODEM_POWER_STATUS.MODEM_POWER_ON))
            {
                this.FireModemStatusChangedEvent(MODEM_SYS_NOTI.MODEMNOTIFY_SIMLOCK_ACTIVED);
                this.FireModemStatusChangedEvent(MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_OPEN_SUCCESS);

                // powerUpProcess clears the flag again on each of its return paths once its object
                // check passes.
                SetIsBusyStatus(true);
                this.powerUpProcess(this);
            }
        }

		/// <summary>
		/// Order matters. Setting the event first releases a power-up or wake-up flow blocked in
		/// WaitOne before the event is closed. The status thread is stopped before the modem
		/// context is freed because that thread calls into m_Modem. The message window goes after
		/// the hang-up, so no dial message reaches a disposed manager.
		/// </summary>
		public void Dispose()
		{
			if ( m_eventWakeupProcessDone != null )
			{
				m_eventWakeupProcessDone.Set();   // 대기중인 스레드를 중지 시키기 위함
				m_eventWakeupProcessDone.Close();
				m_eventWakeupProcessDone = null;
			}

			// HangUp below calls DestroyNetworkStatusThread too, which then finds no thread and
			// returns true.
			DestroyNetworkStatusThread();

			if (  m_pRasConn != IntPtr.Zero )
			{
				HangUp();
			}

			if ( m_MsgWnd != null )
			{
				m_MsgWnd.OnWndMsg -= new NotiMsgWindow.OnWndMsgEventHandler( m_MsgWnd_OnWndMsg );
				m_MsgWnd.Dispose();
				m_MsgWnd = null;
			}

			if ( m_Modem != null )
			{
				m_Modem.DeallocContext();
				m_Modem = null;
			}

            if (m_SystemService != null)
            {
                m_SystemService.SleepWakeupNotificationReset();

                m_SystemService.Dispose();
                m_SystemService = null;
            }
		}

        /// <summary>
        /// Read under the same static lock that SetIsBusyStatus writes under, so a caller polling
        /// from another thread sees the latest value.
        /// </summary>
        public bool isBusy
        {
            get
            {
                bool status = false;
                lock (lockObj)
                {
                    status = m_isBusy;
                }
                return status;
            }
        }

        private void SetIsBusyStatus(bool status)
        {
            lock (lockObj)
            {
                m_isBusy = status;
            }
        }

        public HW_TYPE_MODEM ModemType
        {
            get
            {
                return this.m_HWCFG.Modem;
            }
        }


        public bool Connected
        {
            get { return m_isConnected; }
        }

        public MODEM_SIM_PIN_AUTH_STATUS SIM
        {
            get { return m_SimStatus; }
        }

        /// <summary>
        /// True exactly for the modem types where CountOfPort returns 2.
        /// </summary>
        public bool isMultiplePort
        {
            get
            {
                if (CountOfPort > 1 )
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Types reporting false skip the SIM and auth checks in DialUp and the whole open/auth
        /// sequence in powerUpProcess and wakeUpProcess.
        /// </summary>
        public bool SimRequired
        {
            get
            {
                bool ret = false;

                switch (m_HWCFG.Modem)
                {
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:      //! for test
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_HuaWei_EM820U:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                        ret = true;
                        break;
                    case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
                    case HW_TYPE_MODEM.MODEM_TYPE_HYPERS_DPC:
                    case HW_TYPE_MODEM.MODEM_TYPE_MAX:
                    default:
                        ret = false;
                        break;
                }

                return ret;
            }
        }

        /// <summary>
        /// Gates CreateNetworkStatusThread; types reporting false never poll registration, so their
        /// NetworkStatus stays at its last value set elsewhere.
        /// </summary>
        public bool NetworkStatusThreadRequired
        {
            get
            {
                bool ret = true;

                switch (m_HWCFG.Modem)
                {
                    case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
                    case HW_TYPE_MODEM.MODEM_TYPE_HYPERS_DPC:
                    case HW_TYPE_MODEM.MODEM_TYPE_CDMA:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_HuaWei_EM820U:
                    case HW_TYPE_MODEM.MODEM_TYPE_MAX:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                        ret = false;
                        break;
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:      //! for test
                    default:
                        ret = true;
                        break;
                }

                return ret;
            }
        }

        /// <summary>
        /// Lists the same modem types as NetworkStatusThreadRequired; true sends DialUp down the
        /// ini and APN path, false down the fixed-credential path.
        /// </summary>
        public bool ApnRequired
        {
            get
            {
                bool ret = false;

                switch (m_HWCFG.Modem)
                {
                    case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
                    case HW_TYPE_MODEM.MODEM_TYPE_HYPERS_DPC:
                    case HW_TYPE_MODEM.MODEM_TYPE_CDMA:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_HuaWei_EM820U:
                    case HW_TYPE_MODEM.MODEM_TYPE_MAX:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                        ret = false;
                        break;
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:      //! for test
                    default:
                        ret = true;
                        break;
                }

                return ret;
            }
        }

        public bool isLTE
        {
            get
            {
                bool ret = false;

                switch (m_HWCFG.Modem)
                {
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                        ret = true;
                        break;
                    default:
                        ret = false;
                        break;
                }

                return ret;
            }
        }
       
        /// <summary>
        /// Used by DialUp only when ApnRequired is false. For EVDO it takes the first string of a
        /// registry multi-string value, and falls back to a fixed number when the value is missing,
        /// empty or not a string array.
        /// </summary>
        public string UserNameDomestic
        {
            get
            {
                string userName = "";

                switch (m_HWCFG.Modem)
                {
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_HuaWei_EM820U:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                        userName = "";
                        break;
                    case HW_TYPE_MODEM.MODEM_TYPE_HYPERS_DPC:
                        userName = "019";
                        break;
                    case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
                        string[] phoneNumbers = Registry.GetValue(@"HKEY_CURRENT_USER\Software\DRADERIO", "PhoneNumber", null) as string[];
                        userName = (phoneNumbers != null && phoneNumbers.Length > 0) ? phoneNumbers[0] : "01000000000";
                        break;
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:      //! for test
                    default:
                        userName = "";
                        break;
                }

                return userName;
            }
        }

        public string PasswordDomestic
        {
            get
            {
                return "";
            }
        }

        /// <summary>
        /// A closed port gives false without updating the cache. Otherwise any status except
        /// AUTH_STATUS_NO_SIM counts as inserted, so a PIN-locked card reads true.
        /// </summary>
        public bool isSimInserted
        {
            get
            {
                if ( m_Modem.IsOpen() == false )
                    return false;

                if ( m_Modem.SimQueryCardHolderStatus() == MODEM_SIM_PIN_AUTH_STATUS.AUTH_STATUS_NO_SIM )
                {
                    m_isSimInserted = false;
                }
                else
                {
                    m_isSimInserted = true;
                }


                return m_isSimInserted;
            }
        }

        /// <summary>
        /// Two ports for the listed types and one for every other type, SPYDER included;
        /// isMultiplePort is built on this count.
        /// </summary>
        public int CountOfPort
        {
            get 
            {
                int ret = 0;

                switch (m_HWCFG.Modem)
                {
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                        ret = 2;
                        break;

                    case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
                    case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:      //! for test
                    default:
                        ret = 1;
                        break;
                }

                return ret;
            }
        }

        /// <summary>
        /// Because the flows Reset before raising the auth event, a handler that calls this
        /// synchronously inside that event still releases the wait.
        /// </summary>
        public void WakeupProcessDone()
        {
            m_eventWakeupProcessDone.Set();
        }

		/// <summary>
		/// An already powered modem returns false, the same as a failed power-up. The busy flag set
		/// on success is cleared later by powerUpProcess after the port-open notification, or by a
		/// PORT_OPEN_FAIL notification.
		/// </summary>
		public bool PowerUp()
		{
            if (m_Modem.GetPowerStatus() == MODEM_POWER_STATUS.MODEM_POWER_ON)
                return false;

			MODEM_RESULT ret = m_Modem.PowerUp();
			
            if (ret == MODEM_RESULT.ERROR_NONE)
                this.SetIsBusyStatus(true);

			if ( ret != MODEM_RESULT.ERROR_NONE )
			{
				return false;
			}

			return true;

		}

		/// <summary>
		/// Tears down in dependency order: RAS connection, then the polling thread on multi-port
		/// types, then the port, and only then power.
		/// </summary>
		public bool PowerDown()
		{
			HangUp();
			
            if ( isMultiplePort == true )
            {
                this.DestroyNetworkStatusThread();
            }
			
			if ( m_Modem.IsOpened() == true )
			{
				Close();
			}

			MODEM_RESULT ret = m_Modem.PowerDown();

            if (ret == MODEM_RESULT.ERROR_NONE)
                this.SetIsBusyStatus(true);

			if ( ret != MODEM_RESULT.ERROR_NONE )
			{
				return false;
			}
            
			return true;
		}

		public bool Open()
		{
            if (m_Modem.IsOpen() == true)
                return true;

			// Twelve polls of 250 ms allow up to 3 s for the modem to report power on.
			int pollsLeft = 12;
            // Set_Event에 대기상태로 진입하게 되면 인터럽트 처리를 못하기 때문에
            // 슬립을 두어 최소한의 인터럽트가 발생될 수 있도록 한다.
			while ( m_Modem.GetPowerStatus() != MODEM_POWER_STATUS.MODEM_POWER_ON && pollsLeft > 0)
            {
				System.Threading.Thread.Sleep(1000/4);
				pollsLeft--;
			}

            // Rechecked because the loop also ends when pollsLeft reaches zero with power still
            // off.
            if (m_Modem.GetPowerStatus() != MODEM_POWER_STATUS.MODEM_POWER_ON)
				return false;

			MODEM_RESULT ret = m_Modem.Open();

			if ( ret != MODEM_RESULT.ERROR_NONE )
			{
				return false;
			}

			return true;
		}

		public bool Close()
		{
            // An already closed port counts as success.
            if (m_Modem.IsOpened() == false)
                return true;

			MODEM_RESULT ret = m_Modem.Close();

			if ( ret != MODEM_RESULT.ERROR_NONE )
			{
				return false;
			}

			return true;
		}

		public DIAL_RESULT DialUp( WaitCallback waitCallback )
		{
            if (this.PowerStatus != MODEM_POWER_STATUS.MODEM_POWER_ON)
				return DIAL_RESULT.POWER_OFF;

			// The status thread is stopped while SIM state is queried and restarted on every exit
			// from this block. CreateNetworkStatusThread itself refuses to start, and raises
			// MODEM_SIM_NOT_INSERTED, when no SIM is found.
			if ( this.SimRequired )
			{
                DestroyNetworkStatusThread();

				if ( !isSimInserted )
				{
                    CreateNetworkStatusThread();
					return DIAL_RESULT.SIM_NOT_INSERTED;
				}

                // AuthStatus queries the modem on each read, so this chain can query it up to
                // three times.
                if (AuthStatus != MODEM_SIM_PIN_AUTH_STATUS.AUTH_STATUS_READY)
				{
					CreateNetworkStatusThread();

                    if (AuthStatus == MODEM_SIM_PIN_AUTH_STATUS.AUTH_STATUS_PIN)
					{
						return DIAL_RESULT.SIM_PIN;
					}
                    else if (AuthStatus == MODEM_SIM_PIN_AUTH_STATUS.AUTH_STATUS_PUK)
					{
						return DIAL_RESULT.SIM_PUK;
					}
					else
					{
						return DIAL_RESULT.SIM_NOT_READY;
					}
				}

				CreateNetworkStatusThread();
				
			}

            this.m_WaitCallback = waitCallback;

			RAS.RASDIALPARAMS rasDialParam = new RAS.RASDIALPARAMS();
			
			string userName = "";
			string password = "";

			// Without the ini file, apn and phoneNumber stay null and the credentials stay empty
			// strings.
			if ( ApnRequired )
			{
				IniFile ini = new IniFile();
				bool isExistIniFile = File.Exists( INI_FILE_PATH );
				string apn = null;
				string phoneNumber = null;

				if ( isExistIniFile )
				{
					ini.Load( INI_FILE_PATH );
					apn = ini.GetKeyValue("Profile", "Apn");
					phoneNumber = ini.GetKeyValue("Profile", "PhoneNumber");

					userName = ini.GetKeyValue("Profile", "UserName");
					password = ini.GetKeyValue("Profile", "Password");
				}

				// RasValidateEntryName returns ERROR_SUCCESS for a valid name with no entry yet,
				// so this branch creates the entry, and can only do so from the ini. With any
				// other result, the ini updates the existing entry; without the ini, the dial is
				// refused.
				if ( (uint)RAS.RasValidateEntryName( null, m_RasEntryName ) == (uint)RAS.RASError.ERROR_SUCCESS )	
				{
					if ( !isExistIniFile )
					{
						return DIAL_RESULT.INI_FILE_AND_ENTRY_NAME_NOT_FOUND;
					}
					CreateRasEntryName( apn );
				}
				else if ( isExistIniFile )
				{
					UpdateRasEntryName( m_RasEntryName, apn, phoneNumber );
				}
				else
				{
					return DIAL_RESULT.INI_FILE_AND_ENTRY_NAME_NOT_FOUND;
				}
			}
			else
			{
				// Non-APN modems create the entry only when it doesn't exist yet, and then dial
				// with the fixed domestic credentials.
				if ( (uint)RAS.RasValidateEntryName( null, this.m_RasEntryName ) == (uint)RAS.RASError.ERROR_SUCCESS )	
				{
					CreateRasEntryName( "" );
				}

				userName = UserNameDomestic;
				password = PasswordDomestic;
			}

			// RAS checks dwSize against the marshalled structure size.
			rasDialParam.dwSize = Marshal.SizeOf( rasDialParam );
			rasDialParam.szEntryName = m_RasEntryName;
			rasDialParam.szUserName = userName;
			rasDialParam.szPassword = password;

			
			// Polling stops for the dial; the Connected or Disconnected message restarts it, or
			// the failure branch below does if the call fails at once.
			DestroyNetworkStatusThread();

			// A notifier type of uint.MaxValue with a window handle makes RasDial return at once
			// and report progress as WM_RASDIALEVENT messages. SUCCEEDED below therefore means the
			// dial started, not that it connected.
			RAS.RASError ret = RAS.RasDial( IntPtr.Zero, IntPtr.Zero, ref rasDialParam, uint.MaxValue, m_MsgWnd != null ? m_MsgWnd.Hwnd : IntPtr.Zero, ref m_pRasConn );

			if ( (uint)ret == (uint)RAS.RASError.ERROR_SUCCESS )
			{
                // Busy is cleared by the message handler on Connected or Disconnected. The
                // caller's callback is queued on the pool right away, in parallel with the dial.
                this.SetIsBusyStatus(true);
				ThreadPool.QueueUserWorkItem( waitCallback );
			}
			else if ( this.NetworkStatusThreadRequired )
			{
				CreateNetworkStatusThread();
			}

			if ( ret != RAS.RASError.ERROR_SUCCESS )
			{
				return DIAL_RESULT.FAILED;
			}

			return DIAL_RESULT.SUCCEEDED;
		}

		/// <summary>
		/// The handle and m_isConnected are cleared only on success, so a failed hang-up can be
		/// tried again with the same handle.
		/// </summary>
		public bool HangUp()
		{
			if ( m_pRasConn == IntPtr.Zero )
				return true;

            // The thread stopped here isn't restarted by HangUp itself.
            SetIsBusyStatus(true);

			DestroyNetworkStatusThread();

			RAS.RASError ret = RAS.RasHangUp( m_pRasConn );
			
			if ( ret == RAS.RASError.ERROR_SUCCESS )
			{
				m_pRasConn = IntPtr.Zero;
				m_isConnected = false;
			}

            SetIsBusyStatus(false);

			// The result is true whatever RasHangUp reports; a failure shows only as m_pRasConn
			// staying non-zero.
			return true;
		}

		/// <summary>
		/// Returns the auth status the modem reports after taking the code, so the caller can tell
		/// whether PIN or PUK entry succeeded.
		/// </summary>
		public MODEM_SIM_PIN_AUTH_STATUS EnterPIN( string PIN )
		{
			return m_Modem.SimEnterPin( PIN );
		}

		public MODEM_SIM_PIN_AUTH_STATUS EnterPUK( string PUK, string newPIN )
		{
			return m_Modem.SimEnterPuk( PUK, newPIN );
		}

        public MODEM_SIM_PIN_AUTH_STATUS AuthStatus
		{
			get { return m_Modem.SimQueryAuthStatus(); }
		}

		public MODEM_POWER_STATUS PowerStatus
		{
			get { return m_Modem.GetPowerStatus(); }
		}

        /// <summary>
        /// Cached value kept by the status thread and notifications, not a live modem query like
        /// AuthStatus and PowerStatus.
        /// </summary>
        public MODEM_NETWORK_REGISTRATION_STATUS NetworkStatus
        {
            get
            {
                return this.m_NetworkStatus;
            }
        }

		/// <summary>
		/// Thread body. It polls registration while the port is open and raises
		/// NetworkStatusChangedEvent only when the value changes. It exits when the stop flag is
		/// set, or when it finds the port closed and power off.
		/// </summary>
		public void networkStatusThreadProc()
		{
			MODEM_NETWORK_REGISTRATION_STATUS registrationStatus = MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_UNKNOWN;
            int interval = 0;

			while ( m_isExitNetworkStatusThread != true )
			{
				if ( m_Modem.IsOpen() == true )
				{
					registrationStatus = m_Modem.GetNetworkRegistrationStatus();

					// The event fires before m_NetworkStatus is updated, so a handler reading
					// NetworkStatus still sees the old value.
					if ( m_NetworkStatus != registrationStatus )
					{
						if ( NetworkStatusChangedEvent != null )
						{
							NetworkStatusChangedEvent( registrationStatus );
						}

						m_NetworkStatus = registrationStatus;
					}
				}
				else
				{
					// Reset silently; no event is raised for this change to UNKNOWN.
					m_NetworkStatus = MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_UNKNOWN;
                    
                    if (this.PowerStatus != MODEM_POWER_STATUS.MODEM_POWER_ON)
					{
						// Returning leaves m_NetworkStatusThread set; a later Join on the finished
						// thread returns at once.
						return;
					}
				}

                // Registered home or roaming polls every 100 × 100 ms = 10 s; any other state
                // polls every 30 × 100 ms = 3 s.
                if (m_NetworkStatus == MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_HOME ||
                    m_NetworkStatus == MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_ROMMING)
                {
                    interval = 100;
                }
                else
                {
                    interval = 30;
                }

                // Sleeping in 100 ms slices lets a stop request end the wait within about 100 ms,
                // which keeps Join short.
                for (int i = 0; i < interval; i++)
                {
                    if (m_isExitNetworkStatusThread)
                        break;

                    Thread.Sleep(100);
                }
			}
		}

        /// <summary>
        /// The SIM check runs first, so a closed port or a missing SIM raises
        /// MODEM_SIM_NOT_INSERTED even for types that never poll.
        /// </summary>
        private bool CreateNetworkStatusThread()
        {
            if (!isSimInserted)
            {
                this.FireModemAuthStatusChangedEvent(MODEM_SIM_PIN_AUTH_STATUS.MODEM_SIM_NOT_INSERTED);
                return false;
            }

            if (NetworkStatusThreadRequired == false)
            {
                return false;
            }

            bool ret = true;

            try
            {
                // Any running poller is stopped and joined first, so at most one status thread
                // runs.
                if ( m_NetworkStatusThread != null )
                {
                    m_isExitNetworkStatusThread = true;
                    m_NetworkStatusThread.Join();

                    m_NetworkStatusThread = null;
                }

                m_isExitNetworkStatusThread = false;
                m_NetworkStatusThread = new Thread( new ThreadStart( networkStatusThreadProc ) );

                // Background, so it doesn't keep the process alive at exit.
                m_NetworkStatusThread.IsBackground = true;
                m_NetworkStatusThread.Start();
            }
            catch ( Exception )
            {
                ret = false;
            }


            return ret;
        }


        /// <summary>
        /// No thread returns true; otherwise it joins and clears the field, leaving the stop flag
        /// set until the next Create.
        /// </summary>
        private bool DestroyNetworkStatusThread()
        {
            bool ret = true;
            if ( m_NetworkStatusThread == null ) return true;

            try
            {
                m_isExitNetworkStatusThread = true;
                m_NetworkStatusThread.Join();
                m_NetworkStatusThread = null;
            }
            catch ( Exception )
            {
                ret = false;
            }

            return ret;
        }
        
		/// <summary>
		/// Rewrites an existing entry's phone number and the Hayes init command stored in its
		/// device config. It returns false for an empty name or when the entry can't be read.
		/// </summary>
		private bool UpdateRasEntryName( string entryName, string APN, string phoneNumber )
		{
			bool ret = false;
			RAS.RASENTRY rasEntry = new RAS.RASENTRY();
            string command = String.Empty;

			rasEntry.dwSize = Marshal.SizeOf( rasEntry );

			// In/out sizes: RAS reads the buffer capacities and may rewrite them with the sizes it
			// filled in.
			int cbEntry = Marshal.SizeOf( rasEntry );
			byte[] config = new byte[SIZE_OF_DEVCONFIG];	// 684
			int cbConfig = config.Length;
			if ( string.IsNullOrEmpty( entryName ) )
				return ret;

			RAS.RASError error = RAS.RasGetEntryProperties( null, entryName, ref rasEntry, ref cbEntry, config, ref cbConfig );

			// Retries up to 30 more times, 50 ms apart, about 1.5 s in all, before giving up.
			if ( (uint)error != (uint)RAS.RASError.ERROR_SUCCESS )
			{
				for ( int i = 0; i < 30; i++ )
				{
					error = RAS.RasGetEntryProperties( null, entryName, ref rasEntry, ref cbEntry, config, ref cbConfig );

					if ( (uint)error == (uint)RAS.RASError.ERROR_SUCCESS )
						break;

					Thread.Sleep( 50 );
				}
			}

			if ( (uint)error != (uint)RAS.RASError.ERROR_SUCCESS )
			{
				return ret;
			}

            rasEntry.szLocalPhoneNumber = phoneNumber;

            command = string.Format("+CGDCONT=1,\"IP\",\"{0}\"", APN);

			// Zeroing from offset 22 to the end keeps the first 22 bytes read from the entry and
			// removes any tail left by a longer old command.
			int index = 22; // Hayes commmand 위치
			for ( int i = index; i < config.Length; i++ )
				config[i] = 0;

			// An empty APN leaves the command area all zero, so no init command is stored.
			if ( APN.Length != 0 )
			{
				// Each character goes to an even offset with the odd byte left zero, a 16-bit
				// little-endian character. With APN "internet" the 26-character command fills
				// offsets 22 to 73. Up to 331 characters fit in 684 bytes, and Convert.ToByte
				// throws on a character above 255.
				foreach ( char ch in command )
				{
					config[index] = Convert.ToByte(ch);
					index += 2;
				}
			}

			error = RAS.RasSetEntryProperties( null, entryName, ref rasEntry, rasEntry.dwSize, config, config.Length);

			if ( (uint)error != (uint)RAS.RASError.ERROR_SUCCESS )
			{
				ret = false;
			}
			else
			{
				ret = true;
			}

			return ret;
		}

		public RAS.RASError CreateRasEntryName( string APN )
		{
            string command = String.Empty;
			RAS.RASError ret = RAS.RASError.ERROR_UNKNOWN;
			RAS.RASENTRY rasEntry = new RAS.RASENTRY();
			string phoneNumber = string.Empty;

            // The name is always m_RasEntryName, so an empty name from the constructor reaches RAS
            // as is.
            string entryName = m_RasEntryName;

			// Device name and number to dial per modem type. Types without a case return
			// ERROR_UNKNOWN and create no entry.
			switch ( m_HWCFG.Modem )
			{
                case HW_TYPE_MODEM.MODEM_TYPE_LTE_SQN3330:
                    rasEntry.szDeviceName = "LTE NMEA Port";
                    phoneNumber = "*98#";
                    break;

				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340:
				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_GOBI:
				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25:
					rasEntry.szDeviceName = "HSDPA-MDM";
					phoneNumber = "*99#";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_HYPERS_DPC:
					rasEntry.szDeviceName = "Modem(COM8):";
					phoneNumber = "019";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER:
					rasEntry.szDeviceName = "Modem(COM8):";
					phoneNumber = "*99***1#";
					break;

				case HW_TYPE_MODEM.MODEM_TYPE_EVDO:
					rasEntry.szDeviceName = "ACM1.0 Modem,cdc";	// CDMA
					phoneNumber = "#777";
					break;

                case HW_TYPE_MODEM.MODEM_TYPE_LTE_QUALCOM_MDM9x25:
                    rasEntry.szDeviceName = "LTE MODEM Port";
                    phoneNumber = "*98#";
                    break;

				default:
					return RAS.RASError.ERROR_UNKNOWN;
			}

			// A fixed size here, where UpdateRasEntryName uses Marshal.SizeOf.
			rasEntry.dwSize = 3472;
			rasEntry.dwfOptions = ( 0x0008 | 0x0200 | 0x00400000 );
			rasEntry.dwCountryCode = 82;
			rasEntry.szAreaCode = "2";
			rasEntry.szLocalPhoneNumber = phoneNumber;
			rasEntry.dwfNetProtocols = 4;
			rasEntry.dwFramingProtocol = (uint)RAS.RASFRAMINGPROTOCOL.RASFP_Ppp;
			rasEntry.szDeviceType = "modem";

			byte[] configData = new byte[SIZE_OF_DEVCONFIG];	// 684
			for ( int i = 0; i < SIZE_OF_DEVCONFIG; i++ )
				configData[i] = 0;

			// Fixed header bytes ahead of offset 22, where the Hayes command area starts as in
			// UpdateRasEntryName.
			configData[0] = 0x30;
			configData[4] = 0x5;
			configData[8] = 0x10;
			configData[9] = 0x1;
			configData[13] = 0xC2;
			configData[14] = 0x1;
			configData[18] = 0x8;

			// Only APN modems get the +CGDCONT command, with the same 16-bit layout as in
			// UpdateRasEntryName; other types store the header alone.
			if ( ApnRequired )
			{
                command = string.Format("+CGDCONT=1,\"IP\",\"{0}\"", APN);

				int index = 22; // Hayes commmand 위치
				if ( APN.Length != 0 )
				{
					foreach ( char ch in command )
					{
						configData[index] = Convert.ToByte(ch);
						index += 2;
					}
				}
			}

			// A failure returns here, before the dialing parameters are set.
			ret = RAS.RasSetEntryProperties( null, entryName, ref rasEntry, rasEntry.dwSize, configData, configData.Length );
			if ( (uint)ret != (uint)RAS.RASError.ERROR_SUCCESS )
				return ret;

			RAS.SetDialingParameters( "0", "Work", "G", "G", "G", "", "", "", "1" );
			RAS.SetDialingParameters( "1", "Home", "G", "G", "G", "", "", "", "1" );
			RAS.SetDialingParameters( "2", "Data", "G", "G", "G", "", "", "", "1" );

			return ret;
		}

        /// <summary>
        /// Runs on a pool thread from modemCallback, or directly from initCallback. An argument
        /// that isn't a DeviceManager returns without clearing busy. Types that need no SIM go
        /// straight to clearing busy.
        /// </summary>
        public void powerUpProcess(Object obj)
        {
            DeviceManager dManager = obj as DeviceManager;

            if (dManager == null)
                return;
            
            if (this.SimRequired == true)
			{
                if (dManager.Open() == false)
                {
                    // MODEMNOTIFY_SIM_POWER reports that the port couldn't be opened within Open's
                    // 3 s power wait.
                    this.FireModemStatusChangedEvent(MODEM_SYS_NOTI.MODEMNOTIFY_SIM_POWER);
                    SetIsBusyStatus(false);
                    return;
                }

				if ( !isSimInserted )
				{
                    // The port is closed again when no SIM is found, so the SIM-less modem isn't
                    // left open.
                    if (m_Modem.IsOpen())
                        m_Modem.Close();

					this.FireModemAuthStatusChangedEvent( MODEM_SIM_PIN_AUTH_STATUS.MODEM_SIM_NOT_INSERTED );
                    SetIsBusyStatus(false);

					return;
				}
       
                // Resetting first keeps a Set left over from an earlier flow from satisfying this
                // wait.
                m_eventWakeupProcessDone.Reset();
				this.FireModemAuthStatusChangedEvent( m_Modem.SimQueryAuthStatus() );
                // Waits up to 60 000 ms for WakeupProcessDone, such as after PIN entry; on timeout
                // the flow continues anyway.
                m_eventWakeupProcessDone.WaitOne(1000 * 60, false);

				if ( NetworkStatusThreadRequired )
				{
					CreateNetworkStatusThread();

					// Waits up to 20 × 500 ms = 10 s for home or roaming registration, then
					// continues whether registered or not.
					for ( int i = 0; i < 20; i ++ )
					{
						if ( dManager.NetworkStatus == MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_HOME ||
                            dManager.NetworkStatus == MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_ROMMING )
						{
							break;
						}
						
						Thread.Sleep(500);
					}
				}
			}

            SetIsBusyStatus(false);
        }

        /// <summary>
        /// Pool-thread counterpart of powerUpProcess for wake-up. It reopens only if the port was
        /// open before sleep and leaves the busy flag alone. If a connection was up before sleep,
        /// it then redials with the stored callback; an early return from the open or SIM checks
        /// skips the redial.
        /// </summary>
        public void wakeUpProcess(Object obj)
        {
            DeviceManager dManager = obj as DeviceManager;
            if (dManager == null)
                return;

            if (this.SimRequired == true && m_lastStatus.PortOpened == true)
			{
                if (dManager.Open() == false)
                {
                    this.FireModemStatusChangedEvent(MODEM_SYS_NOTI.MODEMNOTIFY_SIM_POWER);
                    return;
                }

				if ( !isSimInserted )
				{
                    if (m_Modem.IsOpen())
                        m_Modem.Close();

					this.FireModemAuthStatusChangedEvent( MODEM_SIM_PIN_AUTH_STATUS.MODEM_SIM_NOT_INSERTED );
					return;
				}
            
                m_eventWakeupProcessDone.Reset();
				this.FireModemAuthStatusChangedEvent( m_Modem.SimQueryAuthStatus() );
                m_eventWakeupProcessDone.WaitOne(1000 * 60, false);

				if ( NetworkStatusThreadRequired )
				{
					CreateNetworkStatusThread();

					for ( int i = 0; i < 20; i ++ )
					{
						if ( dManager.NetworkStatus == MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_HOME ||
                            dManager.NetworkStatus == MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_ROMMING )
						{
							break;
						}
						Thread.Sleep(500);
					}
				}
			}

            // Example: asleep while connected, so the sleep handler saved PortOpened and
            // RasConnected as true. Wake reopens, reports auth, waits for registration, then calls
            // DialUp again.
            if (dManager.m_lastStatus.RasConnected == true && dManager.m_WaitCallback != null)
                dManager.DialUp(m_WaitCallback);
        }

		/// <summary>
		/// On entering sleep it tears down polling, the connection and, on multi-port types, the
		/// port. On wake it queues wakeUpProcess so this callback returns without waiting through
		/// its up to 60 s auth and 10 s registration waits.
		/// </summary>
		private void sleepWakeupCallback( bool bEnterSleep )
		{
            if (bEnterSleep == true)
			{
                this.DestroyNetworkStatusThread();

                // Snapshot taken before HangUp clears m_isConnected, so RasConnected holds the
                // pre-sleep state.
                m_lastStatus.PortOpened = m_Modem.IsOpened();
                m_lastStatus.RasConnected = this.Connected;

				if ( this.Connected == true )
				{
                    this.HangUp();
				}

                if (isMultiplePort && m_Modem.IsOpened())
				{
					Close();
				}

				if ( NetworkStatusThreadRequired == true )
				{
                    // Polling types are told they are unregistered, since the poller that would
                    // report changes is stopped.
                    this.m_NetworkStatus = MODEM_NETWORK_REGISTRATION_STATUS.MODEM_NOT_REGISTRATION;
					if ( this.NetworkStatusChangedEvent != null )
					{
						this.NetworkStatusChangedEvent( this.m_NetworkStatus );
					}
				}
			}
			else
			{
                System.Threading.ThreadPool.QueueUserWorkItem( new WaitCallback(wakeUpProcess), this );
			}
		}

		/// <summary>
		/// Handles asynchronous RasDial progress. Disconnected clears the handle so a later HangUp
		/// doesn't hang up a dead connection; a state reported with an error hangs the failed dial
		/// up. Every state, intermediate ones included, is forwarded to RasStatusChangedEvent.
		/// </summary>
		private void m_MsgWnd_OnWndMsg( int nMessage, IntPtr wParam, IntPtr lParam )
		{
			if ( nMessage == WM_RASDIALEVENT )
			{
				// wParam carries the RAS state and lParam the error code, zero for none.
				RAS.RasConnState conState= (RAS.RasConnState)wParam.ToInt32();

				int error = lParam.ToInt32();

				if ( conState == RAS.RasConnState.RASCS_Connected )
				{
					this.m_isConnected = true;
                    
                    // Polling was stopped in DialUp, so it restarts here; this can also raise
                    // MODEM_SIM_NOT_INSERTED if the SIM check fails.
                    CreateNetworkStatusThread();

                    this.SetIsBusyStatus(false);
				}
				else
				{
					if ( conState == RAS.RasConnState.RASCS_Disconnected )
					{
						m_pRasConn = IntPtr.Zero;

						// Polling restarts only on multi-port modems whose port is still open.
						if (isMultiplePort && m_Modem.IsOpen())
						{
							CreateNetworkStatusThread();
						}

						SetIsBusyStatus(false);
					}
					else if ( error != 0 )
					{
						// HangUp sets and then clears busy itself and stops polling; it only
						// clears the handle when RasHangUp succeeds.
						HangUp();
					}

					this.m_isConnected = false;
				}

				if ( this.RasStatusChangedEvent != null )
				{
					this.RasStatusChangedEvent( conState );
				}
			}
		}


        /// <summary>
        /// Only the listed codes reach subscribers; any other code, MODEMNOTIFY_MODEM_GENERIC
        /// included, is dropped silently.
        /// </summary>
        private void FireModemStatusChangedEvent( MODEM_SYS_NOTI mdmSysNoti )
        {
            switch (mdmSysNoti)
            {
                case MODEM_SYS_NOTI.MODEMNOTIFY_SIMLOCK_ACTIVED:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_OPEN_SUCCESS:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_OPEN_FAIL:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_CLOSE:
                case MODEM_SYS_NOTI.MODEMNOTIFY_SIM_POWER:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_CONTROLLED_BY_SPC:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_OPERATION_MODE:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_READ_FAIL:
                case MODEM_SYS_NOTI.MODEMNOTIFY_GPS_ENABLED:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_RECOVER_COMPLETE: // Modem Recover의 작업을 다 마치고, 통화를 할 수 있다는 의미
                    if (this.ModemStatusChangedEvent != null)
                    {
                        ModemStatusChangedEvent(mdmSysNoti);
                    }
                    break;
            }
            
        }

        private void FireModemAuthStatusChangedEvent(MODEM_SIM_PIN_AUTH_STATUS authStatus)
        {
            if (this.ModemAuthStatusChangedEvent != null)
            {
                this.ModemAuthStatusChangedEvent(authStatus);
            }
        }

		/// <summary>
		/// Maps the callback's m_UserWnMsg onto MODEM_SYS_NOTI. Port open starts the power-up flow
		/// on the pool; read failure, open failure and GPS enabled clear the busy flag; the last
		/// four codes are ignored.
		/// </summary>
		private void modemCallback( MODEM_CALLBACK_DATA cbData )
		{
            MODEM_SYS_NOTI mdmSysNoti = (MODEM_SYS_NOTI)cbData.m_UserWnMsg;
            switch (mdmSysNoti)
            {
                case MODEM_SYS_NOTI.MODEMNOTIFY_SIMLOCK_ACTIVED:
                    this.FireModemStatusChangedEvent(mdmSysNoti);
                    break;
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_OPEN_SUCCESS:
                    this.FireModemStatusChangedEvent(mdmSysNoti);
                    
                    // The same snapshot the sleep handler takes, so wakeUpProcess has values even
                    // if no sleep has happened since the port opened.
                    m_lastStatus.PortOpened = m_Modem.IsOpen();
                    m_lastStatus.RasConnected = this.Connected;

                    System.Threading.ThreadPool.QueueUserWorkItem(new WaitCallback(powerUpProcess), this);
                    break;

                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_READ_FAIL:
                    // The network state becomes UNKNOWN and is announced before the failure itself
                    // is forwarded.
                    this.m_NetworkStatus = MODEM_NETWORK_REGISTRATION_STATUS.REGISTRATION_UNKNOWN;
				    if ( this.NetworkStatusChangedEvent != null )
				    {
					    this.NetworkStatusChangedEvent( this.m_NetworkStatus );
				    }
                    this.SetIsBusyStatus(false);

                    FireModemStatusChangedEvent(mdmSysNoti);
                    break;

                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_OPEN_FAIL:
                    SetIsBusyStatus(false);
                    this.FireModemStatusChangedEvent(mdmSysNoti);
                    break;
                case MODEM_SYS_NOTI.MODEMNOTIFY_GPS_ENABLED:
                    SetIsBusyStatus(false);
                    this.FireModemStatusChangedEvent(mdmSysNoti);
                    break;

                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_GENERIC:
                    this.FireModemStatusChangedEvent(mdmSysNoti);
                    break;
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_PORT_CLOSE:
                case MODEM_SYS_NOTI.MODEMNOTIFY_SIM_POWER:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_CONTROLLED_BY_SPC:
                case MODEM_SYS_NOTI.MODEMNOTIFY_MODEM_OPERATION_MODE:
                    break;
            }
		}		


    }
}
