// Stand-in for the device's modem API (NModemApi), written from its callers in this repository
// (016's DeviceManager and fmMain, 017's Form1, each with its own spellings). The unit has one
// modem. Its power at start, the SIM (inserted, PIN, PUK, tries left), the network registration
// and the signal come from modem.txt in the device data folder, read when a context is allocated.
// Power-up and power-down complete later, through the callback, on the thread that set it.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using DeviceStandIn;

namespace NModemApi
{
    public enum MODEM_RESULT
    {
        SUCCESS = 0,
        ERROR_NONE = 0,
        FAIL = 1,
    }

    public enum MODEM_POWER_STATUS
    {
        POWER_OFF = 0,
        POWER_ON = 1,
        MODEM_POWER_ON = 1,
        MODEM_POWER_STATUS_ON = 1,
    }

    /// <summary>Driver notifications. Per row: DeviceManager's, fmMain's and 017's names.</summary>
    public enum MODEM_SYS_NOTI
    {
        MODEMNOTIFY_SIMLOCK_ACTIVED = 0, MDM_NOTI_POWER_UP_INIT = 0, POWER_UP_INITIALIZE = 0,
        MODEMNOTIFY_MODEM_PORT_OPEN_SUCCESS = 1, MDM_NOTI_POWER_UP_DONE = 1, POWER_UP_SUCCESS = 1,
        MODEMNOTIFY_MODEM_PORT_OPEN_FAIL = 2, MDM_NOTI_POWER_UP_FAILED = 2, POWER_UP_FAIL = 2,
        MODEMNOTIFY_MODEM_PORT_READ_FAIL = 3, MDM_NOTI_POWER_DOWN_DONE = 3, POWER_DOWN_SUCCESS = 3,
        MODEMNOTIFY_GPS_ENABLED = 4, MDM_NOTI_POWER_DOWN_FAILED = 4, POWER_DOWN_FAIL = 4,
        MODEMNOTIFY_SIM_POWER = 5, MDM_NOTI_OPEN_PORT_FAILED = 5,
        MODEMNOTIFY_MODEM_PORT_CLOSE = 6,
        MODEMNOTIFY_MODEM_CONTROLLED_BY_SPC = 7,
        MODEMNOTIFY_MODEM_OPERATION_MODE = 8,
        MODEMNOTIFY_MODEM_RECOVER_COMPLETE = 9,
        MODEMNOTIFY_MODEM_GENERIC = 10,
    }

    /// <summary>Registration as the network reports it (numbered as AT+CREG).</summary>
    public enum MODEM_NETWORK_REGISTRATION_STATUS
    {
        REGIST_NONE = 0, MODEM_NOT_REGISTRATION = 0,
        REGIST_HOME = 1, REGISTRATION_HOME = 1,
        REGIST_SEARCHING = 2,
        REGIST_DENIED = 3,
        REGISTRATION_UNKNOWN = 4,
        REGIST_ROAMING = 5, REGISTRATION_ROMMING = 5,
        CANCELED = 6,
    }

    /// <summary>SIM state and PIN/PUK entry results. Per row: 017's, DeviceManager's and fmMain's names.</summary>
    public enum MODEM_SIM_PIN_AUTH_STATUS
    {
        PIN_STATUS_UNKNOWN = 0, AUTH_STATUS_UNKNOWN = 0,
        PIN_STATUS_READY = 1, AUTH_STATUS_READY = 1, MODEM_AUTH_STATUS_READY = 1,
        PIN_STATUS_PINREQUIRED = 2, AUTH_STATUS_PIN = 2, MODEM_AUTH_STATUS_SIM_PIN = 2,
        PIN_STATUS_PUKREQUIRED = 3, AUTH_STATUS_PUK = 3, MODEM_AUTH_STATUS_SIM_PUK = 3,
        PIN_STATUS_SIMNOTINSERTED = 4, AUTH_STATUS_NO_SIM = 4, MODEM_SIM_NOT_INSERTED = 4, MODEM_AUTH_STATUS_NOT_INSERT_SIM = 4,
        PIN_STATUS_READYWAITING = 5, MODEM_AUTH_STATUS_AUTHROZING = 5,
        PIN_STATUS_INCORRECTPASSWORD = 6, MODEM_AUTH_STATUS_AUTHENTICATION_FAILURE = 6,
        PIN_STATUS_INCORRECTVALUE = 7, MODEM_AUTH_STATUS_NOT_READY = 7,
        MODEM_AUTH_STATUS_NO_ERROR = 8,
    }

