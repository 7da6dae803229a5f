// Stand-in for the types of the device's UHF RFID reader library (NRfidApi), written from its
// callers in this repository. The parts were written against different versions of the library,
// so each enum carries every spelling a part uses: names for the same result share a value.
using System;

namespace NRfidApi
{
    public enum RFID_RESULT
    {
        SUCCESS = 0, OK = 0, RFID_OK = 0, RESULT_SUCCESS = 0, RFID_RESULT_SUCCESS = 0,
        RFID_ERROR_SUCCESS = 0, RFID_API_SUCCESS = 0,
        FAIL = 1, RFID_RESULT_FAIL = 1, RFID_RESULT_FAILED = 1, OTHER_ERROR = 1,
        RESULT_COMMAND_ERROR = 1, RFID_API_UNDEFINED_ERROR = 1,
        RESULT_NOT_OPENED = 2, RFID_ERROR_INVALID_HANDLE = 2,
        RFID_API_INVALID_PARAMETER = 3, RFID_API_PARAM_ERROR = 3,
        RFID_ERROR_TIMEOUT = 4,
        RFID_ERROR_WRONG_PASSWORD = 5,
    }

    public enum RFID_CALLBACK_TYPE
    {
        // A tag seen by an inventory.
        RFID_CALLBACK_TYPE_DATA = 0, RFID_CALLBACK_TYPE_INVENTORY = 0, RFID_CALLBACK_READ_DATA = 0,
        RFID_CALLBACK_TYPE_TAG = 0, MULTI_READ = 0,
        // An event: "Multi Read Stop" when a run ends, "OK" when an access has finished.
        RFID_EVENT_CALLBACK = 1, RFID_CALLBACK_FINISHED = 1, Complete = 1,
        // The data of an asynchronous memory read.
        RFID_CALLBACK_ASYNC_RESULT = 2, RFID_CALLBACK_ASYNC_READ = 2,
    }

    public enum RFID_READ_TYPE
    {
        // Each starts an inventory that runs until Stop or the operation time ends.
        RFID_READ_TYPE_INVENTORY = 0, RFID_READ_TYPE_FAST = 0, INVENTORY = 0, AUTO_MODE = 0,
        READ_EPC_ANTI_COLL_EX = 0,
        RFID_READ_EPC_AND_USER = 1,
        RFID_READ_TYPE_TID = 2,
    }

    public enum MEM_BANK
    {
        MEM_BANK_RESERVED = 48, MEM_RESERVED = 48,
        MEM_BANK_EPC = 49, EPC = 49, MEM_EPC = 49, RFID_18K6C_MEM_BANK_EPC = 49, RFID_3_MAX_EPC_PERM_MEMORY = 49,
        MEM_BANK_TID = 50, TID = 50, RFID_18K6C_MEM_BANK_TID = 50,
        MEM_BANK_USER = 51, USER = 51, MEMORY_BANK_USER = 51, RFID_18K6C_MEM_BANK_USER = 51,
    }

    public enum HOPPING_MODE
    {
        HOPPING_MODE_KR_LBT = 1,
        HOPPING_MODE_JPN_LBT = 2,
    }

    [Flags]
    public enum EXTENDED_INFORMATION
    {
        RSSI = 1,
        PHASE = 2,
        FREQUENCY = 4,
    }

    public enum SESSION_TYPE
    {
        S0 = 0, SESSION_TYPE_0 = 0,
        S1 = 1, SESSION_TYPE_1 = 1,
        S2 = 2, SESSION_TYPE_2 = 2,
        S3 = 3, SESSION_TYPE_3 = 3,
    }

    public enum INVENTORIED_STATE
    {
        A = 0, INVENTORIED_STATE_A = 0,
        B = 1, INVENTORIED_STATE_B = 1,
        AB = 2, INVENTORIED_STATE_AB_DUAL = 2,
    }

    public enum SELECT_ACTION
    {
        SELECT_ACTION_ON_TAG_ELSE_NOTON = 0,
        SELECT_ACTION_ON_TAG_WITHIN_CG_ELSE_NOTON = 1,
    }

    public enum SELECT_TARGET
    {
        SELECT_TARGET_C1G2SLFLAG = 4,
    }

    public enum PERMALOCK_FIELD
    {
        PERMALOCK_KILLPWD = 0,
        PERMALOCK_ACCEPWD = 1,
        PERMALOCK_EPC = 2,
        PERMALOCK_TID = 3,
        PERMALOCK_USER = 4,
    }

    public delegate void RfidCallbackProc(RFIDCALLBACKDATA cbData);

    /// <summary>What a callback carries; GetResult turns wParam and lParam into the text.</summary>
    public struct RFIDCALLBACKDATA
    {
        public RFID_CALLBACK_TYPE CallbackType;
        public int wParam;
        public int lParam;
    }

    /// <summary>Only tags whose bank holds MaskPattern (hex) at nOffSet hex digits take part.</summary>
    public struct RFIDMASKPARAMS
    {
        public MEM_BANK MemBank;
        public int nOffSet;
        public string MaskPattern;
    }

    /// <summary>Only tags whose bank holds the first nBits of MaskPattern at bit nOffSet take part.</summary>
    public struct RFIDMASKPARAMS_EX
    {
        public MEM_BANK MemBank;
        public uint nBits;
        public uint nOffSet;
        public byte[] MaskPattern;
    }

    /// <summary>A select filter; a tag is inventoried when it matches every filter.</summary>
    public struct RFIDSELMASKPARAMS_EX
    {
        public SELECT_ACTION ActionCode;
        public SELECT_TARGET SelectTarget;
        public MEM_BANK MemBank;
        public uint Bits;
        public uint OffSet;
        public byte[] MaskPattern;
    }

    public struct LOCKUNLOCKFIELD
    {
        public bool bKillPassword;
        public bool bAccessPassword;
        public bool bEPC;
        public bool bTID;
        public bool bUSER;
    }
}
