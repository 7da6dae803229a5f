/*
 * Windows Forms screen for a magnetic stripe reader. The constructor creates the reader, registers
 * msrCallbackProc and opens it, but only when the hardware options report a reader. One button
 * starts or cancels a read, and the button's caption serves as the state flag. The callback shows
 * tracks 1 to 3, plays a sound and resets the caption. Closing cancels any read, closes the reader
 * and disposes the system service.
 */
using _Native;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;
namespace MSR
{
	public class Form1 : System.Windows.Forms.Form
	{
		/// <summary>
		/// Program.FindWindow looks up this title to find a running copy, and the constructor sets
		/// the caption to the same literal, so the two must change together.
		/// </summary>
		public const string title = "MSR Example";

		private IContainer components;

		private MainMenu mainMenu1;

		private Button btnStartCancel;

		private TextBox tbxData;

		/// <summary>
		/// Stays null when the hardware check finds no reader, so the click handler and Closing
		/// both test for null before using it.
		/// </summary>
		public NMsrApi.MsrApi msr;

		public NSysSvcApi.SysSvcApi sysSvc;

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			mainMenu1 = new System.Windows.Forms.MainMenu();
			btnStartCancel = new System.Windows.Forms.Button();
			tbxData = new System.Windows.Forms.TextBox();
			SuspendLayout();
			btnStartCancel.Location = new System.Drawing.Point(3, 231);
			btnStartCancel.Name = "btnStartCancel";
			btnStartCancel.Size = new System.Drawing.Size(232, 36);
			btnStartCancel.TabIndex = 0;
			btnStartCancel.Text = "StartRead";
			btnStartCancel.Click += new System.EventHandler(btnStartCancel_Click);
			tbxData.Dock = System.Windows.Forms.DockStyle.Top;
			tbxData.Font = new System.Drawing.Font("Tahoma", 8f, System.Drawing.FontStyle.Regular);
			tbxData.Location = new System.Drawing.Point(0, 0);
			tbxData.Multiline = true;
			tbxData.Name = "tbxData";
			tbxData.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
			tbxData.Size = new System.Drawing.Size(238, 228);
			tbxData.TabIndex = 2;
			AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
			AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
			AutoScroll = true;
			base.ClientSize = new System.Drawing.Size(238, 270);
			Controls.Add(tbxData);
			Controls.Add(btnStartCancel);
			Menu = mainMenu1;
			Name = "Form1";
			Text = "Form1";
			base.Closing += new System.ComponentModel.CancelEventHandler(Form1_Closing);
			ResumeLayout(false);
		}
		public Form1()
		{
			InitializeComponent();
			base.Text = "MSR Example";
			base.MinimizeBox = false;
			base.MaximizeBox = false;
			if (Utils.IsWinCE)
			{
				Menu = null;
				tbxData.Location = new System.Drawing.Point(0, 0);
			}
			sysSvc = new NSysSvcApi.SysSvcApi();
			NSysSvcApi.HW_OPTIONS hw_options = default(NSysSvcApi.HW_OPTIONS);
			sysSvc.GetHardwareOptions(ref hw_options);
			if (hw_options.MSR == NSysSvcApi.HW_TYPE_MSR.NONE)
			{
				MessageBox.Show("MSR is not found!");
				return;
			}
			msr = new NMsrApi.MsrApi();
			msr.SetCallback(new NMsrApi.MsrApi.MSRCALLBACK(msrCallbackProc));
			var msrResult = msr.Open();
			// A failed Open still leaves msr assigned, and the click handler then reports the
			// problem through IsOpened.
			if (msrResult != (NMsrApi.MSR_RESULT)0)
			{
				MessageBox.Show("Open : " + msrResult.ToString());
				return;
			}
		}
		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (msr != null)
			{
				msr.CancelReadCard();
				msr.Close();
				msr = null;
			}
			if (sysSvc != null)
			{
				sysSvc.Dispose();
				sysSvc = null;
			}
		}
		public void msrCallbackProc(NMsrApi.MSR_RESULT MsrResult)
		{
			Debug.WriteLine("msrCallbackProc, " + MsrResult.ToString());
			switch (MsrResult)
			{
				case (NMsrApi.MSR_RESULT)0:
					{
						string text = string.Empty;
						string szData = string.Empty;
						string szData2 = string.Empty;
						string szData3 = string.Empty;
						string szData4 = string.Empty;
						if (msr.GetData(ref szData, ref szData2, ref szData3, ref szData4) == (NMsrApi.MSR_RESULT)0)
						{
							text = "[Track1] \r\n";
							if (!string.IsNullOrEmpty(szData))
							{
								text += szData;
								text += "\r\n\r\n";
							}
							text += "[Track2] \r\n";
							if (!string.IsNullOrEmpty(szData2))
							{
								text += szData2;
								text += "\r\n\r\n";
							}
							text += "[Track3] \r\n";
							if (!string.IsNullOrEmpty(szData3))
							{
								text += szData3;
								text += "\r\n\r\n";
							}
							// The text box and success sound change only when at least one of
							// tracks 1 to 3 has data. For example, if only track 2 holds 123, the
							// box shows the three headers with 123 under Track2. If all three
							// tracks are empty, the text is dropped.
							if (!string.IsNullOrEmpty(szData) || !string.IsNullOrEmpty(szData2) || !string.IsNullOrEmpty(szData3))
							{
								Utils.PlaySound("\\Windows\\Success.wav");
								tbxData.Text = text;
							}
							// The caption goes back to StartRead whenever GetData returns 0, even
							// when no track has data.
							btnStartCancel.Text = "StartRead";
						}
						break;
					}
				case (NMsrApi.MSR_RESULT)10:
					tbxData.Text = "\r\n\r\n\r\n\r\n\r\n        Waiting for end of printing job...";
					break;
				case (NMsrApi.MSR_RESULT)11:
					tbxData.Text = string.Empty;
					break;
				default:
					tbxData.Text = MsrResult.ToString();
					Utils.PlaySound("\\Windows\\Fail.wav");
					break;
			}
		}
		private void btnStartCancel_Click(object sender, System.EventArgs e)
		{
			if (msr != null)
			{
				if (!msr.IsOpened())
				{
					MessageBox.Show("MSR is not opened");
				}
				else
				{
					var msrResult = (NMsrApi.MSR_RESULT)6;
					// Compares against the exact caption set in InitializeComponent and the
					// callback, so renaming it in only one place breaks the toggle.
					if (btnStartCancel.Text.Equals("StartRead"))
					{
						msrResult = msr.StartReadCard();
						if (msrResult == (NMsrApi.MSR_RESULT)0)
						{
							tbxData.Text = string.Empty;
							btnStartCancel.Text = "CancelRead";
						}
						else
						{
							MessageBox.Show("StartReadCard : " + msrResult.ToString());
							Utils.PlaySound("\\Windows\\Fail.wav");
						}
					}
					else
					{
						msrResult = msr.CancelReadCard();
						if (msrResult == (NMsrApi.MSR_RESULT)0)
						{
							btnStartCancel.Text = "StartRead";
						}
						else
						{
							MessageBox.Show("CancelReadCard : " + msrResult.ToString());
							Utils.PlaySound("\\Windows\\Fail.wav");
						}
					}
				}
			}
		}
	}
}
