// Stand-in for the Windows CE dial-up service (RAS) that 016 and 017 reach as _Native.RAS,
// written from their callers in this repository. It keeps the phonebook entries it is given in
// phonebook.txt in the device data folder, as the device keeps them across restarts (the file's
// first line says its format), and dials an entry only through a powered modem that the network
// has registered. An asynchronous dial reports its progress by posting WM_RASDIALEVENT (0xCCCD,
// wParam the connection state) to the notifier window, a state every third of a second, ending in
// RASCS_Connected about two seconds after the dial; a hang-up posts RASCS_Disconnected, and no
// state of its dial comes after it.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using DeviceStandIn;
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

        const string PhonebookFormat = "# <entry name>|<device type>|<device name>|<country code>|<area code>|<phone number>|"
            + "<options>|<net protocols>|<framing protocol>|<device data size>|<device data, hex, less its trailing zero bytes>";

        /// <summary>Guards phonebook.txt while it is read or written.</summary>
        static readonly object phonebook = new object();
        /// <summary>The notifier window of each connection not hung up yet.</summary>
        static readonly Dictionary<IntPtr, IntPtr> connections = new Dictionary<IntPtr, IntPtr>();
        static int lastConnection = 0;
        /// <summary>The states a dial goes through, a third of a second apart.</summary>
        static readonly RasConnState[] dialling = { RasConnState.RASCS_OpenPort, RasConnState.RASCS_PortOpened,
            RasConnState.RASCS_ConnectDevice, RasConnState.RASCS_DeviceConnected, RasConnState.RASCS_Authenticate,
            RasConnState.RASCS_Authenticated, RasConnState.RASCS_Connected };

        /// <summary>The entries of phonebook.txt, by name.</summary>
        static Dictionary<string, Entry> Entries()
        {
            Dictionary<string, Entry> entries = new Dictionary<string, Entry>();
            foreach (string line in DeviceData.Lines("phonebook.txt"))
            {
                string[] f = line.Split('|');
                if (f.Length != 11) continue;
                Entry entry = new Entry();
                entry.properties.szDeviceType = f[1];
                entry.properties.szDeviceName = f[2];
                entry.properties.dwCountryCode = int.Parse(f[3]);
                entry.properties.szAreaCode = f[4];
                entry.properties.szLocalPhoneNumber = f[5];
                entry.properties.dwfOptions = int.Parse(f[6]);
                entry.properties.dwfNetProtocols = int.Parse(f[7]);
                entry.properties.dwFramingProtocol = uint.Parse(f[8]);
                entry.deviceConfig = new byte[int.Parse(f[9])];
                for (int i = 0; i < f[10].Length / 2; i++)
                    entry.deviceConfig[i] = Convert.ToByte(f[10].Substring(2 * i, 2), 16);
                entries[f[0]] = entry;
            }
            return entries;
        }

        /// <summary>Writes the entries to phonebook.txt, after the line that says its format.</summary>
        static void Save(Dictionary<string, Entry> entries)
        {
            List<string> lines = new List<string>();
            lines.Add(PhonebookFormat);
            foreach (KeyValuePair<string, Entry> named in entries)
            {
                RASENTRY p = named.Value.properties;
                byte[] data = named.Value.deviceConfig;
                int used = data.Length;
                while (used > 0 && data[used - 1] == 0) used--;
                lines.Add(string.Join("|", new string[] { named.Key, p.szDeviceType, p.szDeviceName, p.dwCountryCode.ToString(),
                    p.szAreaCode, p.szLocalPhoneNumber, p.dwfOptions.ToString(), p.dwfNetProtocols.ToString(),
                    p.dwFramingProtocol.ToString(), data.Length.ToString(), BitConverter.ToString(data, 0, used).Replace("-", "") }));
            }
            File.WriteAllLines(DeviceData.PathOf("phonebook.txt"), lines.ToArray());
        }

        /// <summary>SUCCESS when the name is valid and no entry has it yet.</summary>
        public static RASError RasValidateEntryName(string phonebookPath, string entryName)
        {
            // Only a null or empty name is refused here. The Windows CE RasValidateEntryName also
            // returns ERROR_INVALID_NAME for a name whose format it does not accept.
            if (string.IsNullOrEmpty(entryName)) return RASError.ERROR_INVALID_NAME;
            lock (phonebook) return Entries().ContainsKey(entryName) ? RASError.ERROR_ALREADY_EXISTS : RASError.SUCCESS;
        }

        public static RASError RasGetEntryProperties(string phonebookPath, string entryName, ref RASENTRY rasEntry, ref int cbEntry, byte[] deviceConfig, ref int cbDeviceConfig)
        {
            Entry entry;
            lock (phonebook) if (entryName == null || !Entries().TryGetValue(entryName, out entry)) return RASError.ERROR_CANNOT_FIND_PHONEBOOK_ENTRY;
            // cbEntry is neither checked nor set, and dwSize is only copied back from the caller.
            // A device-data buffer that is too small gets what fits, with cbDeviceConfig set to
            // the full size. The Windows CE function returns ERROR_BUFFER_TOO_SMALL instead when a
            // buffer is too small.
            entry.properties.dwSize = rasEntry.dwSize;
            rasEntry = entry.properties;
            Array.Copy(entry.deviceConfig, deviceConfig, Math.Min(cbDeviceConfig, entry.deviceConfig.Length));
            cbDeviceConfig = entry.deviceConfig.Length;
            return RASError.SUCCESS;
        }

        public static RASError RasSetEntryProperties(string phonebookPath, string entryName, ref RASENTRY rasEntry, int cbEntry, byte[] deviceConfig, int cbDeviceConfig)
        {
            if (string.IsNullOrEmpty(entryName)) return RASError.ERROR_INVALID_NAME;
            // The entry is stored as given, with no check of dwSize, cbEntry or its fields. The
            // Windows CE function rejects an invalid dwSize.
            Entry entry = new Entry();
            entry.properties = rasEntry;
            entry.deviceConfig = new byte[cbDeviceConfig];
            Array.Copy(deviceConfig, entry.deviceConfig, cbDeviceConfig);
            lock (phonebook)
            {
                Dictionary<string, Entry> entries = Entries();
                entries[entryName] = entry;
                Save(entries);
            }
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
            lock (phonebook)
                if (dialParams.szEntryName == null || !Entries().TryGetValue(dialParams.szEntryName, out entry))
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

            IntPtr connection = rasConn = new IntPtr(Interlocked.Increment(ref lastConnection));
            lock (connections) connections[connection] = notifier;
            // notifierType is ignored here, and any non-zero notifier is taken as a window handle.
            // Windows CE reads a notifier as a window only when notifierType is 0xFFFFFFFF. With
            // no notifier this returns at once as if connected, while the real RasDial then dials
            // synchronously and returns only when the dial has finished.
            if (notifier == IntPtr.Zero) return RASError.SUCCESS;
            Thread dial = new Thread(delegate()
            {
                foreach (RasConnState state in dialling)
                {
                    lock (connections)
                    {
                        if (!connections.ContainsKey(connection)) return;
                        Post(notifier, state);
                    }
                    if (state != RasConnState.RASCS_Connected) Thread.Sleep(333);
                }
            });
            dial.IsBackground = true;
            dial.Start();
            return RASError.SUCCESS;
        }

        public static RASError RasHangUp(IntPtr rasConn)
        {
            IntPtr notifier;
            lock (connections)
            {
                if (!connections.TryGetValue(rasConn, out notifier)) return RASError.ERROR_INVALID_HANDLE;
                connections.Remove(rasConn);
                Trace.WriteLine("RasHangUp");
                Post(notifier, RasConnState.RASCS_Disconnected);
            }
            return RASError.SUCCESS;
        }

        static void Post(IntPtr notifier, RasConnState state)
        {
            if (notifier == IntPtr.Zero) return;
            // lParam is always zero here, so no dial reports an error through this message.
            // Windows CE puts a failing dial's error code in lParam.
            Message m = Message.Create(notifier, WM_RASDIALEVENT, new IntPtr((int)state), IntPtr.Zero);
            MessageWindow.PostMessage(ref m);
        }
    }
}
