/*
 * Provides native helpers that call coredll.dll exports through P/Invoke for window lookup and
 * messaging, sound playback and kernel IOCTLs. BarcodeEmulatorInfo picks a file path, window
 * class, window title and command ID for an emulator program, according to Utils.IsWinCE.
 * setGpsPower and isFnKeyDown each marshal a COMMONCTL struct into unmanaged memory and pass it to
 * KernelIoControl. Both use the same IOCTL code built by CTL_CODE, and the ComIoctl field chooses
 * the operation. On the non-CE branch, isFnKeyDown asks a keyboard SDK DLL instead.
 */
using System;
using System.Runtime.InteropServices;

namespace _Native
{
    /// <summary>
    /// Every property returns one of two constants chosen by Utils.IsWinCE, so values read together
    /// always match the same platform.
    /// </summary>
    public class BarcodeEmulatorInfo
    {
        public static string FileName
        {
            get
            {
                if (Utils.IsWinCE)
                    return "\\Windows\\DEMO_ScanEmulator.exe";
                return "\\Program Files\\DRADERIO_DemoApps\\BarcodeEmulatorWM.exe";
            }
            
        }
        public static string WindowClass
        {
            get
            {
                if (Utils.IsWinCE)
                    return "ScanEmul";
                return "__DRADERIO__BARCODE__EMULATOR__";
            }

        }
        public static string WindowTitle
        {
            get
            {
                if (Utils.IsWinCE)
                    return "ScanEmul";
                return "BarcodeEmulator";
            }
            
        }
        public static uint CloseID
        {
            get
            {
                if (Utils.IsWinCE)
                    return 40011; //IDM_FILE_QUIT
                return 40001; //IDM_FILE_QUIT - index 40001
            }
            
        }

    }
    public class Utils
    {     
             
        /// <summary>
        /// These are standard Win32 message numbers that can be passed as SendMessage's Msg
        /// argument.
        /// </summary>
        public const uint WM_DESTROY    = 0x0002;
        public const uint WM_CLOSE      = 0x0010;
        public const uint WM_QUIT       = 0x0012;
        public const uint WM_COMMAND    = 0x0111;
        public const string NETCF_WND_CLASS_NAME = "#NETCF_AGL_BASE_";

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern IntPtr SendMessage(IntPtr hWnd, uint Msg, uint wParam, uint lParam);

        /// <summary>
        /// Binds explicitly to the Unicode FindWindowW export.
        /// </summary>
        [DllImport("coredll.dll", EntryPoint = "FindWindowW", SetLastError = true)]
        public static extern IntPtr FindWindow(string lpClassName,  string lpWindowName);

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern Boolean SetForegroundWindow(IntPtr hWnd);

        [DllImport("coredll.dll", SetLastError = true)]
        public static extern Boolean ShowWindow(IntPtr hWnd, int nCmdShow);



        [DllImport("coredll.dll", SetLastError = true)]
        public static extern int PlaySound(string szSound, IntPtr hModule, int flags);

        /// <summary>
        /// Starts playing a sound file asynchronously (SND_FILENAME | SND_ASYNC = 0x20001) and
        /// returns without waiting for it to finish. Any non-positive native result becomes false.
        /// </summary>
        public static bool PlaySound(string szSound)
        {
            const int SND_FILENAME = 0x00020000;
            const int SND_ASYNC = 0x00000001;

            int retVal = PlaySound(szSound, IntPtr.Zero, SND_FILENAME | SND_ASYNC);
            if (retVal <= 0)
                return false;
            return true;

        }
        /// <summary>
        /// Determines if program is running on a Windows CE device
        /// </summary>
        public static bool IsWinCE
        {
            get
            {
                // Any minor version other than 2 is treated as Windows CE.
                if (Environment.OSVersion.Version.Minor == 2)
                    return false;
                return true;
            }

            
        }

        // The CTL_CODE macro constructs the IOCTL code numbers
        private const uint FILE_DEVICE_HAL = 0x00000101;

        private const uint KERNEL_COMMON = 0xFC8;
        private const uint METHOD_BUFFERED = 0;
        private const uint FILE_ANY_ACCESS = 0;

