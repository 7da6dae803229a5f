// Stand-in for the device's system service API (NSysSvcApi), written from its callers in this
// repository. The modules the unit has come from modules.txt in the device data folder, its
// settings from settings.txt (a setting written goes back to its line there, as the device keeps
// it), and power-button presses from power-button.txt.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using DeviceStandIn;

namespace NSysSvcApi
{
    public enum SYSSVC_RESULT
    {
        SUCCESS = 0,
        SYSSVC_NO_ERROR = 0,
        SYSSVC_SUCCESS = 0,
        SYSSVC_RESULT_SUCCESS = 0,
        SYSSVC_ERROR = 1,
        SYSSVC_RESULT_EFAIL = 1,
        INTERNAL_ERROR = 2,
    }

    public enum HW_TYPE_BARCODE
    {
        NONE = 0,
        NO = 0,
        HW_TYPE_BARCODE_NONE = 0,
        HW_TYPE_BARCODE_2D_1 = 1,
        BARCODE_MOTO_2D = 1,
        HW_TYPE_BARCODE_2D_2 = 2,
        BARCODE_NEWLAND_2D = 2,
        BARCODE_CAMERA = 3,
        BARCODE_CAMERA_IMAGE = 4,
    }

    public enum HW_TYPE_BLUETOOTH { NONE = 0, NO = 0 }
    public enum HW_TYPE_CAM { NONE = 0, NO = 0, HW_TYPE_CAM_NOCAM = 0 }
    public enum HW_TYPE_FINGERPRINT { NONE = 0, NO = 0, HW_TYPE_NONE = 0 }
    public enum HW_TYPE_GPS { NONE = 0, NO = 0 }
    public enum HW_TYPE_HF { NONE = 0, NO = 0, HW_TYPE_HF_NOT_EXIST = 0 }
    /// <summary>016's names (MODEM_TYPE_...) and 017's share a value where both parts set up the
    /// same RAS device and number for them.</summary>
    public enum HW_TYPE_MODEM
    {
        NONE = 0, NO = 0, MODEM_NONE = 0, MODEM_TYPE_NONE = 0,
        MODEM_TYPE_CDMA = 1,
        MODEM_TYPE_EVDO = 2, MODEM_CDMA_EVDO_QUALCOMM = 2,
        MODEM_TYPE_HYPERS_DPC = 3, MODEM_CDMA_EVDO_SAMSUNG = 3,
        MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340 = 4, MODEM_UMTS_HSDPA_WSHDA_PHH = 4,
        MODEM_TYPE_HSDPA_QUALCOM_GOBI = 5, MODEM_CDMA_EVDO_GOBI_PHH = 5,
        MODEM_TYPE_HSDPA_QUALCOM_LTE_MDM9x25 = 6, MODEM_CDMA_EVDO_SIERRA_WIRELESS = 6,
        MODEM_TYPE_HSDPA_QUALCOM_LTE_SPYDER = 7, MODEM_GSM_CDMA_WSHDA_PHH = 7,
        MODEM_TYPE_LTE_SQN3330 = 8, MODEM_GOBI2K_THROUGHPUT = 8,
        MODEM_TYPE_HSDPA_HuaWei_EM820U = 9,
        MODEM_TYPE_LTE_QUALCOM_MDM9x25 = 10,
        MODEM_TYPE_MAX = 11,
    }
    public enum HW_TYPE_MSR { NONE = 0, NO = 0 }
    public enum HW_TYPE_PRINTER { NONE = 0, NO = 0 }
    public enum HW_TYPE_SMARTCARD { NONE = 0, NO = 0, NO_TYPE = 0 }
    public enum HW_TYPE_UHF { NONE = 0, NO = 0, UHF_NO_EXIST = 0 }
    public enum HW_TYPE_WLAN { NONE = 0, NO = 0 }

