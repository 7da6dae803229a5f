// Stand-in for the device's smart card reader API (NSmartCardApi), written from its callers in
// this repository. The reader's slots, and the card in each (its ATR and the answers it gives to
// the commands it knows), come from smartcard.txt in the device data folder. Status and error
// read as a CCID reader gives them: the low bits of the status are the card's state, FAILED marks
// a command that failed, and the error then says why.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using DeviceStandIn;

namespace NSmartCardApi
{
    public enum SCARD_RESULT
    {
        OK = 0,
        SCARD_S_SUCCESS = 0,
        SCARD_E_OTHERS = 1,
    }

    public enum STATUS_CODE : byte
    {
        ICC_ACTIVE = 0x00,
        ICC_INACTIVE = 0x01,
        NO_ICC = 0x02,
        FAILED = 0x40,
    }

    public enum ERROR_CODE : byte
    {
        NONE = 0x00,
        BAD_SLOT = 0x05,        // the offset of the slot number in the reader's command
        ICC_MUTE = 0xFE,
        CMD = 0xFF,
    }

    public enum VOLTAGE
    {
        AUTO = 0,
        VOLT_AUTO = 0,
        VOLT_5_0 = 1,
        VOLT_3_0 = 2,
        VOLT_1_8 = 3,
    }

    public enum OP_MODE { EMV_MODE = 0, ISO_MODE = 1 }

    public enum TPROTOCOL : byte { CARD_PROTOCOL_T0 = 0, TX_T1 = 1 }

    public class SmartCardApi
    {
        class Card
        {
            public byte[] Atr;
            public Dictionary<string, byte[]> Answers = new Dictionary<string, byte[]>();
            public bool Powered;
            public TPROTOCOL Protocol;
            public byte FiDi;
        }

        List<Card> slots = null;        // null while the reader is closed; null entry: empty slot
        byte[] version = new byte[2];   // library, firmware

        public SmartCardApi()
        {
            ProtocolInit();
        }

        /// <summary>Opens the reader; fails when smartcard.txt lists no slot. OK when open.</summary>
        public SCARD_RESULT ProtocolInit()
        {
            if (slots != null) return SCARD_RESULT.OK;
            List<Card> found = new List<Card>();
            foreach (string line in DeviceData.Lines("smartcard.txt"))
            {
                string[] parts = line.Split('|');
                if (line.StartsWith("version="))
                {
                    version[0] = Version(parts[0].Substring(8));
                    version[1] = Version(parts[1]);
                    continue;
                }
                if (line == "-")
                {
                    found.Add(null);
                    continue;
                }
                Card card = new Card();
                card.Atr = Bytes(parts[0]);
                for (int i = 1; i < parts.Length; i++)
                {
                    string[] pair = parts[i].Split('=');
                    card.Answers[BitConverter.ToString(Bytes(pair[0]))] = Bytes(pair[1]);
                }
                found.Add(card);
            }
            if (found.Count == 0) return SCARD_RESULT.SCARD_E_OTHERS;
            slots = found;
            return SCARD_RESULT.OK;
        }

        public SCARD_RESULT ProtocolDeinit()
        {
            slots = null;
            return SCARD_RESULT.OK;
        }

        public SCARD_RESULT GetSlotStatus(byte slot, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            return Check(slot, 0, ref state, ref error);
        }

        public SCARD_RESULT PowerOn(byte slot, OP_MODE mode, VOLTAGE voltage, ref STATUS_CODE state, ref ERROR_CODE error, byte[] atr, ref uint atrLength)
        {
            SCARD_RESULT result = Check(slot, 1, ref state, ref error);
            if (result != SCARD_RESULT.OK) return result;
            Trace.WriteLine("PowerOn " + slot + " " + voltage + " " + mode);
            Card card = slots[slot];
            card.Powered = true;
            Default(card);
            Array.Copy(card.Atr, atr, card.Atr.Length);
            atrLength = (uint)card.Atr.Length;
            state = STATUS_CODE.ICC_ACTIVE;
            return result;
        }

