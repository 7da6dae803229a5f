namespace _Native
{
	public class BarcodeEmulatorInfo
	{
		/// Windows CE
		/// FileName : "\\Windows\\DEMO_ScanEmulator.exe"
		/// WindowClass : "ScanEmul"
		/// WindowTitle : "ScanEmul"
		/// CloseID : 40011

		/// Windows MOBILE
		/// FileName : "\\Program Files\\DRADERIO_DemoApps\\BarcodeEmulatorWM.exe"
		/// WindowClass : "__DRADERIO__BARCODE__EMULATOR__"
		/// WindowTitle : "BarcodeEmulator"
		/// CloseID : 40001
		
		public static string FileName
		{
			get
			{
				// Each property picks between the Windows CE and Windows Mobile values shown in
				// the comment above.
				return (Utils.IsWinCE ? "\\Windows\\DEMO_ScanEmulator.exe" : "\\Program Files\\DRADERIO_DemoApps\\BarcodeEmulatorWM.exe");
			}
		}

		public static string WindowClass
		{
			get
			{
				return (Utils.IsWinCE ? "ScanEmul" : "__DRADERIO__BARCODE__EMULATOR__");
			}
		}

		public static string WindowTitle
		{
			get
			{
				return (Utils.IsWinCE ? "ScanEmul" : "BarcodeEmulator");
			}
		}

		public static uint CloseID
		{
			get
			{
				// Command ID of the emulator's close command, sent as WM_COMMAND.
				return (Utils.IsWinCE ? (uint)40011 : (uint)40001);
			}
		}
	}
}