    public struct HW_OPTIONS
    {
        public HW_TYPE_BARCODE Barcode;
        public HW_TYPE_BLUETOOTH Bluetooth;
        public HW_TYPE_CAM Camera;
        public HW_TYPE_FINGERPRINT FingerPrint;
        public HW_TYPE_GPS GPS;
        public HW_TYPE_HF HF;
        public HW_TYPE_MODEM Modem;
        public HW_TYPE_MSR MSR;
        public HW_TYPE_PRINTER Printer;
        public HW_TYPE_SMARTCARD SmartCard;
        public HW_TYPE_UHF UHF;
        public HW_TYPE_WLAN WLAN;
    }

    public enum KBD_STATUS
    {
        KEY_LOWER_CASE = 0,
        LCASE = 0,
        KEY_NUMERIC = 1,
        NUMERIC = 1,
        KEY_UPPER_CASE = 2,
        UCASE = 2,
    }

    public class SysSvcApi : IDisposable
    {
        public delegate void SleepWakeupNotifyCALLBACK(bool enterSleep);

        /// <summary>Guards settings.txt while it is read or written.</summary>
        static readonly object file = new object();
        /// <summary>The service objects that have sleep/wake notifications on.</summary>
        static readonly List<SysSvcApi> notified = new List<SysSvcApi>();

        SleepWakeupNotifyCALLBACK notify = null;
        SynchronizationContext notifyContext = null;
        readonly List<Timer> presses = new List<Timer>();

        public SysSvcApi()
        {
        }