        public SCARD_RESULT PowerOff(byte slot, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            SCARD_RESULT result = Check(slot, 0, ref state, ref error);
            if (result != SCARD_RESULT.OK || slots[slot] == null) return result;
            Trace.WriteLine("PowerOff " + slot);
            slots[slot].Powered = false;
            state = STATUS_CODE.ICC_INACTIVE;
            return result;
        }

        public SCARD_RESULT SetParameters(byte slot, TPROTOCOL protocol, byte fiDi, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            SCARD_RESULT result = Check(slot, 1, ref state, ref error);
            if (result != SCARD_RESULT.OK) return result;
            slots[slot].Protocol = protocol;
            slots[slot].FiDi = fiDi;
            return result;
        }

        public SCARD_RESULT GetParameters(byte slot, ref TPROTOCOL protocol, ref byte fiDi, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            SCARD_RESULT result = Check(slot, 1, ref state, ref error);
            if (result != SCARD_RESULT.OK) return result;
            protocol = slots[slot].Protocol;
            fiDi = slots[slot].FiDi;
            return result;
        }

        public SCARD_RESULT SetDefaultParameter(byte slot, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            SCARD_RESULT result = Check(slot, 1, ref state, ref error);
            if (result == SCARD_RESULT.OK) Default(slots[slot]);
            return result;
        }

        /// <summary>Sends a command to the powered card; a command it does not know gets the
        /// status word 6D 00 (instruction not supported).</summary>
        public SCARD_RESULT TransferBlock(byte slot, uint txLength, byte[] tx, ref uint rxLength, byte[] rx, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            SCARD_RESULT result = Check(slot, 2, ref state, ref error);
            if (result != SCARD_RESULT.OK) return result;
            byte[] answer;
            if (!slots[slot].Answers.TryGetValue(BitConverter.ToString(tx, 0, (int)txLength), out answer))
                answer = new byte[] { 0x6D, 0x00 };
            Array.Copy(answer, rx, answer.Length);
            rxLength = (uint)answer.Length;
            return result;
        }

        public SCARD_RESULT GetFWVersion(byte slot, byte[] fwVersion, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            SCARD_RESULT result = Check(slot, 0, ref state, ref error);
            if (result == SCARD_RESULT.OK) Array.Copy(version, fwVersion, 2);
            return result;
        }

        /// <summary>Reports the slot's state. need: 0 any slot, 1 a card in it, 2 a powered card;
        /// short of that (or no such slot) the command fails and the error says why.</summary>
        SCARD_RESULT Check(byte slot, int need, ref STATUS_CODE state, ref ERROR_CODE error)
        {
            if (slots == null) return SCARD_RESULT.SCARD_E_OTHERS;
            if (slot >= slots.Count)
            {
                state = STATUS_CODE.FAILED | STATUS_CODE.NO_ICC;
                error = ERROR_CODE.BAD_SLOT;
                return SCARD_RESULT.SCARD_E_OTHERS;
            }
            Card card = slots[slot];
            state = card == null ? STATUS_CODE.NO_ICC : card.Powered ? STATUS_CODE.ICC_ACTIVE : STATUS_CODE.ICC_INACTIVE;
            error = ERROR_CODE.NONE;
            if (card == null ? need > 0 : need > 1 && !card.Powered)
            {
                state |= STATUS_CODE.FAILED;
                error = ERROR_CODE.ICC_MUTE;
                return SCARD_RESULT.SCARD_E_OTHERS;
            }
            return SCARD_RESULT.OK;
        }

        /// <summary>ISO 7816-3 defaults: T=0, Fi/Di 0x11.</summary>
        static void Default(Card card)
        {
            card.Protocol = TPROTOCOL.CARD_PROTOCOL_T0;
            card.FiDi = 0x11;
        }

        /// <summary>"x.y" as the nibbles 0xXY.</summary>
        static byte Version(string text)
        {
            string[] parts = text.Split('.');
            return (byte)((byte.Parse(parts[0]) << 4) | byte.Parse(parts[1]));
        }

        static byte[] Bytes(string hex)
        {
            hex = hex.Replace(" ", "");
            byte[] bytes = new byte[hex.Length / 2];
            for (int i = 0; i < bytes.Length; i++)
                bytes[i] = Convert.ToByte(hex.Substring(2 * i, 2), 16);
            return bytes;
        }
    }
}
