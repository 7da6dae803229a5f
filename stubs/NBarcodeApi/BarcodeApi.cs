// Stand-in for the device's barcode scanner API (NBarcodeApi), written from its callers in this
// repository. The barcodes in front of the scanner come from barcodes.txt in the device data
// folder: Start (the trigger) reads the next one and runs the callback on the caller's UI thread.
// The raw data of a barcode is the UTF-8 bytes of its text (the file is read as UTF-8).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using System.Threading;
using DeviceStandIn;

namespace NBarcodeApi
{
    public enum BARCODE_RESULT
    {
        BARCODE_RESULT_OK = 0,
        NONE = 0,
        BARCODE_RESULT_NOT_OPENED = 1,
    }

    public class BarcodeApi
    {
        public delegate void BARCODECALLBACK();

        static int next = 0;

        bool opened = false;
        bool leaveLightsOn = false;
        BARCODECALLBACK callback = null;
        SynchronizationContext context = null;
        string lastType = "";
        string lastData = "";

        public BARCODE_RESULT Open()
        {
            opened = true;
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        public BARCODE_RESULT Close()
        {
            opened = false;
            callback = null;
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        public bool IsOpened()
        {
            return opened;
        }

        public BARCODE_RESULT SetCallback(BARCODECALLBACK proc)
        {
            callback = proc;
            context = SynchronizationContext.Current;
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        /// <summary>The trigger: reads the next barcode in front of the scanner.</summary>
        public BARCODE_RESULT Start()
        {
            if (!opened) return BARCODE_RESULT.BARCODE_RESULT_NOT_OPENED;
            List<string> codes = DeviceData.Lines("barcodes.txt");
            if (codes.Count == 0) return BARCODE_RESULT.BARCODE_RESULT_OK;
            string code = codes[next++ % codes.Count];
            int bar = code.IndexOf('|');
            lastType = bar < 0 ? "" : code.Substring(0, bar);
            lastData = code.Substring(bar + 1);
            DeviceData.Post(context, delegate { Raise(); });
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        void Raise()
        {
            BARCODECALLBACK proc = callback;
            if (opened && proc != null) proc();
        }

        public BARCODE_RESULT Stop()
        {
            return opened ? BARCODE_RESULT.BARCODE_RESULT_OK : BARCODE_RESULT.BARCODE_RESULT_NOT_OPENED;
        }

        public BARCODE_RESULT StartScanRawData()
        {
            return Start();
        }

        public BARCODE_RESULT StopScanRawData()
        {
            return Stop();
        }

        public BARCODE_RESULT GetBarcodeData(ref string data, ref string typeName, ref string symbologyId)
        {
            DeviceData.Fill(ref data, lastData);
            DeviceData.Fill(ref typeName, lastType);
            DeviceData.Fill(ref symbologyId, "");
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        public BARCODE_RESULT GetBarcodeRawData(ref byte[] data, ref int length, ref string typeName, ref string symbologyId)
        {
            byte[] raw = Encoding.UTF8.GetBytes(lastData);
            length = Math.Min(raw.Length, data.Length);
            Array.Copy(raw, data, length);
            DeviceData.Fill(ref typeName, lastType);
            DeviceData.Fill(ref symbologyId, "");
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        public BARCODE_RESULT GetLeaveLightsOn(ref bool on)
        {
            on = leaveLightsOn;
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        public BARCODE_RESULT SetLeaveLightsOn(bool on)
        {
            leaveLightsOn = on;
            Trace.WriteLine("SetLeaveLightsOn " + on);
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }

        public BARCODE_RESULT SetScanningLightsMode(int mode)
        {
            Trace.WriteLine("SetScanningLightsMode " + mode);
            return BARCODE_RESULT.BARCODE_RESULT_OK;
        }
    }
}
