/*
 * Supplies the executable path, window class, window title and close command ID of a barcode
 * emulator, each property picking one of two fixed values by Utils.IsWinCE, so callers get the
 * platform's values without branching.
 */
namespace _Native
{
    using System;
    public class BarcodeEmulatorInfo
    {
        public BarcodeEmulatorInfo()
        {
        }

        // get / set ...
        public static string FileName { get { return (Utils.IsWinCE ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe"); } }
        public static string WindowClass { get { return (Utils.IsWinCE ? @"ScanEmul" : @"__DRADERIO__BARCODE__EMULATOR__"); } }
        public static string WindowTitle { get { return (Utils.IsWinCE ? @"ScanEmul" : @"BarcodeEmulator"); } }
        public static UInt32 CloseID { get { return (Utils.IsWinCE ? (UInt32)40011 : (UInt32)40001); } }
    }
}
