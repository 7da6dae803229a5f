namespace _Native
{
    /// <summary>
    /// Describes how to locate and close the barcode emulator, with separate values for Windows CE
    /// and Windows Mobile chosen by Utils.IsWinCE.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        /// <summary>
        /// Retrieve the barcode Emulator file path.
        /// </summary>
        public static string FileName
        {
            get
            {
                return Utils.IsWinCE ? @"\Windows\DEMO_ScanEmulator.exe" : @"\Program Files\DRADERIO_DemoApps\BarcodeEmulatorWM.exe";
            }
        }

        /// <summary>
        /// return the Barcode Emulator window class name
        /// </summary>
        public static string WindowClass
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__";
            }
        }

        /// <summary>
        /// return the Barcode Emulator window title
        /// </summary>
        public static string WindowTitle
        {
            get
            {
                return Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator";
            }
        }

        /// <summary>
        /// return the Barcode Emulator close command id
        /// </summary>
        public static uint CloseID
        {
            get
            {
                // Command id sent with WM_COMMAND to the emulator window so it shuts itself down;
                // each platform's emulator expects its own id.
                return (uint)(Utils.IsWinCE ? 40011 : 40001);
            }
        }

    }
}
