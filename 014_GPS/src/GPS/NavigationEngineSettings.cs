/*
 * Builds and checks binary frames for a GPS receiver's navigation settings, and keeps the last
 * accepted settings frame in a shared static buffer. Each frame is laid out as two sync bytes, a
 * two-byte ID, a little-endian two-byte payload length, the payload, and two checksum bytes from
 * mkCheckSum. PollConfiguration writes an empty request frame. Parse validates a reply and copies
 * it into EngineSettings. getPlatformModel and setPlatformModel read or change payload byte 2 of
 * that stored copy. setPlatformModel re-checksums and returns the stored frame as a
 * 36-byte-payload frame, so it depends on Parse having stored such a frame first.
 */
using System;

namespace GPS
{
    #region NavigationEngineSettings
    public class NavigationEngineSettings
    {
        
        const byte SYNC_CHAR1 = 0xb5;
        const byte SYNC_CHAR2 = 0x62;

        /// <summary>
        /// Holds the whole last frame accepted by Parse, including header and checksum, so index 8
        /// is payload byte 2. It is shared by all static members and starts zero-filled.
        /// </summary>
        static byte[] EngineSettings = new byte[512];

   
        /// <summary>
        /// Computes two 8-bit running sums over bytes 2 to Len-1, skipping the two sync bytes, and
        /// both sums wrap modulo 256. For example, with ID bytes 6 and 36 and a zero length, Len is
        /// 6 and the sums cover four bytes. It always returns true.
        /// </summary>
        static bool mkCheckSum(
            byte[] Buffer, 
            int Len,  
            ref byte CK_A,
            ref byte CK_B)
        {
            byte a = 0, b = 0;
            for (int i = 2; i < Len; i++)
            {
                a +=   Buffer[i];
                b += a;
            }
            CK_A = a;
            CK_B = b;
            return true;
        }


        public static bool PollConfiguration(
            ref byte[] buff,
            ref int len)
        {
            // The low byte 6 is sent first and the high byte 36 second, which matches the ID byte
            // order that Parse checks.
            const int CFG_ID_GET = (36*256) + 6;

            bool Result = false;
            int MsgSize = 0;
            byte CK_A = 0, CK_B = 0;
            byte[] Buffer = new byte[30];
                
            Buffer[MsgSize++] = SYNC_CHAR1;
            Buffer[MsgSize++] = SYNC_CHAR2;
            Buffer[MsgSize++] = (byte)(CFG_ID_GET & 0xff);
            Buffer[MsgSize++] = (byte)(CFG_ID_GET >> 8);
            // The payload length is zero, so the finished request is 8 bytes in all.
            Buffer[MsgSize++] = 0;
            Buffer[MsgSize++] = 0;
            
            mkCheckSum(Buffer, MsgSize, ref CK_A, ref CK_B);
            Buffer[MsgSize++] =CK_A;
            Buffer[MsgSize++] =CK_B;
            // buff must hold at least 8 bytes; on failure len is left unchanged.
            if (buff.Length < MsgSize)
            {
                return false;
            }
            try
            {
                Array.Copy(Buffer, buff, MsgSize);
                len = MsgSize;
                Result = true;
            }
            catch 
            { 
                Result = false; 
            }                 

            return Result;
        }

        public static bool Parse(byte[] buff, 
            int len)
        {
          bool Result = false;


            const byte CFG_ID1 = 6;
            const byte CFG_ID2 = 36;

            byte   CK_A = 0, CK_B = 0;
            int   DataLen;
           
          // validate buffers
          if( buff.Length < len )
          {
            return Result;
          }

          // validate Sync charcters
          if (buff[0] != SYNC_CHAR1 || buff[1] != SYNC_CHAR2)
          {
            return Result;
          }

          // validate ID
          if (buff[2] != CFG_ID1 || buff[3] != CFG_ID2)
          {
            return Result;
          }


          // Validate length and payload
          DataLen = buff[5] << 8 | buff[4];
          // A frame is 6 header bytes plus the payload plus 2 checksum bytes, so a 36-byte payload
          // requires len to be 44.
          if (DataLen + 8 != len)
          {
            return Result;
          }

          // Validate checksum
          if (!mkCheckSum(buff, len -2, ref CK_A, ref CK_B))
          {
            return Result;
          }

          if ((CK_A != buff[len -2]) || (CK_B != buff[len -1]))
          {
            return Result;
          }
          

          // Only a frame that passes every check replaces the stored settings; any earlier return
          // leaves EngineSettings as it was.
          Array.Copy(buff,EngineSettings,len);
          Result = true;
          return Result;
        }


        public enum PlatformModel
        {
          Portable = 0,
          Stationary = 2,
          Pedestrian = 3,
          Automotive = 4,
          Sea = 5,
          Airbone_1g = 6,
          Airbone_2g = 7,
          Airbone_4g = 8
    };

        public static PlatformModel getPlatformModel()
    {
     // Before any successful Parse the zero-filled buffer makes this return Portable.
     return (PlatformModel)EngineSettings[8];
    }

        public static bool setPlatformModel(PlatformModel platformModel, ref byte[] buff,  ref int len)
        {
          byte      CK_A = 0, CK_B =0;
         const int DataLen = 36;

   
          // validate platform Type
          switch (platformModel)
          {
            case PlatformModel.Portable:
              EngineSettings[8] = 0;
              break;
            case PlatformModel.Stationary:
              EngineSettings[8] = 2;
              break;
            case PlatformModel.Pedestrian:
              EngineSettings[8] = 3;
              break;
            case PlatformModel.Automotive:
              EngineSettings[8] = 4;
              break;
            case PlatformModel.Sea:
              EngineSettings[8] = 5;
              break;
            case PlatformModel.Airbone_1g:
              EngineSettings[8] = 6;
              break;
            case PlatformModel.Airbone_2g:
              EngineSettings[8] = 7;
              break;
            case PlatformModel.Airbone_4g:
              EngineSettings[8] = 8;
              break;
            default:
              break;
          }

          // The checksum covers bytes 2 to 41 of the stored frame and lands at indexes 42 and 43,
          // giving a 44-byte frame. buff must hold at least 44 bytes or Array.Copy throws.
          mkCheckSum(EngineSettings, DataLen + 6, ref CK_A, ref CK_B);

          EngineSettings[DataLen + 6] = CK_A;
          EngineSettings[DataLen + 7] = CK_B;

          len = DataLen +8; 

          Array.Copy(EngineSettings, buff, len);

          return true;
        }
  }
    #endregion
}
