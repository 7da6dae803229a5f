/*
 * Defines value types whose fields are laid out in declaration order so native camera code can
 * fill them or read them: exposure and saturation ranges, each with a step count, and zoom
 * capability.
 */
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Drawing.Imaging;
namespace NCamApi
{
    #region structs
    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
    public struct stEXPOSURE
    {
        [MarshalAs(UnmanagedType.I4)]
        public int ExposureDefault;
        [MarshalAs(UnmanagedType.I4)]
        public int ExposureMin;
        [MarshalAs(UnmanagedType.I4)]
        public int ExposureMax;
        /// <summary>
        /// ExposureSteps is marshaled as one unsigned byte, so it can only hold step counts from 0
        /// to 255.
        /// </summary>
        [MarshalAs(UnmanagedType.U1)]
        public byte ExposureSteps;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
    public struct stSATURATION
    {
        [MarshalAs(UnmanagedType.I4)]
        public int SaturationDefault;
        [MarshalAs(UnmanagedType.I4)]
        public int SaturationMin;
        [MarshalAs(UnmanagedType.I4)]
        public int SaturationMax;
        [MarshalAs(UnmanagedType.U1)]
        public byte SaturationSteps;
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
    public struct stZOOM_CAPA
    {
        /// <summary>
        /// UnmanagedType.Bool marshals as a four-byte Win32 BOOL, where any nonzero value means
        /// true, not as a one-byte C bool.
        /// </summary>
        [MarshalAs(UnmanagedType.Bool)]
        public bool bZoomSupport;
        [MarshalAs(UnmanagedType.U4)]
        public uint MaxZoom;
        [MarshalAs(UnmanagedType.I4)]
        public int ZoomStep;
    }
    #endregion
}
