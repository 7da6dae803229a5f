// Stand-in for the device's system service API (NSysSvcApi), written from its callers in this
// repository. The modules the unit has come from modules.txt in the device data folder.
using System;
using System.Diagnostics;
using System.Reflection;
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
    public enum HW_TYPE_HF { NONE = 0, NO = 0, HW_TYPE_HF_NOT_EXIST = 0, HW_TYPE_HF_EXIST = 1 }
    public enum HW_TYPE_MODEM { NONE = 0, NO = 0, MODEM_NONE = 0, MODEM_TYPE_NONE = 0 }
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

    public class SysSvcApi : IDisposable
    {
        public SysSvcApi()
        {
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
        }
    }
}
