// Stand-in for the Windows CE dial-up service (RAS) that 016 and 017 reach as _Native.RAS,
// written from their callers in this repository. It keeps the phonebook entries it is given for
// the life of the process, and dials an entry only through a powered modem that the network has
// registered. An asynchronous dial reports its progress by posting WM_RASDIALEVENT (0xCCCD,
// wParam the connection state) to the notifier window, ending in RASCS_Connected; a hang-up posts
// RASCS_Disconnected.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.WindowsCE.Forms;
using NModemApi;

namespace _Native
{
    public static class RAS
    {
        const int WM_RASDIALEVENT = 0xCCCD;

        public enum RASError
        {
            SUCCESS = 0,
            ERROR_SUCCESS = 0,
            ERROR_INVALID_HANDLE = 6,
            ERROR_INVALID_NAME = 123,
            ERROR_ALREADY_EXISTS = 183,
            ERROR_CANNOT_FIND_PHONEBOOK_ENTRY = 623,
            ERROR_PORT_NOT_AVAILABLE = 633,
            ERROR_UNKNOWN = 635,
            ERROR_NO_CARRIER = 679,
        }

        public enum RasConnState
        {
            RASCS_Unknown = -1,
            RASCS_OpenPort = 0,
            RASCS_PortOpened = 1,
            RASCS_ConnectDevice = 2,
            RASCS_DeviceConnected = 3,
            RASCS_Authenticate = 5,
            RASCS_Authenticated = 14,
            RASCS_Connected = 0x2000,
            RASCS_Disconnected = 0x2001,
        }

        public enum RASFRAMINGPROTOCOL
        {
            RASFP_Ppp = 1,
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct RASENTRY
        {
            public int dwSize;
            public int dwfOptions;
            public int dwCountryCode;
            public string szAreaCode;
            public string szLocalPhoneNumber;
            public int dwfNetProtocols;
            public uint dwFramingProtocol;
            public string szDeviceType;
            public string szDeviceName;
        }

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        public struct RASDIALPARAMS
        {
            public int dwSize;
            public string szEntryName;
            public string szUserName;
            public string szPassword;
        }

        class Entry
        {
            public RASENTRY properties;
            public byte[] deviceConfig;
        }

        static readonly Dictionary<string, Entry> phonebook = new Dictionary<string, Entry>();
        static readonly Dictionary<IntPtr, IntPtr> connections = new Dictionary<IntPtr, IntPtr>();
        static int lastConnection = 0;

        /// <summary>SUCCESS when the name is valid and no entry has it yet.</summary>
        public static RASError RasValidateEntryName(string phonebookPath, string entryName)
        {
            if (string.IsNullOrEmpty(entryName)) return RASError.ERROR_INVALID_NAME;
            return phonebook.ContainsKey(entryName) ? RASError.ERROR_ALREADY_EXISTS : RASError.SUCCESS;
        }

        public static RASError RasGetEntryProperties(string phonebookPath, string entryName, ref RASENTRY rasEntry, ref int cbEntry, byte[] deviceConfig, ref int cbDeviceConfig)
        {
            Entry entry;
            if (entryName == null || !phonebook.TryGetValue(entryName, out entry)) return RASError.ERROR_CANNOT_FIND_PHONEBOOK_ENTRY;
            rasEntry = entry.properties;
            Array.Copy(entry.deviceConfig, deviceConfig, Math.Min(cbDeviceConfig, entry.deviceConfig.Length));
            cbDeviceConfig = entry.deviceConfig.Length;
            return RASError.SUCCESS;
        }

        public static RASError RasSetEntryProperties(string phonebookPath, string entryName, ref RASENTRY rasEntry, int cbEntry, byte[] deviceConfig, int cbDeviceConfig)
        {
            if (string.IsNullOrEmpty(entryName)) return RASError.ERROR_INVALID_NAME;
            Entry entry = new Entry();
            entry.properties = rasEntry;
            entry.deviceConfig = new byte[cbDeviceConfig];
            Array.Copy(deviceConfig, entry.deviceConfig, cbDeviceConfig);
            phonebook[entryName] = entry;
            return RASError.SUCCESS;
        }

        /// <summary>Writes one dialing location (the patterns the dialer applies to a number).</summary>
        public static bool SetDialingParameters(string locationID, string locationName, string localPattern, string longDistancePattern,
            string internationalPattern, string localAccess, string longAccess, string interAccess, string flag)
        {
            Trace.WriteLine(string.Format("SetDialingParameters {0} {1} {2} {3} {4} {5} {6} {7} {8}", locationID, locationName,
                localPattern, longDistancePattern, internationalPattern, localAccess, longAccess, interAccess, flag));
            return true;
        }

        /// <summary>Dials the entry's number with its context command (the characters stored in
        /// every second byte of its device data from offset 22), as the given user.</summary>
        public static RASError RasDial(IntPtr dialExtensions, IntPtr phonebookPath, ref RASDIALPARAMS dialParams, uint notifierType, IntPtr notifier, ref IntPtr rasConn)
        {
            Entry entry;
            if (dialParams.szEntryName == null || !phonebook.TryGetValue(dialParams.szEntryName, out entry))
                return RASError.ERROR_CANNOT_FIND_PHONEBOOK_ENTRY;

            ModemApi modem = new ModemApi();
            if (modem.GetPowerStatus() != MODEM_POWER_STATUS.POWER_ON)
                return RASError.ERROR_PORT_NOT_AVAILABLE;
            MODEM_NETWORK_REGISTRATION_STATUS network = modem.GetNetworkRegistrationStatus();
            if (network != MODEM_NETWORK_REGISTRATION_STATUS.REGIST_HOME && network != MODEM_NETWORK_REGISTRATION_STATUS.REGIST_ROAMING)
                return RASError.ERROR_NO_CARRIER;

            string command = "";
            for (int i = 22; i < entry.deviceConfig.Length && entry.deviceConfig[i] != 0; i += 2)
                command += (char)entry.deviceConfig[i];
            Trace.WriteLine(string.Format("RasDial {0} {1} {2} {3}/{4}", entry.properties.szDeviceName, entry.properties.szLocalPhoneNumber,
                command, dialParams.szUserName, dialParams.szPassword));

            rasConn = new IntPtr(++lastConnection);
            connections[rasConn] = notifier;
            Post(notifier, RasConnState.RASCS_OpenPort);
            Post(notifier, RasConnState.RASCS_PortOpened);
            Post(notifier, RasConnState.RASCS_ConnectDevice);
            Post(notifier, RasConnState.RASCS_DeviceConnected);
            Post(notifier, RasConnState.RASCS_Authenticate);
            Post(notifier, RasConnState.RASCS_Authenticated);
            Post(notifier, RasConnState.RASCS_Connected);
            return RASError.SUCCESS;
        }

        public static RASError RasHangUp(IntPtr rasConn)
        {
            IntPtr notifier;
            if (!connections.TryGetValue(rasConn, out notifier)) return RASError.ERROR_INVALID_HANDLE;
            connections.Remove(rasConn);
            Trace.WriteLine("RasHangUp");
            Post(notifier, RasConnState.RASCS_Disconnected);
            return RASError.SUCCESS;
        }

        static void Post(IntPtr notifier, RasConnState state)
        {
            if (notifier == IntPtr.Zero) return;
            Message m = Message.Create(notifier, WM_RASDIALEVENT, new IntPtr((int)state), IntPtr.Zero);
            MessageWindow.PostMessage(ref m);
        }
    }
}