        /// <summary>
        /// Packs the fields as DeviceType&lt;&lt;16 | Access&lt;&lt;14 | Function&lt;&lt;2 |
        /// Method. With the constants used here, 0x101&lt;&lt;16 = 0x01010000 and 0xFC8&lt;&lt;2 =
        /// 0x3F20, giving 0x01013F20, and setGpsPower and isFnKeyDown both use this same code.
        /// </summary>
        private static uint CTL_CODE(uint DeviceType, uint Function, uint Method, uint Access)
        {
            return ((DeviceType) << 16) | ((Access) << 14) | ((Function) << 2) | (Method) ;
        }
        public static bool setGpsPower(bool Enabled)
        {
            IntPtr inBuf = IntPtr.Zero;
            int bytesReturned = 0;
            bool result = false;
            uint IOCTLCODE = CTL_CODE(FILE_DEVICE_HAL, KERNEL_COMMON, METHOD_BUFFERED, FILE_ANY_ACCESS);

            // The parameters to the IOCTL.
            COMMONCTL control = new COMMONCTL();
            control.ComIoctl = 2; // GPS
            // dwInBuf carries the requested state as 1 or 0, while dwOutBuf stays 0 and no output
            // buffer is passed.
            control.dwInBuf = (uint)(Enabled ? 1:0);

            // The struct is copied into unmanaged memory so the kernel call receives a raw pointer
            // along with its 12-byte size. The block is freed straight after the call returns.
            inBuf = Marshal.AllocHGlobal(Marshal.SizeOf(control));
            Marshal.StructureToPtr(control, inBuf, false);

            result = KernelIoControl(IOCTLCODE, inBuf, (uint)Marshal.SizeOf(control),
                                 IntPtr.Zero, 0, ref bytesReturned);

            Marshal.FreeHGlobal(inBuf);


            // Returns KernelIoControl's own success flag; bytesReturned is never inspected.
            return result;
        }
        /// <summary>
        /// Three 32-bit fields are laid out in declaration order, 12 bytes in all. The field order
        /// must stay as it is, because the marshalled bytes are read by position.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
        private struct COMMONCTL
        {
            public int ComIoctl;
            public uint dwInBuf;
            public uint dwOutBuf;
        }


      [DllImport("coredll.dll", SetLastError = true)]
      public static extern bool KernelIoControl(uint dwIoControlCode, IntPtr inBuf, uint inBufSize,
                                       IntPtr outBuf, int outBufSize, ref int bytesReturned);

      /// <summary>
      /// isFnKeyDown treats any return value other than 1 as failure and reports the key as up.
      /// </summary>
      [DllImport("AT320ComSDK.dll", SetLastError = true)]
      private static extern int KbdGetFunKey(ref bool pKey);
      public static bool isFnKeyDown
      {
          get
          {
              bool bReturn = false;
              if (!IsWinCE)
              {
                  // The P/Invoke call can throw, for example DllNotFoundException or
                  // EntryPointNotFoundException when the DLL or export is absent, and any
                  // exception yields false.
                  try
                  {
                      int lResult = KbdGetFunKey(ref bReturn);
                      if (lResult != 1)
                      {
                          bReturn = false;
                      }
                  }
                  catch (Exception)
                  {
                      bReturn = false;
                  }
              }
              else
              {
                  // The parameters to the IOCTL.
                  COMMONCTL control = new COMMONCTL();
                  uint IOCTLCODE = CTL_CODE(FILE_DEVICE_HAL, KERNEL_COMMON, METHOD_BUFFERED, FILE_ANY_ACCESS);
                  int bytesReturned = 0;

                  // ComIoctl 0 turns the same IOCTL code into a state query instead of the GPS
                  // power command.
                  control.ComIoctl = 0; // SYSHOOK_STATE
                  IntPtr inBuf = Marshal.AllocHGlobal(Marshal.SizeOf(control));
                  Marshal.StructureToPtr(control, inBuf, false);

                  if (!KernelIoControl(
                    IOCTLCODE,
                    inBuf, (uint)Marshal.SizeOf(control),
                    IntPtr.Zero, 0, ref bytesReturned))
                  {
                      bReturn = false;
                  }

                  // No output buffer is passed, so the key state is read back from dwOutBuf in the
                  // input block before it is freed. A value of 1 means the key is down; any other
                  // value means up.
                  control = (COMMONCTL)Marshal.PtrToStructure(inBuf, control.GetType());
                  Marshal.FreeHGlobal(inBuf);

                  if (control.dwOutBuf == 1)
                      bReturn = true;
                  else
                      bReturn= false;
              }
              return bReturn;
          }
      }

    }

}
