// Stand-in for the device's UHF RFID reader library (NRfidApi.RfidApi), written from its callers
// in this repository. The reader's settings come from uhf-reader.txt in the device data folder
// (no file: the unit has no reader, Open fails) and the tags in its field from uhf-tags.txt.
// An inventory reports every tag in the field each round by a data callback (hex PC+EPC) until
// Stop or the operation time ends it with the event "Multi Read Stop". An asynchronous memory read
// that finds no tag waits the same way, but its operation time ends it with an async-read callback
// "Multi Read Stop". A read or write checks the lock of every field its words cover. Callbacks run
// on the SynchronizationContext of the thread that called SetCallback; none arrives after Close.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using DeviceStandIn;

namespace NRfidApi
{
    public class RfidApi
    {
        const int RoundMs = 100;

        readonly object gate = new object();
        readonly Dictionary<int, string> results = new Dictionary<int, string>();
        Field field = null;
        bool opened = false;
        bool running = false;
        int run = 0;                 // bumped when a run starts or is stopped, and at Close
        int lastResult = 0;
        RfidCallbackProc callback = null;
        SynchronizationContext context = null;
        Thread callbackThread = null;
        Tag accessed = null;
        uint operationTime = 0;
        uint selects = 0;
        EXTENDED_INFORMATION extended = 0;

        #region Power, open and close

