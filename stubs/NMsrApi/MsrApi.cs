// Stand-in for the device's magnetic stripe reader API (NMsrApi), written from its callers in this
// repository. The cards swiped through the reader come from cards.txt in the device data folder,
// one per StartReadCard in turn; the callback runs on the caller's UI thread. When no card is left
// the read stays armed until CancelReadCard.
using System;
using System.Collections.Generic;
using System.Threading;
using DeviceStandIn;

namespace NMsrApi
{
    public enum MSR_RESULT
    {
        MSR_SUCCESS = 0,
        MSR_NOT_OPENED = 1,
        MSR_ALREADY_OPENED = 2,
        MSR_WAIT_PRINTER_JOB = 10,
        MSR_PRINTER_JOB_DONE = 11,
    }

    public class MsrApi
    {
        public delegate void MSRCALLBACK(MSR_RESULT result);

        bool opened = false;
        bool reading = false;
        int next = 0;
        string[] tracks = new string[4];
        MSRCALLBACK callback = null;
        SynchronizationContext context = null;

        public MSR_RESULT SetCallback(MSRCALLBACK proc)
        {
            callback = proc;
            context = SynchronizationContext.Current;
            return MSR_RESULT.MSR_SUCCESS;
        }

        public MSR_RESULT Open()
        {
            if (opened) return MSR_RESULT.MSR_ALREADY_OPENED;
            opened = true;
            return MSR_RESULT.MSR_SUCCESS;
        }

        public bool IsOpened()
        {
            return opened;
        }

        public MSR_RESULT Close()
        {
            if (!opened) return MSR_RESULT.MSR_NOT_OPENED;
            opened = false;
            reading = false;
            return MSR_RESULT.MSR_SUCCESS;
        }

        /// <summary>Arms the reader; the next card in cards.txt is swiped through it.</summary>
        public MSR_RESULT StartReadCard()
        {
            if (!opened) return MSR_RESULT.MSR_NOT_OPENED;
            reading = true;
            List<string> cards = DeviceData.Lines("cards.txt");
            if (next >= cards.Count) return MSR_RESULT.MSR_SUCCESS;
            string[] card = cards[next++].Split('|');
            for (int i = 0; i < tracks.Length; i++)
                tracks[i] = i < card.Length ? card[i].Trim() : "";
            DeviceData.Post(context, delegate { Swiped(); });
            return MSR_RESULT.MSR_SUCCESS;
        }

        void Swiped()
        {
            MSRCALLBACK proc = callback;
            if (!opened || !reading || proc == null) return;
            reading = false;
            proc(MSR_RESULT.MSR_SUCCESS);
        }

        public MSR_RESULT CancelReadCard()
        {
            if (!opened) return MSR_RESULT.MSR_NOT_OPENED;
            reading = false;
            return MSR_RESULT.MSR_SUCCESS;
        }

        public MSR_RESULT GetData(ref string track1, ref string track2, ref string track3, ref string track4)
        {
            // The callers pass empty strings and use what comes back as it is (no NUL to cut at).
            if (!opened) return MSR_RESULT.MSR_NOT_OPENED;
            track1 = tracks[0];
            track2 = tracks[1];
            track3 = tracks[2];
            track4 = tracks[3];
            return MSR_RESULT.MSR_SUCCESS;
        }
    }
}