    public struct MODEM_CALLBACK_DATA
    {
        public uint m_UserWnMsg;
    }

    public class ModemApi
    {
        public delegate void MODEMCALLBACK(MODEM_CALLBACK_DATA cbData);

        const int PIN_TRIES = 3;

        static bool powered = false;
        static bool opened = false;
        static bool simInserted = false;
        static string pin = "";
        static string puk = "";
        static int pinTries = PIN_TRIES;
        static bool pinEntered = false;

        MODEMCALLBACK callback = null;
        SynchronizationContext context = null;

        /// <summary>Reads the modem from modem.txt: Power (on: already powered), Sim, Pin (none: no
        /// PIN lock), Puk, PinTries.</summary>
        public MODEM_RESULT AllocContext()
        {
            Dictionary<string, string> data = Data();
            powered = Value(data, "Power", "off") == "on";
            opened = false;
            simInserted = Value(data, "Sim", "none") == "inserted";
            pin = Value(data, "Pin", "");
            puk = Value(data, "Puk", "");
            pinTries = int.Parse(Value(data, "PinTries", PIN_TRIES.ToString()));
            pinEntered = false;
            return MODEM_RESULT.SUCCESS;
        }

        public MODEM_RESULT DeallocContext()
        {
            callback = null;
            return MODEM_RESULT.SUCCESS;
        }

        public MODEM_RESULT SetCallback(MODEMCALLBACK proc)
        {
            callback = proc;
            context = SynchronizationContext.Current;
            return MODEM_RESULT.SUCCESS;
        }

        public MODEM_RESULT PowerUp()
        {
            if (powered) return MODEM_RESULT.FAIL;
            Later(delegate
            {
                Raise(MODEM_SYS_NOTI.POWER_UP_INITIALIZE);
                powered = true;
                Raise(MODEM_SYS_NOTI.POWER_UP_SUCCESS);
            });
            return MODEM_RESULT.SUCCESS;
        }

        public MODEM_RESULT PowerDown()
        {
            if (!powered) return MODEM_RESULT.FAIL;
            Later(delegate
            {
                Off();
                Raise(MODEM_SYS_NOTI.POWER_DOWN_SUCCESS);
            });
            return MODEM_RESULT.SUCCESS;
        }

        /// <summary>Switches the power at once, without notification. Power off closes the port
        /// and locks the SIM again.</summary>
        public MODEM_RESULT PowerEnable(bool enable)
        {
            Trace.WriteLine("PowerEnable " + enable);
            if (enable)
                powered = true;
            else
                Off();
            return MODEM_RESULT.SUCCESS;
        }

        static void Off()
        {
            powered = false;
            opened = false;
            pinEntered = false;
        }

        public MODEM_POWER_STATUS GetPowerStatus()
        {
            return powered ? MODEM_POWER_STATUS.POWER_ON : MODEM_POWER_STATUS.POWER_OFF;
        }

        public MODEM_RESULT Open()
        {
            if (!powered) return MODEM_RESULT.FAIL;
            opened = true;
            return MODEM_RESULT.SUCCESS;
        }

        public MODEM_RESULT Close()
        {
            opened = false;
            return MODEM_RESULT.SUCCESS;
        }

        public bool IsOpen()
        {
            return opened;
        }

