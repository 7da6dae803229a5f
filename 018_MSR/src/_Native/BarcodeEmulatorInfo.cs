/*
 * Static properties giving a barcode emulator's executable path, window class, window title and
 * close command ID. Each returns one of two fixed values, chosen by Utils.IsWinCE on every read,
 * with nothing cached.
 */
namespace _Native
{
    public class BarcodeEmulatorInfo
    {
        public static string FileName
        {
            get
            {
                return Utils.IsWinCE ? "\\Windows\\DEMO_ScanEmulator.exe" : "\\Program Files\\DRADERIO_DemoApps\\BarcodeEmulatorWM.exe";
            }
        }

        public static string WindowClass
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__";
            }
        }

        public static string WindowTitle
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator";
            }
        }

        public static uint CloseID
        {
            get
            {
                return (uint)(Utils.IsWinCE ? 40011 : 40001);
            }
        }
    }
}
