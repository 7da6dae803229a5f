/*
 * Runs a single-instance demo form that logs suspend and resume events, choosing one of two
 * notification paths from the OS version. On the path where IsWinCE is true, a SysSvcApi instance
 * is created and given a callback delegate. On the other path, a message-only window is created,
 * and its handle is passed to PowerNotifications.dll; the form's handler then watches that
 * window's messages for one specific message number. The Enable and Disable buttons register and
 * unregister with the chosen path, play a success or failure sound, and append the outcome to the
 * list box. Closing the form unregisters before it releases the service object or window.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Threading;
using System.Runtime.InteropServices;
using Microsoft.WindowsCE.Forms;
using NSysSvcApi;

namespace SystemService_ReceiveSleepWakeupNotification
{
    internal static class Program
    {
        [MTAThread]
        static void Main()
        {
            // The lookup matches the .NET Compact Framework window class and this form's exact
            // title. If a matching window already exists, it is brought to the front and no second
            // form is started.
            IntPtr prevHWnd = _Native.Utils.FindWindow(_Native.Utils.NETCF_WND_CLASS_NAME, Form1.title);            
            if (prevHWnd != IntPtr.Zero)
            {                                
                _Native.Utils.SetForegroundWindow(prevHWnd);
            }
            else
            {
                // Show the form                
                Application.Run(new Form1());
            }
        }        
    }

    public class Form1 : Form
    {
        public const string title = "Receive SleepWakeup Notification Example";

        public const int WM_USER = 0x00000400;

        /// <summary>
        /// This is the message number that msgWnd_OnWndMsg compares against; every other message is
        /// ignored.
        /// </summary>
        public const int WM_WAKEUP_FROM_SUSPENDMODE = 302056448;   

        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ListBox lbxLog;
        private System.Windows.Forms.Button btnDisable;
        private System.Windows.Forms.Button btnEnable;
        /// <summary>
        /// Receives the handle of msgWnd, so notifications from this DLL arrive as messages at that
        /// window.
        /// </summary>
        [DllImport("PowerNotifications.dll", EntryPoint = "RequestResumeNotificationByMessage", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern bool RequestResumeNotificationByMessage(IntPtr hWnd);

        [DllImport("PowerNotifications.dll", EntryPoint = "StopResumeNotification", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern bool StopResumeNotification();

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.mainMenu1 = new System.Windows.Forms.MainMenu();
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnEnable = new System.Windows.Forms.Button();
            this.btnDisable = new System.Windows.Forms.Button();
            this.lbxLog = new System.Windows.Forms.ListBox();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            //
            // panel1
            //
            this.panel1.Controls.Add(this.lbxLog);
            this.panel1.Controls.Add(this.btnDisable);
            this.panel1.Controls.Add(this.btnEnable);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(238, 270);
            // 
            // btnEnable
            // 
            this.btnEnable.Location = new System.Drawing.Point(59, 167);
            this.btnEnable.Name = "btnEnable";
            this.btnEnable.Size = new System.Drawing.Size(122, 32);
            this.btnEnable.TabIndex = 0;
            this.btnEnable.Text = "Enable Notify";
            this.btnEnable.Click += new System.EventHandler(this.btnEnable_Click);
            // 
            // btnDisable
            // 
            this.btnDisable.Location = new System.Drawing.Point(59, 207);
            this.btnDisable.Name = "btnDisable";
            this.btnDisable.Size = new System.Drawing.Size(122, 32);
            this.btnDisable.TabIndex = 1;
            this.btnDisable.Text = "Disable Notify";
            this.btnDisable.Click += new System.EventHandler(this.btnDisable_Click);
            // 
            // lbxLog
            // 
            this.lbxLog.Dock = System.Windows.Forms.DockStyle.Top;
            this.lbxLog.Font = new System.Drawing.Font("Tahoma", 8F, System.Drawing.FontStyle.Regular);
            this.lbxLog.Location = new System.Drawing.Point(0, 0);
            this.lbxLog.Name = "lbxLog";
            this.lbxLog.Size = new System.Drawing.Size(238, 145);
            this.lbxLog.TabIndex = 2;
            //
            // Form1
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoScroll = true;
            this.ClientSize = new System.Drawing.Size(238, 270);
            this.Controls.Add(this.panel1);
            this.Menu = this.mainMenu1;
            this.Name = "Form1";
            this.Text = "Form1";
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Form1_Closing);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private System.ComponentModel.IContainer components = null;

        public SysSvcApi sysService = null;

        public SYSSVC_RESULT result = SYSSVC_RESULT.SYSSVC_RESULT_EFAIL;

        private _Native.NotiMsgWindow msgWnd = null;

        /// <summary>
        /// Only one branch runs, so exactly one of sysService and msgWnd is created and the other
        /// stays null; the button handlers and Closing check for null for this reason.
        /// </summary>
        public Form1()
        {
            this.InitializeComponent();
            this.Text = Form1.title;
            this.MinimizeBox = false;
            this.MaximizeBox = false;

            if (_Native.Utils.IsWinCE)
            {
                // WinCE
                this.Menu = null;
                this.panel1.Location = new Point(0, 0);

                // Create instance of Platform::SysSvcAPI class
                this.sysService = new SysSvcApi();
            }
            else
            {
                // CE5.0 AKU332
                this.msgWnd = new _Native.NotiMsgWindow();
                // msgWnd_OnWndMsg is subscribed here, so every message that reaches msgWnd passes
                // through it.
                this.msgWnd.OnWndMsg += new _Native.NotiMsgWindow.OnWndMsgEventHandler(this.msgWnd_OnWndMsg);
            }
        }

        /// <summary>
        /// On each path the form unregisters first and then releases the object. The reference is
        /// set to null, which makes a later Enable click return early on the WinCE path.
        /// </summary>
        private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (_Native.Utils.IsWinCE)
            {
                // WinCE
                if (this.sysService != null)
                {
                    this.sysService.SleepWakeupNotificationReset();
                    this.sysService.Dispose();
                    this.sysService = null;
                }
            }
            else
            {
                // CE5.0 AKU332
                StopResumeNotification();

                if (this.msgWnd != null)
                {
                    this.msgWnd.Dispose();
                    this.msgWnd = null;
                }
            }
        }

        /// <summary>
        /// The list is cleared once it holds more than 500 items. For example, the call made while
        /// 501 items are present clears the list and leaves only the new line. Selecting the last
        /// item keeps the newest line in view.
        /// </summary>
        public void AddString(string str)
        {
            if (this.lbxLog.Items.Count > 500) this.lbxLog.Items.Clear();
            this.lbxLog.Items.Add(str);
            this.lbxLog.SelectedIndex = this.lbxLog.Items.Count - 1;
        }

        /// <summary>
        /// Logs a start line, then 1, 2 and 3 with one-second sleeps, then an end line. This blocks
        /// the calling thread for about three seconds. enterSleep only changes the text.
        /// </summary>
        public void notifyCallbackProc(bool enterSleep)
        {
            this.AddString(enterSleep ? "+++ enter suspend mode" : "+++ wake up from suspend mode");
            for (int i = 0; i < 3; i++)
            {
                this.AddString(Convert.ToString(i + 1));
                Thread.Sleep(1000);
            }
            this.AddString(enterSleep ? "--- enter suspend mode" : "--- wake up from suspend mode");
        }

        /// <summary>
        /// This runs inside msgWnd's WndProc. The three one-second sleeps delay the thread that
        /// handles that window's messages for about three seconds.
        /// </summary>
        private void msgWnd_OnWndMsg(int nMessage, IntPtr wParam, IntPtr lParam)
        {
            if (nMessage == WM_WAKEUP_FROM_SUSPENDMODE)
            {
                this.AddString("+ wake up from suspend mode");
                for (int i = 0; i < 3; i++)
                {
                    this.AddString(Convert.ToString(i + 1));
                    Thread.Sleep(1000);
                }
                this.AddString("- wake up from suspend mode");
            }
        }

        private void btnEnable_Click(object sender, System.EventArgs e)
        {
            if (_Native.Utils.IsWinCE)
            {
                // WinCE
                if (this.sysService == null) return;

                // Beginning the flow to Suspend mode or wakeing up from Suspend mode.
                this.result = this.sysService.SleepWakeupNotificationSet(new SysSvcApi.SleepWakeupNotifyCALLBACK(this.notifyCallbackProc));
                // Any result other than SYSSVC_RESULT_SUCCESS counts as failure and plays
                // Fail.wav. The enum name is then logged.
                if (this.result != SYSSVC_RESULT.SYSSVC_RESULT_SUCCESS)
                    _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                else
                    _Native.Utils.PlaySound("\\Windows\\Success.wav");
                this.AddString("Enable Notify : " + this.result);
            }
            else
            {
                // CE5.0 AKU332
                if (this.msgWnd == null) return;
                // A true return means the registration succeeded; false plays the failure sound.
                bool ret = RequestResumeNotificationByMessage(this.msgWnd.Hwnd);
                if (ret)
                    _Native.Utils.PlaySound("\\Windows\\Success.wav");
                else
                    _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                this.AddString("Enable Notify : " + (ret ? "Success" : "Fail"));                
            }
        }

        /// <summary>
        /// Mirrors btnEnable_Click. On the non-WinCE branch no msgWnd check is needed, because
        /// StopResumeNotification takes no handle.
        /// </summary>
        private void btnDisable_Click(object sender, System.EventArgs e)
        {
            if (_Native.Utils.IsWinCE)
            {
                // WinCE
                if (this.sysService == null) return;

                // Reset flags
                this.result = this.sysService.SleepWakeupNotificationReset();
                if (this.result != SYSSVC_RESULT.SYSSVC_RESULT_SUCCESS)
                    _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                else
                    _Native.Utils.PlaySound("\\Windows\\Success.wav");
                this.AddString("Disable Notify : " + this.result);
            }
            else
            {
                // CE5.0 AKU332
                bool ret = StopResumeNotification();
                if (ret)
                    _Native.Utils.PlaySound("\\Windows\\Success.wav");
                else
                    _Native.Utils.PlaySound("\\Windows\\Fail.wav");
                this.AddString("Disable Notify : " + (ret ? "Success" : "Fail"));
            }
        }
    }
}