        public bool IsOpened()
        {
            return opened;
        }

        /// <summary>The signal from modem.txt (Rssi); the port must be open.</summary>
        public MODEM_RESULT GetRSSI(ref int rssi)
        {
            if (!opened) return MODEM_RESULT.FAIL;
            rssi = int.Parse(Value(Data(), "Rssi", "0"));
            return MODEM_RESULT.SUCCESS;
        }

        /// <summary>The network (Network in modem.txt) registers a powered modem whose SIM is ready.</summary>
        public MODEM_NETWORK_REGISTRATION_STATUS GetNetworkRegistrationStatus()
        {
            if (!powered || SimState() != MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY)
                return MODEM_NETWORK_REGISTRATION_STATUS.REGIST_NONE;
            return (MODEM_NETWORK_REGISTRATION_STATUS)Enum.Parse(typeof(MODEM_NETWORK_REGISTRATION_STATUS),
                Value(Data(), "Network", "REGIST_NONE"));
        }

        public MODEM_SIM_PIN_AUTH_STATUS SimQueryCardHolderStatus()
        {
            return SimQueryAuthStatus();
        }

        /// <summary>Asked through the port, so it must be open.</summary>
        public MODEM_SIM_PIN_AUTH_STATUS SimQueryAuthStatus()
        {
            if (!opened) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_UNKNOWN;
            return SimState();
        }

        static MODEM_SIM_PIN_AUTH_STATUS SimState()
        {
            if (!simInserted) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_SIMNOTINSERTED;
            if (pinTries == 0) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PUKREQUIRED;
            if (pin.Length != 0 && !pinEntered) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PINREQUIRED;
            return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY;
        }

        /// <summary>A PIN is 4 to 8 digits. A wrong one uses up a try; after the last the PUK is needed.</summary>
        public MODEM_SIM_PIN_AUTH_STATUS SimEnterPin(string code)
        {
            if (SimQueryAuthStatus() != MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PINREQUIRED)
                return SimQueryAuthStatus();
            if (!Digits(code, 4, 8)) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTVALUE;
            if (code != pin)
            {
                pinTries--;
                return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTPASSWORD;
            }
            pinTries = PIN_TRIES;
            pinEntered = true;
            return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY;
        }

        /// <summary>The PUK (8 digits) unblocks the SIM and sets the new PIN.</summary>
        public MODEM_SIM_PIN_AUTH_STATUS SimEnterPuk(string code, string newCode)
        {
            if (SimQueryAuthStatus() != MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PUKREQUIRED)
                return SimQueryAuthStatus();
            if (!Digits(code, 8, 8) || !Digits(newCode, 4, 8)) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTVALUE;
            if (code != puk) return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_INCORRECTPASSWORD;
            pin = newCode;
            pinTries = PIN_TRIES;
            pinEntered = true;
            return MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_READY;
        }

        void Later(SendOrPostCallback work)
        {
            DeviceData.Post(context, work);
        }

        void Raise(MODEM_SYS_NOTI noti)
        {
            MODEMCALLBACK proc = callback;
            MODEM_CALLBACK_DATA data = new MODEM_CALLBACK_DATA();
            data.m_UserWnMsg = (uint)noti;
            if (proc != null) proc(data);
        }

        static bool Digits(string code, int min, int max)
        {
            if (code == null || code.Length < min || code.Length > max) return false;
            foreach (char c in code)
                if (c < '0' || c > '9') return false;
            return true;
        }

        static Dictionary<string, string> Data()
        {
            Dictionary<string, string> data = new Dictionary<string, string>();
            foreach (string line in DeviceData.Lines("modem.txt"))
            {
                int eq = line.IndexOf('=');
                if (eq > 0) data[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
            }
            return data;
        }

        static string Value(Dictionary<string, string> data, string key, string otherwise)
        {
            string value;
            return data.TryGetValue(key, out value) ? value : otherwise;
        }
    }
}
