// Stand-in for the Compact Framework's MessageWindow (Microsoft.WindowsCE.Forms), written from its
// callers in this repository: a window that only receives messages. A message posted to its Hwnd
// is delivered to WndProc on the thread that created the window.
using System;
using System.Collections.Generic;
using System.Threading;
using DeviceStandIn;
using System.Windows.Forms;

namespace Microsoft.WindowsCE.Forms
{
    public class MessageWindow : IDisposable
    {
        static readonly Dictionary<IntPtr, MessageWindow> windows = new Dictionary<IntPtr, MessageWindow>();
        static int lastHandle = 0x10000;

        readonly IntPtr hwnd;
        readonly SynchronizationContext context;

        public MessageWindow()
        {
            context = SynchronizationContext.Current;
            hwnd = new IntPtr(Interlocked.Increment(ref lastHandle));
            lock (windows) windows[hwnd] = this;
        }

        public IntPtr Hwnd
        {
            get { return hwnd; }
        }

        protected virtual void WndProc(ref Message m)
        {
        }

        void Deliver(Message m)
        {
            WndProc(ref m);
        }

        static MessageWindow Find(IntPtr hWnd)
        {
            MessageWindow window;
            lock (windows) windows.TryGetValue(hWnd, out window);
            return window;
        }

        /// <summary>Queues the message for the window's thread and returns at once.</summary>
        public static void PostMessage(ref Message m)
        {
            MessageWindow window = Find(m.HWnd);
            if (window == null) return;
            Message copy = m;
            DeviceData.Post(window.context, delegate { if (Find(copy.HWnd) == window) window.Deliver(copy); });
        }

        public void Dispose()
        {
            lock (windows) windows.Remove(hwnd);
        }
    }
}