        public RFID_RESULT PowerOn()
        {
            Trace.WriteLine("RFID PowerOn");
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public RFID_RESULT PowerOff()
        {
            Trace.WriteLine("RFID PowerOff");
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public RFID_RESULT Open()
        {
            field = Field.Current;
            if (field.Settings == null) return RFID_RESULT.RFID_RESULT_FAIL;
            opened = true;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public RFID_RESULT Close()
        {
            lock (gate)
            {
                opened = false;
                running = false;
                run++;
            }
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public bool IsOpen()
        {
            return opened;
        }

        public bool IsRunning()
        {
            return running;
        }

        #endregion

        #region Settings

        string Setting(string name)
        {
            string value;
            return field != null && field.Settings != null && field.Settings.TryGetValue(name, out value) ? value : "0";
        }

        void SetSetting(string name, object value)
        {
            if (field != null && field.Settings != null) field.Settings[name] = value.ToString();
        }

        uint Number(string name)
        {
            uint value;
            return uint.TryParse(Setting(name), out value) ? value : 0;
        }

        T Named<T>(string name)
        {
            try { return (T)Enum.Parse(typeof(T), Setting(name), true); }
            catch (ArgumentException) { return default(T); }
        }

        public string FirmwareVersion
        {
            get { return Setting("FirmwareVersion"); }
        }

        public HOPPING_MODE HoppingMode
        {
            get { return Named<HOPPING_MODE>("HoppingMode"); }
        }

        public uint MaxPwr
        {
            get { return Number("MaxPwr"); }
        }

        public uint PowerLevel
        {
            get { return Number("PowerLevel"); }
            set { SetSetting("PowerLevel", value); }
        }

        public uint QValue
        {
            get { return Number("QValue"); }
            set { SetSetting("QValue", value); }
        }

        public uint AirDuty
        {
            set { SetSetting("AirDuty", value); }
        }

        public SESSION_TYPE Session
        {
            get { return Named<SESSION_TYPE>("Session"); }
            set { SetSetting("Session", (int)value); }
        }

        public INVENTORIED_STATE InventoryTarget
        {
            get { return Named<INVENTORIED_STATE>("InventoryTarget"); }
            set { SetSetting("InventoryTarget", (int)value); }
        }

        /// <summary>Seconds an operation runs before it ends by itself; 0 runs until Stop.</summary>
        public uint OperationTime
        {
            set { operationTime = value; }
        }

        /// <summary>1: the select filters of ReadEpcEx decide which tags take part.</summary>
        public uint Selects
        {
            set { selects = value; }
        }

        public RFID_RESULT EnableExtendedInformation(bool enable)
        {
            return EnableExtendedInformationEx(EXTENDED_INFORMATION.RSSI, enable);
        }

        public RFID_RESULT EnableExtendedInformationEx(EXTENDED_INFORMATION info, bool enable)
        {
            if (enable) extended |= info; else extended &= ~info;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        #endregion

        #region Callbacks and results

        public RFID_RESULT SetCallback(RfidCallbackProc proc)
        {
            callback = proc;
            context = SynchronizationContext.Current;
            callbackThread = Thread.CurrentThread;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        /// <summary>Writes the text of a callback into the caller's buffer, NUL-terminated.</summary>
        public RFID_RESULT GetResult(string buffer, RFID_CALLBACK_TYPE type, int wParam, int lParam)
        {
            string text;
            lock (results)
            {
                if (!results.TryGetValue(wParam, out text)) return RFID_RESULT.RFID_API_INVALID_PARAMETER;
                results.Remove(wParam);
            }
            Fill(buffer, text);
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        /// <summary>Writes the PC and EPC of the tag last read, written or locked.</summary>
        public RFID_RESULT GetAccessedEPC(string buffer)
        {
            if (accessed == null) return RFID_RESULT.RFID_RESULT_FAIL;
            Fill(buffer, accessed.PcEpc);
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        static unsafe void Fill(string buffer, string text)
        {
            if (buffer == null || buffer.Length == 0) return;
            int n = Math.Min(text.Length, buffer.Length - 1);
            fixed (char* p = buffer)
            {
                for (int i = 0; i < n; i++) p[i] = text[i];
                p[n] = '\0';
            }
        }

        RFIDCALLBACKDATA Result(RFID_CALLBACK_TYPE type, string text)
        {
            RFIDCALLBACKDATA data = new RFIDCALLBACKDATA();
            data.CallbackType = type;
            lock (results) results[data.wParam = ++lastResult] = text;
            data.lParam = text.Length;
            return data;
        }

        /// <summary>Queues a callback for the registering thread; dropped if its run is over.</summary>
        void Raise(RFID_CALLBACK_TYPE type, string text, int ofRun)
        {
            RFIDCALLBACKDATA data = Result(type, text);
            SendOrPostCallback deliver = delegate
            {
                RfidCallbackProc proc = callback;
                if (opened && ofRun == run && proc != null) proc(data);
            };
            DeviceData.Post(context, deliver);
        }

        #endregion

        #region Inventory

        public RFID_RESULT ReadEpc(bool sync, RFID_READ_TYPE type, string buffer)
        {
            return Start(type, delegate(Tag t) { return true; }, true);
        }

        public RFID_RESULT ReadEpc(bool sync, RFID_READ_TYPE type, ref RFIDMASKPARAMS mask, string buffer)
        {
            return Start(type, MaskOf(mask), true);
        }

        public RFID_RESULT ReadEpcEx(bool sync, RFID_READ_TYPE type, ref RFIDMASKPARAMS_EX mask, string buffer)
        {
            RFIDMASKPARAMS_EX m = mask;
            return Start(type, delegate(Tag t) { return t.Matches(m.MemBank, m.nOffSet, m.nBits, m.MaskPattern); }, true);
        }

        public RFID_RESULT ReadEpcEx(bool sync, RFID_READ_TYPE type, RFIDSELMASKPARAMS_EX[] selMasks, uint count, string buffer)
        {
            if (selMasks == null || count > selMasks.Length) return RFID_RESULT.RFID_API_INVALID_PARAMETER;
            RFIDSELMASKPARAMS_EX[] masks = (RFIDSELMASKPARAMS_EX[])selMasks.Clone();
            return Start(type, delegate(Tag t)
            {
                if (selects == 0) return true;
                for (int i = 0; i < count; i++)
                    if (!t.Matches(masks[i].MemBank, masks[i].OffSet, masks[i].Bits, masks[i].MaskPattern)) return false;
                return true;
            }, true);
        }

        string Report(Tag tag, RFID_READ_TYPE type)
        {
            string text = tag.PcEpc;
            if (type == RFID_READ_TYPE.RFID_READ_TYPE_TID) text += " TID:" + tag.Tid;
            if ((extended & EXTENDED_INFORMATION.RSSI) != 0) text += " RSSI:" + tag.Rssi;
            if ((extended & EXTENDED_INFORMATION.PHASE) != 0) text += " PHASE:" + tag.Phase;
            if ((extended & EXTENDED_INFORMATION.FREQUENCY) != 0) text += " FREQ:" + tag.Frequency;
            return text;
        }

        /// <summary>Starts a run on a worker: an inventory reports the matching tags each round.</summary>
        RFID_RESULT Start(RFID_READ_TYPE type, Predicate<Tag> match, bool inventory)
        {
            int myRun;
            lock (gate)
            {
                if (!opened) return RFID_RESULT.RESULT_NOT_OPENED;
                if (running) return RFID_RESULT.RFID_RESULT_FAIL;
                running = true;
                myRun = ++run;
            }
            uint seconds = operationTime;
            Thread worker = new Thread(delegate()
            {
                Stopwatch watch = Stopwatch.StartNew();
                while (true)
                {
                    if (inventory)
                        foreach (Tag tag in Matching(match))
                            Raise(RFID_CALLBACK_TYPE.RFID_CALLBACK_TYPE_DATA, Report(tag, type), myRun);
                    Thread.Sleep(RoundMs);
                    lock (gate)
                    {
                        if (run != myRun) return;
                        if (seconds == 0 || watch.Elapsed.TotalSeconds < seconds) continue;
                        running = false;
                    }
                    Raise(inventory ? RFID_CALLBACK_TYPE.RFID_EVENT_CALLBACK : RFID_CALLBACK_TYPE.RFID_CALLBACK_ASYNC_READ, "Multi Read Stop", myRun);
                    return;
                }
            });
            worker.IsBackground = true;
            worker.Start();
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        /// <summary>Ends a run; its "Multi Read Stop" event is delivered before Stop returns.</summary>
        public RFID_RESULT Stop()
        {
            lock (gate)
            {
                if (!opened) return RFID_RESULT.RESULT_NOT_OPENED;
                if (!running) return RFID_RESULT.RFID_API_SUCCESS;
                running = false;
                run++;
            }
            RFIDCALLBACKDATA data = Result(RFID_CALLBACK_TYPE.RFID_EVENT_CALLBACK, "Multi Read Stop");
            RfidCallbackProc proc = callback;
            if (proc != null)
            {
                if (context == null || Thread.CurrentThread == callbackThread) proc(data);
                else context.Send(delegate { proc(data); }, null);
            }
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        List<Tag> Matching(Predicate<Tag> match)
        {
            List<Tag> tags = new List<Tag>();
            lock (field.Tags)
                foreach (Tag tag in field.Tags)
                    if (!tag.Killed && match(tag)) tags.Add(tag);
            return tags;
        }

        #endregion

        #region Access

        Predicate<Tag> MaskOf(RFIDMASKPARAMS mask)
        {
            return delegate(Tag t) { return t.Matches(mask.MemBank, mask.nOffSet, mask.MaskPattern); };
        }

        /// <summary>Finds the tag to access and checks the access password.</summary>
        RFID_RESULT Singulate(Predicate<Tag> match, string password, bool secured, out Tag tag)
        {
            tag = null;
            if (!opened) return RFID_RESULT.RESULT_NOT_OPENED;
            if (running) return RFID_RESULT.RFID_RESULT_FAIL;
            List<Tag> tags = Matching(match);
            if (tags.Count == 0) return RFID_RESULT.RFID_ERROR_TIMEOUT;
            tag = tags[0];
            bool given = !string.IsNullOrEmpty(password);
            if (given && !password.Equals(tag.AccessPassword, StringComparison.OrdinalIgnoreCase))
                return RFID_RESULT.RFID_ERROR_WRONG_PASSWORD;
            // A tag whose access password is zero is in the secured state at once.
            if (secured && !given && tag.AccessPassword != "00000000")
                return RFID_RESULT.RFID_ERROR_WRONG_PASSWORD;
            accessed = tag;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public RFID_RESULT ReadMemBank(bool sync, MEM_BANK bank, uint wordPtr, uint wordCount, bool unused, string password, string buffer)
        {
            return Read(sync, bank, wordPtr, wordCount, password, delegate(Tag t) { return true; }, buffer);
        }

        public RFID_RESULT ReadMemBank(bool sync, MEM_BANK bank, uint wordPtr, uint wordCount, bool unused, string password, ref RFIDMASKPARAMS mask, string buffer)
        {
            return Read(sync, bank, wordPtr, wordCount, password, MaskOf(mask), buffer);
        }

        /// <summary>Sync: fills the buffer. Async: the data comes by one callback, then "OK";
        /// with no tag in the field the read waits until Stop (event "Multi Read Stop") or the
        /// operation time (async-read callback "Multi Read Stop").</summary>
        RFID_RESULT Read(bool sync, MEM_BANK bank, uint wordPtr, uint wordCount, string password, Predicate<Tag> match, string buffer)
        {
            Tag tag;
            string state = bank == MEM_BANK.MEM_BANK_RESERVED ? LockOfFirst(match, bank, wordPtr, wordCount) : "";
            RFID_RESULT result = Singulate(match, password, state == "locked" || state == "permalocked", out tag);
            if (result == RFID_RESULT.RFID_ERROR_TIMEOUT && !sync) return Start(RFID_READ_TYPE.INVENTORY, match, false);
            if (result != RFID_RESULT.RFID_API_SUCCESS) return result;
            string memory = tag.Bank(bank);
            if (memory == null) return RFID_RESULT.RFID_API_INVALID_PARAMETER;
            int start = (int)wordPtr * 4;
            int length = wordCount == 0 ? memory.Length - start : (int)wordCount * 4;
            if (start > memory.Length || start + length > memory.Length) return RFID_RESULT.RFID_RESULT_FAIL;
            string data = memory.Substring(start, length);
            if (sync)
                Fill(buffer, data);
            else
            {
                Raise(RFID_CALLBACK_TYPE.RFID_CALLBACK_ASYNC_READ, data, run);
                Raise(RFID_CALLBACK_TYPE.RFID_EVENT_CALLBACK, "OK", run);
            }
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public RFID_RESULT WriteMemBank(bool sync, MEM_BANK bank, uint wordPtr, string data, bool unused, string password, ref RFIDMASKPARAMS mask)
        {
            if (data == null || data.Length == 0 || data.Length % 4 != 0 || !IsHex(data)) return RFID_RESULT.RFID_API_INVALID_PARAMETER;
            Tag tag;
            Predicate<Tag> match = MaskOf(mask);
            string state = LockOfFirst(match, bank, wordPtr, (uint)data.Length / 4);
            RFID_RESULT result = Singulate(match, password, state == "locked" || state == "permalocked", out tag);
            if (result != RFID_RESULT.RFID_API_SUCCESS) return result;
            if (state == "permalocked") return RFID_RESULT.RFID_RESULT_FAIL;
            string memory = tag.Bank(bank);
            int start = (int)wordPtr * 4;
            if (memory == null || (bank == MEM_BANK.MEM_BANK_EPC && wordPtr == 0) || start + data.Length > memory.Length)
                return RFID_RESULT.RFID_RESULT_FAIL;
            lock (field.Tags) tag.SetBank(bank, memory.Remove(start, data.Length).Insert(start, data.ToUpperInvariant()));
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        /// <summary>The strongest lock of the fields that words [wordPtr, wordPtr+count) cover
        /// (count 0: to the end); a bank's fields are consecutive, so its first and last word tell.</summary>
        string LockOfFirst(Predicate<Tag> match, MEM_BANK bank, uint wordPtr, uint count)
        {
            if (field == null) return "";
            List<Tag> tags = Matching(match);
            string state = "";
            if (tags.Count > 0)
                foreach (uint word in new uint[] { wordPtr, count == 0 ? uint.MaxValue : wordPtr + count - 1 })
                {
                    string lockOf = tags[0].LockOf(Tag.FieldOf(bank, word));
                    if (lockOf == "permalocked" || (lockOf == "locked" && state != "permalocked")) state = lockOf;
                }
            return state;
        }

        static bool IsHex(string text)
        {
            int value;
            foreach (char c in text)
                if (!int.TryParse(c.ToString(), NumberStyles.HexNumber, null, out value)) return false;
            return true;
        }

        #endregion

        #region Lock and kill

        public RFID_RESULT LockField(bool sync, LOCKUNLOCKFIELD fields, bool unused, string password, ref RFIDMASKPARAMS mask)
        {
            return SetLocks(fields, "locked", password, MaskOf(mask));
        }

        public RFID_RESULT UnLockField(bool sync, LOCKUNLOCKFIELD fields, bool unused, string password, ref RFIDMASKPARAMS mask)
        {
            return SetLocks(fields, "", password, MaskOf(mask));
        }

        RFID_RESULT SetLocks(LOCKUNLOCKFIELD fields, string state, string password, Predicate<Tag> match)
        {
            List<string> names = new List<string>();
            if (fields.bKillPassword) names.Add("KILL");
            if (fields.bAccessPassword) names.Add("ACCESS");
            if (fields.bEPC) names.Add("EPC");
            if (fields.bTID) names.Add("TID");
            if (fields.bUSER) names.Add("USER");
            Tag tag;
            RFID_RESULT result = Singulate(match, password, true, out tag);
            if (result != RFID_RESULT.RFID_API_SUCCESS) return result;
            foreach (string name in names)
                if (tag.LockOf(name).StartsWith("perma")) return RFID_RESULT.RFID_RESULT_FAIL;
            lock (field.Tags)
                foreach (string name in names) tag.Locks[name] = state;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        public RFID_RESULT Permalock(bool sync, PERMALOCK_FIELD which, bool permalock, bool unused, string password, ref RFIDMASKPARAMS mask)
        {
            string[] names = { "KILL", "ACCESS", "EPC", "TID", "USER" };
            string name = names[(int)which];
            string state = permalock ? "permalocked" : "permaunlocked";
            Tag tag;
            RFID_RESULT result = Singulate(MaskOf(mask), password, true, out tag);
            if (result != RFID_RESULT.RFID_API_SUCCESS) return result;
            if (tag.LockOf(name).StartsWith("perma") && tag.LockOf(name) != state) return RFID_RESULT.RFID_RESULT_FAIL;
            lock (field.Tags) tag.Locks[name] = state;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        /// <summary>Kills the tag: it answers no more. Needs its non-zero kill password.</summary>
        public RFID_RESULT KillTag(bool sync, string killPassword, bool unused, ref RFIDMASKPARAMS mask)
        {
            Tag tag;
            RFID_RESULT result = Singulate(MaskOf(mask), null, false, out tag);
            if (result != RFID_RESULT.RFID_API_SUCCESS) return result;
            string kill = tag.Reserved.Substring(0, 8);
            if (kill == "00000000") return RFID_RESULT.RFID_RESULT_FAIL;
            if (killPassword == null || !killPassword.Equals(kill, StringComparison.OrdinalIgnoreCase))
                return RFID_RESULT.RFID_ERROR_WRONG_PASSWORD;
            lock (field.Tags) tag.Killed = true;
            return RFID_RESULT.RFID_API_SUCCESS;
        }

        #endregion
    }
}
