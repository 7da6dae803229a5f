using System;
using System.Drawing;
using System.Threading;

namespace modemControl
{
    /// <summary>
    /// The tray icon of the program, shown through the framework's tray icon. The icon may be
    /// changed from any thread; the change is made on the thread that created the tray icon.
    /// </summary>
    public class NotifyIcon
    {
        public delegate void DblClick();

        public event DblClick OnDblClick;

        private System.Windows.Forms.NotifyIcon trayIcon;
        private SynchronizationContext context;

        public NotifyIcon()
        {
            this.context = SynchronizationContext.Current;
            this.trayIcon = new System.Windows.Forms.NotifyIcon();
            this.trayIcon.Text = fmMain.WindowsName;
            this.trayIcon.DoubleClick += new EventHandler(this.trayIcon_DoubleClick);
        }

        public void Add(IntPtr hIcon)
        {
            this.trayIcon.Icon = Icon.FromHandle(hIcon);
            this.trayIcon.Visible = true;
        }

        public void Modify(IntPtr hIcon)
        {
            if (this.context == null)
            {
                this.SetIcon(hIcon);
                return;
            }
            this.context.Post(delegate { this.SetIcon(hIcon); }, null);
        }

        public void Remove()
        {
            this.trayIcon.Visible = false;
            this.trayIcon.Dispose();
            this.trayIcon = null;
        }

        private void SetIcon(IntPtr hIcon)
        {
            if (this.trayIcon != null)
            {
                this.trayIcon.Icon = Icon.FromHandle(hIcon);
            }
        }

        private void trayIcon_DoubleClick(object sender, EventArgs e)
        {
            if (this.OnDblClick != null)
            {
                this.OnDblClick();
            }
        }
    }
}
