/*
 * Exposes a native reader library to .NET through platform invoke. Each public method forwards its
 * arguments to exactly one native export in the same DLL and hands the HF_RESULT code back without
 * checking it, so failures show up as codes rather than exceptions. Text results come back through
 * caller-supplied StringBuilder buffers. The class keeps no fields, so any state such as whether
 * the device is open lives only in the native library and is shared by every instance. The
 * AppendCardType getter is the one member with its own logic: it reduces failure codes and
 * exceptions to false.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;


namespace NRfid1356Api
{
    /// <summary>
    /// Result codes returned by the native exports; the numeric values must stay equal to the
    /// integers the native library returns, because the return value is marshalled straight into
    /// this enum.
    /// </summary>
    public enum HF_RESULT
    {
        HF_RESULT_SUCCESS = 0,
        HF_RESULT_INVALID_ARGS = 1,
        HF_RESULT_OUTOFMEMORY = 2,
        HF_RESULT_UNSUPPORTED = 3,//不支持
        HF_RESULT_ALREADY_OPENED = 4,
        HF_RESULT_NOT_OPEND = 5,
        HF_RESULT_FAILURE = 6,//API执行失败
        HF_RESULT_INVALID_DEVICE = 7,//设备无效
        /// <summary>
        /// RESULT_SUCCESS and RESULT_FAIL are aliases with the same numbers as HF_RESULT_SUCCESS
        /// (0) and HF_RESULT_FAILURE (6). A switch cannot list both names of a pair as separate
        /// cases, and ToString on 0 or 6 may print either name.
        /// </summary>
        RESULT_SUCCESS = HF_RESULT_SUCCESS,
        RESULT_FAIL = HF_RESULT_FAILURE,
    }


    /// <summary>
    /// Holds no instance data, so creating several instances does not give several devices; they
    /// all drive the same native state.
    /// </summary>
    public class Rfid1356Api
    {
        /// <summary>
        /// The DLL is located through the normal library search only when the first extern method
        /// is called, so a missing DLL or export raises DllNotFoundException or
        /// EntryPointNotFoundException at that call, not at construction. Every import uses
        /// CharSet.Unicode, so string and StringBuilder arguments cross as UTF-16 wide-character
        /// pointers. SetLastError lets Marshal.GetLastWin32Error be read right after a call.
        /// </summary>
        const string sDllName = "CRfid1356Api.dll";

        //打开设备
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Open();

        //关闭设备
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Close();

        //查询设备是否已经开启
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern bool Rfid1356IsOpen();

        //关闭射频信号（要使用寻找射频卡及密钥相关功能时关闭自动寻卡功能，使用完成后在打开自动寻卡功能）
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356AntennaOff();

        //读取射频读写器固件版本号
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356ReadFirmwareVersion(StringBuilder sVersion);

        //Mifare卡片UID号
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareReadUid(StringBuilder sUid);
        //读取Mifare卡片块
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareReadBlock(string sBlock, string sKeyType, string sKeySet, StringBuilder sReadData);
        //写入卡片块
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareWriteBlock(string sBlock, string sKeyType, string sKeySet, string sWriteData);
        //装载密钥（密钥放入读卡器内存）
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareKeyLoad(string sBlock, string sKeyType, string sKeySet, string sKey);
        //递增加值
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareIncrement(string sBlock, string sKeyType, string sKeySet, uint nValue);
        //递减减值
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareDecrement(string sBlock, string sKeyType, string sKeySet, uint nValue);

        //Ultra块读
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareUltraReadBlock(string sTagNum, string sBlock, string sReadNum, StringBuilder sReadData);
        //Ultra块写
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356MifareUltraWriteBlock(string sTagNum, string sBlock, string sWriteData);

        //ISO15693获取UID
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693ReadUid(StringBuilder sUid);
        //ISO15693读取标签块
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693ReadBlock(string sBlock, string sReadCount, StringBuilder sReadData);
        //ISO15693写入块数据
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693WriteBlock(string sBlock, string sWriteData);
        //ISO15693锁定块
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693LockBlock(string sBlock);

        //ISO15693读AFI数据
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693ReadAfi(StringBuilder sData, StringBuilder sAfi);
        //ISO15693写AFI数据
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693WriteAfi(string sAfi);
        //ISO15693锁定AFI块
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693LockAfi();

        //ISO15693写DSF ID数据
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693WriteDsfid(string sDsfid);
        //ISO15693锁定DSF ID块
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso15693LockDsfid();

        //ISO14443A COS指令--标准
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso14443APDU(string SendData, StringBuilder ResultData);

        //ISO14443A COS指令--Hx
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356Iso14443APDU_Hx(string SendData, StringBuilder ResultData);

        //追加卡片类型功能状态读取
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356GetAppendCardType(ref bool Enable);

        //追加卡片类型功能状态写入
        [DllImport(sDllName, CharSet = CharSet.Unicode, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
        internal static extern HF_RESULT Rfid1356SetAppendCardType(bool Enable);
        #region 对外接口

        /// <summary>
        /// Does nothing and touches no native code; Open must still be called separately.
        /// </summary>
        public Rfid1356Api()
        {

        }
        //打开设备
        public HF_RESULT Open()
        {
            // The code is returned as is; callers must compare it with HF_RESULT_SUCCESS
            // themselves.
            return Rfid1356Open();
        }

        //关闭设备
        public HF_RESULT Close()
        {
            return Rfid1356Close();
        }

        //查询设备是否已经开启
        public bool IsOpen()
        {
            // A bool return is marshalled by default as a 4-byte Win32 BOOL, where any nonzero
            // value becomes true.
            return Rfid1356IsOpen();
        }

        //关闭射频信号（要使用寻找射频卡及密钥相关功能时关闭自动寻卡功能，使用完成后在打开自动寻卡功能）
        public HF_RESULT AntennaOff()
        {
            return Rfid1356AntennaOff();
        }

        //读取射频读写器固件版本号
        public HF_RESULT ReadFirmwareVersion(StringBuilder sVersion)
        {
            // The native side writes into a buffer sized by the StringBuilder's capacity, so the
            // caller must set a large enough capacity before calling, for example new
            // StringBuilder(64).
            return Rfid1356ReadFirmwareVersion(sVersion);
        }

        //Mifare卡片UID号
        public HF_RESULT MifareReadUid(StringBuilder sUid)
        {
            return Rfid1356MifareReadUid(sUid);
        }
        //读取Mifare卡片块
        public HF_RESULT MifareReadBlock(string sBlock, string sKeyType, string sKeySet, StringBuilder sReadData)
        {
            // Block, key type and key set are passed as strings without parsing or validation
            // here, so their format is whatever the native library accepts; the result text is
            // written into sReadData under the same capacity rule.
            return Rfid1356MifareReadBlock(sBlock, sKeyType, sKeySet, sReadData);
        }
        //写入卡片块
        public HF_RESULT MifareWriteBlock(string sBlock, string sKeyType, string sKeySet, string sWriteData)
        {
            return Rfid1356MifareWriteBlock(sBlock, sKeyType, sKeySet, sWriteData);
        }
        //装载密钥（密钥放入读卡器内存）
        public HF_RESULT MifareKeyLoad(string sBlock, string sKeyType, string sKeySet, string sKey)
        {
            return Rfid1356MifareKeyLoad(sBlock, sKeyType, sKeySet, sKey);
        }
        //递增加值
        public HF_RESULT MifareIncrement(string sBlock, string sKeyType, string sKeySet, uint nValue)
        {
            // nValue is an unsigned 32-bit value, so the amount cannot be negative; lowering a
            // value goes through MifareDecrement instead.
            return Rfid1356MifareIncrement(sBlock, sKeyType, sKeySet, nValue);
        }
        //递减减值
        public HF_RESULT MifareDecrement(string sBlock, string sKeyType, string sKeySet, uint nValue)
        {
            return Rfid1356MifareDecrement(sBlock, sKeyType, sKeySet, nValue);
        }

        //Ultra块读
        public HF_RESULT MifareUltraReadBlock(string sTagNum, string sBlock, string sReadNum, StringBuilder sReadData)
        {
            // The read count is a string, like the tag number and block, and is passed through
            // unchanged; sReadData needs capacity for all the data that count may return.
            return Rfid1356MifareUltraReadBlock(sTagNum, sBlock, sReadNum, sReadData);
        }
        //Ultra块写
        public HF_RESULT MifareUltraWriteBlock(string sTagNum, string sBlock, string sWriteData)
        {
            return Rfid1356MifareUltraWriteBlock(sTagNum, sBlock, sWriteData);
        }

        //ISO15693获取UID
        public HF_RESULT Iso15693ReadUid(StringBuilder sUid)
        {
            return Rfid1356Iso15693ReadUid(sUid);
        }
        //ISO15693读取标签块
        public HF_RESULT Iso15693ReadBlock(string sBlock, string sReadCount, StringBuilder sReadData)
        {
            return Rfid1356Iso15693ReadBlock(sBlock, sReadCount, sReadData);
        }
        //ISO15693写入块数据
        public HF_RESULT Iso15693WriteBlock(string sBlock, string sWriteData)
        {
            return Rfid1356Iso15693WriteBlock(sBlock, sWriteData);
        }
        //ISO15693锁定块
        public HF_RESULT Iso15693LockBlock(string sBlock)
        {
            return Rfid1356Iso15693LockBlock(sBlock);
        }

        //ISO15693读AFI数据
        public HF_RESULT Iso15693ReadAfi(StringBuilder sData, StringBuilder sAfi)
        {
            // Both StringBuilder arguments are output buffers and each needs its own capacity set
            // before the call.
            return Rfid1356Iso15693ReadAfi(sData, sAfi);
        }
        //ISO15693写AFI数据
        public HF_RESULT Iso15693WriteAfi(string sAfi)
        {
            return Rfid1356Iso15693WriteAfi(sAfi);
        }
        //ISO15693锁定AFI块
        public HF_RESULT Iso15693LockAfi()
        {
            return Rfid1356Iso15693LockAfi();
        }

        //ISO15693写DSF ID数据
        public HF_RESULT Iso15693WriteDsfid(string sDsfid)
        {
            return Rfid1356Iso15693WriteDsfid(sDsfid);
        }
        //ISO15693锁定DSF ID块
        public HF_RESULT Iso15693LockDsfid()
        {
            return Rfid1356Iso15693LockDsfid();
        }

        //ISO14443A COS指令--标准
        public HF_RESULT Iso14443APDU(string SendData, StringBuilder ResultData)
        {
            // SendData goes out as a UTF-16 string and the reply is written into ResultData, which
            // must be sized for the longest expected response.
            return Rfid1356Iso14443APDU(SendData, ResultData);
        }

        //ISO14443A COS指令--Hx
        public HF_RESULT Iso14443APDU_Hx(string SendData, StringBuilder ResultData)
        {
            // Same signature as Iso14443APDU but bound to a different export; this wrapper does
            // not choose between the two, so the caller must.
            return Rfid1356Iso14443APDU_Hx(SendData, ResultData);
        }

        //追加卡片类型
        public bool AppendCardType
        {
            set
            {
                // The returned code is discarded, so a failed set passes silently; reading the
                // getter back is the only way to see the effect here.
                Rfid1356SetAppendCardType(value);
            }
            get
            {
                // Starts false so that any failure path below leaves false as the answer.
                bool Enable = false;
                // This initial value is always overwritten when the call returns normally; it only
                // stands if an exception is thrown.
                HF_RESULT ret = HF_RESULT.HF_RESULT_FAILURE;
                try
                {
                    // The ref bool is marshalled as a pointer to a 4-byte BOOL that the native
                    // call fills in.
                    ret = Rfid1356GetAppendCardType(ref Enable);
                    if (ret != HF_RESULT.HF_RESULT_SUCCESS)
                    {
                        // Forced back to false because the native side might have written to
                        // Enable before reporting failure; for example, a return of
                        // HF_RESULT_NOT_OPEND yields false even if Enable was set to true.
                        Enable = false;
                    }
                }
                catch (System.Exception)
                {
                    // Catches any exception, including a missing DLL or export, so the getter
                    // never throws for these and reports false instead.
                    Enable = false;
                }
                // False therefore means either that the feature is off or that its state could not
                // be read; the two cases cannot be told apart from this value.
                return Enable;
            }
        }
        #endregion 
    }
}
