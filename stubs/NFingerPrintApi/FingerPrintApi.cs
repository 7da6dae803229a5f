// Stand-in for the device's fingerprint reader API (NFingerPrintApi), written from its callers in
// this repository. fingerprint.txt in the device data folder gives the firmware version, the
// fingers already stored under an ID, and the fingers laid on the sensor, one per registration or
// authentication in turn. The sensor reads a laid finger half a second after the start; until then
// (and for good when no finger is left) ReadResult reports the read as pending.
using System;
using System.Collections.Generic;
using System.Globalization;
using DeviceStandIn;

namespace NFingerPrintApi
{
    public enum FPR_RESULT
    {
        FPR_OK = 0,
        FPR_CANNOT_OPEN = 1,
        FPR_NOT_OPENED = 2,
        FPR_PENDING = 3,
        FPR_INVALID_ID = 4,
        FPR_NOT_REGISTERED = 5,
    }

    public enum FPR_CMD
    {
        FPR_READ_REGISTER = 1,
        FPR_READ_AUTHENTICATION = 2,
    }

    public class FingerPrintApi
    {
        const byte ALL_IDS = 0x3A;
        const byte NO_ID = 0xFF;
        static readonly TimeSpan readTime = TimeSpan.FromMilliseconds(500);

        bool opened = false;
        byte version = 0;
        string[] stored = new string[10];
        List<string> laid = new List<string>();
        int next = 0;

        // The read in progress: its command, the ID to register under, and when the sensor reads.
        byte pendingCmd = 0;
        byte pendingId = 0;
        DateTime readAt;

        /// <summary>fingerprint.txt: Firmware=hex byte, ID n=finger (stored), else a laid finger.</summary>
        public FPR_RESULT Open()
        {
            if (opened) return FPR_RESULT.FPR_OK;
            List<string> lines = DeviceData.Lines("fingerprint.txt");
            if (lines.Count == 0) return FPR_RESULT.FPR_CANNOT_OPEN;
            foreach (string line in lines)
            {
                int eq = line.IndexOf('=');
                string key = eq < 0 ? "" : line.Substring(0, eq).Trim();
                string value = eq < 0 ? line : line.Substring(eq + 1).Trim();
                int id;
                if (key == "Firmware")
                    version = byte.Parse(value, NumberStyles.HexNumber);
                else if (key.StartsWith("ID") && int.TryParse(key.Substring(2), out id) && id < stored.Length)
                    stored[id] = value;
                else
                    laid.Add(line);
            }
            opened = true;
            return FPR_RESULT.FPR_OK;
        }

        public FPR_RESULT Close()
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            opened = false;
            pendingCmd = 0;
            return FPR_RESULT.FPR_OK;
        }

        public FPR_RESULT Cancel()
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            pendingCmd = 0;
            return FPR_RESULT.FPR_OK;
        }

        public FPR_RESULT GetFirmwareVersion(ref byte ver)
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            ver = version;
            return FPR_RESULT.FPR_OK;
        }

        public FPR_RESULT GetIdCount(ref byte count)
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            count = 0;
            foreach (string finger in stored)
                if (finger != null) count++;
            return FPR_RESULT.FPR_OK;
        }

        public FPR_RESULT StartRegistration(byte id)
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            if (id >= stored.Length) return FPR_RESULT.FPR_INVALID_ID;
            Start(FPR_CMD.FPR_READ_REGISTER, id);
            return FPR_RESULT.FPR_OK;
        }

        public FPR_RESULT StartAuthentication()
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            Start(FPR_CMD.FPR_READ_AUTHENTICATION, 0);
            return FPR_RESULT.FPR_OK;
        }

        void Start(FPR_CMD cmd, byte id)
        {
            pendingCmd = (byte)cmd;
            pendingId = id;
            readAt = DateTime.UtcNow + readTime;
        }

        /// <summary>FPR_OK once the sensor has read the finger for cmd: id is the ID registered or
        /// found, NO_ID when no stored finger matches; FPR_PENDING before.</summary>
        public FPR_RESULT ReadResult(byte cmd, ref byte id)
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            if (cmd != pendingCmd || DateTime.UtcNow < readAt || next >= laid.Count)
                return FPR_RESULT.FPR_PENDING;
            string finger = laid[next++];
            pendingCmd = 0;
            if (cmd == (byte)FPR_CMD.FPR_READ_REGISTER)
            {
                stored[pendingId] = finger;
                id = pendingId;
            }
            else
            {
                int found = Array.IndexOf(stored, finger);
                id = found < 0 ? NO_ID : (byte)found;
            }
            return FPR_RESULT.FPR_OK;
        }

        /// <summary>Erases the finger stored under id, or every finger for 0x3A.</summary>
        public FPR_RESULT DeRegister(byte id)
        {
            if (!opened) return FPR_RESULT.FPR_NOT_OPENED;
            if (id == ALL_IDS)
            {
                stored = new string[stored.Length];
                return FPR_RESULT.FPR_OK;
            }
            if (id >= stored.Length) return FPR_RESULT.FPR_INVALID_ID;
            if (stored[id] == null) return FPR_RESULT.FPR_NOT_REGISTERED;
            stored[id] = null;
            return FPR_RESULT.FPR_OK;
        }
    }
}
