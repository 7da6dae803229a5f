/*
 * Returns, per platform, the executable path, window class, window title and close command ID of
 * an emulator program. Each property picks its first value when Utils.IsWinCE is true, which holds
 * unless the OS minor version is 2.
 */
namespace _Native
{
    public class BarcodeEmulatorInfo
    {
        static public string FileName
        {
            get
            {
                return Utils.IsWinCE ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe";
            }
        }

        static public string WindowClass
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__";
            }
        }

        static public string WindowTitle
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator";
            }
        }

        static public uint CloseID
        {
            get
            {
                return (uint)(Utils.IsWinCE ? 40011 : 40001);
            }
        }
    }
}
