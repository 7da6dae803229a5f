// Stand-in support for the UHF RFID reader library (NRfidApi): the reader's settings
// (uhf-reader.txt) and the tags in its field (uhf-tags.txt), read from a data folder the first time
// it is used; reads, writes, locks and kills change this copy for the life of the process.
using System;
using System.Collections.Generic;
using DeviceStandIn;

namespace NRfidApi
{
    internal class Tag
    {
        public string Epc;        // EPC bank from word 1: PC word, then the EPC words
        public string Tid;
        public string User;
        public string Reserved;   // kill password, then access password
        public string Rssi, Phase, Frequency;
        public bool Killed;
        // Lock state of KILL, ACCESS, EPC, TID, USER: "locked", "permalocked", "permaunlocked".
        public readonly Dictionary<string, string> Locks = new Dictionary<string, string>();

        /// <summary>PC word and as many EPC words as the PC's length field says.</summary>
        public string PcEpc
        {
            get
            {
                int words = Convert.ToInt32(Epc.Substring(0, 4), 16) >> 11;
                return Epc.Substring(0, Math.Min(Epc.Length, 4 + words * 4));
            }
        }

        public string AccessPassword
        {
            get { return Reserved.Substring(8, 8); }
        }

        public string Bank(MEM_BANK bank)
        {
            switch (bank)
            {
                case MEM_BANK.MEM_BANK_RESERVED: return Reserved;
                case MEM_BANK.MEM_BANK_EPC: return Crc(PcEpc).ToString("X4") + Epc;
                case MEM_BANK.MEM_BANK_TID: return Tid;
                case MEM_BANK.MEM_BANK_USER: return User;
            }
            return null;
        }

        public void SetBank(MEM_BANK bank, string memory)
        {
            switch (bank)
            {
                case MEM_BANK.MEM_BANK_RESERVED: Reserved = memory; break;
                case MEM_BANK.MEM_BANK_EPC: Epc = memory.Substring(4); break;
                case MEM_BANK.MEM_BANK_TID: Tid = memory; break;
                case MEM_BANK.MEM_BANK_USER: User = memory; break;
            }
        }

        /// <summary>The lock field that guards a word of a bank.</summary>
        public static string FieldOf(MEM_BANK bank, uint wordPtr)
        {
            if (bank == MEM_BANK.MEM_BANK_RESERVED) return wordPtr < 2 ? "KILL" : "ACCESS";
            return bank == MEM_BANK.MEM_BANK_EPC ? "EPC" : bank == MEM_BANK.MEM_BANK_TID ? "TID" : "USER";
        }

        public string LockOf(string field)
        {
            string state;
            return Locks.TryGetValue(field, out state) ? state : "";
        }

        /// <summary>True when the bank holds the hex pattern at the given hex digit.</summary>
        public bool Matches(MEM_BANK bank, int offset, string pattern)
        {
            if (string.IsNullOrEmpty(pattern)) return true;
            string memory = Bank(bank);
            return memory != null && offset >= 0 && memory.Length >= offset + pattern.Length
                && string.Compare(memory, offset, pattern, 0, pattern.Length, StringComparison.OrdinalIgnoreCase) == 0;
        }

        /// <summary>True when the bank holds the first bits of pattern at the given bit.</summary>
        public bool Matches(MEM_BANK bank, uint offset, uint bits, byte[] pattern)
        {
            if (bits == 0 || pattern == null) return true;
            string memory = Bank(bank);
            if (memory == null || offset + bits > memory.Length * 4 || bits > pattern.Length * 8) return false;
            for (uint i = 0; i < bits; i++)
            {
                uint at = offset + i;
                int tagBit = (Convert.ToInt32(memory.Substring((int)(at / 4), 1), 16) >> (int)(3 - at % 4)) & 1;
                int maskBit = (pattern[i / 8] >> (int)(7 - i % 8)) & 1;
                if (tagBit != maskBit) return false;
            }
            return true;
        }

        /// <summary>The Gen2 CRC-16 the tag keeps in word 0 of its EPC bank.</summary>
        static int Crc(string hex)
        {
            int crc = 0xFFFF;
            for (int i = 0; i + 2 <= hex.Length; i += 2)
            {
                crc ^= Convert.ToInt32(hex.Substring(i, 2), 16) << 8;
                for (int b = 0; b < 8; b++)
                    crc = (crc & 0x8000) != 0 ? ((crc << 1) ^ 0x1021) & 0xFFFF : (crc << 1) & 0xFFFF;
            }
            return crc ^ 0xFFFF;
        }
    }

    /// <summary>The reader module and its field as one data folder describes them.</summary>
    internal class Field
    {
        static readonly Dictionary<string, Field> fields = new Dictionary<string, Field>();

        public Dictionary<string, string> Settings;   // null: the unit has no UHF reader
        public readonly List<Tag> Tags = new List<Tag>();

        /// <summary>The field of the current data folder, read from it the first time.</summary>
        public static Field Current
        {
            get
            {
                string folder = DeviceData.Folder;
                lock (fields)
                {
                    Field found;
                    if (!fields.TryGetValue(folder, out found))
                    {
                        found = new Field();
                        if (System.IO.File.Exists(DeviceData.PathOf("uhf-reader.txt")))
                        {
                            found.Settings = new Dictionary<string, string>();
                            foreach (string line in DeviceData.Lines("uhf-reader.txt"))
                            {
                                int eq = line.IndexOf('=');
                                if (eq > 0) found.Settings[line.Substring(0, eq).Trim()] = line.Substring(eq + 1).Trim();
                            }
                        }
                        foreach (string line in DeviceData.Lines("uhf-tags.txt"))
                        {
                            string[] cols = line.Split('|');
                            Tag tag = new Tag();
                            tag.Epc = cols[0].Trim().ToUpperInvariant();
                            tag.Tid = Column(cols, 1, "").ToUpperInvariant();
                            tag.User = Column(cols, 2, "").ToUpperInvariant();
                            tag.Reserved = Column(cols, 3, "0000000000000000").Replace(" ", "").ToUpperInvariant();
                            tag.Rssi = Column(cols, 4, "");
                            tag.Phase = Column(cols, 5, "");
                            tag.Frequency = Column(cols, 6, "");
                            foreach (string locked in Column(cols, 7, "").Split(new char[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries))
                                tag.Locks[locked.ToUpperInvariant()] = "locked";
                            found.Tags.Add(tag);
                        }
                        fields[folder] = found;
                    }
                    return found;
                }
            }
        }

        static string Column(string[] cols, int index, string missing)
        {
            return cols.Length > index ? cols[index].Trim() : missing;
        }
    }
}