        /// <summary>The unit's settings as settings.txt holds them now.</summary>
        static Dictionary<string, string> Settings
        {
            get
            {
                lock (file)
                {
                    Dictionary<string, string> settings = new Dictionary<string, string>();
                    foreach (string line in DeviceData.Lines("settings.txt"))
                    {
                        int eq = line.IndexOf('=');
                        if (eq > 0) settings[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
                    }
                    return settings;
                }
            }
        }

        /// <summary>Reads a setting; a setting the unit does not list fails.</summary>
        static SYSSVC_RESULT Read<T>(string name, ref T value)
        {
            string text;
            if (!Settings.TryGetValue(name, out text)) return SYSSVC_RESULT.SYSSVC_ERROR;
            value = typeof(T).IsEnum ? (T)Enum.Parse(typeof(T), text) : (T)Convert.ChangeType(text, typeof(T));
            return SYSSVC_RESULT.SUCCESS;
        }

        /// <summary>Writes a setting the unit lists into its line of settings.txt; the other
        /// lines stay as they are.</summary>
        static SYSSVC_RESULT Write(string name, object value)
        {
            lock (file)
            {
                if (!Settings.ContainsKey(name)) return SYSSVC_RESULT.SYSSVC_ERROR;
                string[] lines = File.ReadAllLines(DeviceData.PathOf("settings.txt"));
                int at = Array.FindLastIndex(lines, delegate(string line)
                {
                    int eq = line.IndexOf('=');
                    return !line.TrimStart().StartsWith("#") && eq > 0 && line.Substring(0, eq).Trim() == name;
                });
                lines[at] = name + "=" + value;
                File.WriteAllLines(DeviceData.PathOf("settings.txt"), lines);
            }
            Trace.WriteLine(name + " " + value);
            return SYSSVC_RESULT.SUCCESS;
        }

        public string DeviceID
        {
            get { string id = ""; Read("DeviceID", ref id); return id; }
        }

        public SYSSVC_RESULT GetWirelessDevicesPowerState(int device, ref int state)
        {
            return Read("Wireless" + device, ref state);
        }

        public SYSSVC_RESULT SetWirelessDevicesPowerState(int device, int state)
        {
            return Write("Wireless" + device, state);
        }

        public SYSSVC_RESULT GetKBDStatus(ref KBD_STATUS status)
        {
            return Read("KBD", ref status);
        }

        public SYSSVC_RESULT SetKBDStatus(KBD_STATUS status)
        {
            return Write("KBD", status);
        }

        // The power source: 0 on battery, 1 on external power.
        public SYSSVC_RESULT SuspendReadTimeoutValue(byte mode, ref ushort seconds)
        {
            return Read("Suspend" + mode, ref seconds);
        }

        public SYSSVC_RESULT SuspendWriteTimeoutValue(byte mode, ushort seconds)
        {
            return Write("Suspend" + mode, seconds);
        }

        public SYSSVC_RESULT BacklightReadTimeoutValue(byte mode, ref ushort seconds)
        {
            return Read("Backlight" + mode, ref seconds);
        }

        public SYSSVC_RESULT BacklightWriteTimeoutValue(byte mode, ushort seconds)
        {
            return Write("Backlight" + mode, seconds);
        }

        public SYSSVC_RESULT BacklightReadBrightness(byte mode, ref ushort brightness)
        {
            return Read("Brightness" + mode, ref brightness);
        }

        public SYSSVC_RESULT BacklightWriteBrightness(byte mode, ushort brightness)
        {
            return Write("Brightness" + mode, brightness);
        }

        public SYSSVC_RESULT EnableFlashLight(bool enable)
        {
            Trace.WriteLine("EnableFlashLight " + enable);
            return SYSSVC_RESULT.SUCCESS;
        }

        public SYSSVC_RESULT SoftReset()
        {
            Trace.WriteLine("SoftReset");
            return SYSSVC_RESULT.SUCCESS;
        }

        /// <summary>The unit suspends and wakes again: every program with notifications on gets
        /// the sleep and then the wake notification.</summary>
        public SYSSVC_RESULT EnterSuspendState()
        {
            Trace.WriteLine("EnterSuspendState");
            List<SysSvcApi> all;
            lock (notified) all = new List<SysSvcApi>(notified);
            foreach (SysSvcApi service in all) service.Suspend();
            return SYSSVC_RESULT.SUCCESS;
        }

        /// <summary>Turns notifications on; each line of power-button.txt is a press of the power
        /// button that many milliseconds later, which suspends and wakes the unit.</summary>
        public SYSSVC_RESULT SleepWakeupNotificationSet(SleepWakeupNotifyCALLBACK proc)
        {
            SleepWakeupNotificationReset();
            notify = proc;
            notifyContext = SynchronizationContext.Current;
            lock (notified) notified.Add(this);
            foreach (string line in DeviceData.Lines("power-button.txt"))
                presses.Add(new Timer(delegate { Suspend(); }, null, int.Parse(line), Timeout.Infinite));
            return SYSSVC_RESULT.SUCCESS;
        }

        public SYSSVC_RESULT SleepWakeupNotificationReset()
        {
            lock (notified) notified.Remove(this);
            foreach (Timer press in presses) press.Dispose();
            presses.Clear();
            notify = null;
            return SYSSVC_RESULT.SUCCESS;
        }

        /// <summary>Raises sleep, then wake, on the thread that turned notifications on.</summary>
        void Suspend()
        {
            SleepWakeupNotifyCALLBACK proc = notify;
            if (proc == null) return;
            SendOrPostCallback raise = delegate(object enterSleep) { if (notify == proc) proc((bool)enterSleep); };
            if (notifyContext != null)
            {
                notifyContext.Post(raise, true);
                notifyContext.Post(raise, false);
            }
            else
                ThreadPool.QueueUserWorkItem(delegate { raise(true); raise(false); });
        }

        /// <summary>Each line of modules.txt, Field=Member (or a number), sets one field.</summary>
        public SYSSVC_RESULT GetHardwareOptions(ref HW_OPTIONS options)
        {
            object boxed = new HW_OPTIONS();
            foreach (string line in DeviceData.Lines("modules.txt"))
            {
                int eq = line.IndexOf('=');
                if (eq < 0) continue;
                FieldInfo field = typeof(HW_OPTIONS).GetField(line.Substring(0, eq).Trim());
                if (field == null) continue;
                field.SetValue(boxed, Enum.Parse(field.FieldType, line.Substring(eq + 1).Trim()));
            }
            options = (HW_OPTIONS)boxed;
            return SYSSVC_RESULT.SUCCESS;
        }

        public SYSSVC_RESULT SetVibratorEnable(bool enable)
        {
            Trace.WriteLine("SetVibratorEnable " + enable);
            return SYSSVC_RESULT.SUCCESS;
        }

        public void Dispose()
        {
            SleepWakeupNotificationReset();
        }
    }
}
