namespace _Native
{
    public class BarcodeEmulatorInfo
    {
        //These should return path using \\ Program Files or \\ Windows folder, depending on Pocket PC or Windows CE.
        public static string FileName
        {
            // Windows CE devices get the emulator under \Windows and all others under \Program
            // Files, so a new OS check must update every property here together.
            get { return (Utils.IsWinCE) ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe"; }
        }
        public static string WindowClass
        {
            get { return (Utils.IsWinCE) ? @"ScanEmul" : @"__DRADERIO__BARCODE__EMULATOR__"; }
        }
        public static string WindowTitle
        {
            get { return (Utils.IsWinCE) ? @"ScanEmul" : @"BarcodeEmulator"; }
        }

        public static uint CloseID
        {
            // Command ID sent with WM_COMMAND to close the emulator; each OS build uses a
            // different value.
            get { return (uint)((Utils.IsWinCE) ? 40011 : 40001); }
        }

    }
}
