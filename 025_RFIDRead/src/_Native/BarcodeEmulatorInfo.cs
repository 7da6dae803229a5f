/*
 * Gives the path, window class, window title and close command ID of a barcode emulator program.
 * Each value is chosen by Utils.IsWinCE: 40011 or 40001 for the close ID.
 */
namespace _Native
{
	public class BarcodeEmulatorInfo
	{
		// WinCE entire screen, WM small window classname(FindWindow): __DRADERIO__BARCODE__EMULATOR__
		public static string FileName			{ get { return Utils.IsWinCE ? "\\Windows\\DEMO_ScanEmulator.exe" : "\\Program Files\\DRADERIO_DemoApps\\BarcodeEmulatorWM.exe"; } }
		public static string WindowClass	{ get { return Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__"; } }
		public static string WindowTitle	{ get { return Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator"; } }
		public static uint CloseID				{ get { return (uint)(Utils.IsWinCE ? 40011 : 40001); } }  // ID_FILE_EXIT
	}
}
