/*
 * Runs a camera sample form. The constructor checks the platform and hardware, opens the camera
 * against the preview picture box and fills the setting controls from the sensor's reported info
 * and capabilities. Only after that does it attach the change handlers. Each handler edits one
 * field of the shared sensor struct, passes the whole struct by ref to the matching CamApi setter,
 * and reports failure with a sound and a message box. After a successful Capture call the wait
 * cursor stays; camCallbackProc resets it on the capture-completed message and restarts preview
 * when doPreview is set.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using NSysSvcApi;
using NCamApi;
using _Native;

namespace Camera
{
	public partial class Form1 : Form
	{
		/// <summary>
		/// Program also searches for a window with this title to find a running instance, so
		/// changing it changes that lookup too.
		/// </summary>
		public const string title = "Camera Example";

		/// <summary>
		/// Current sensor settings. Every setter receives the whole struct, so choices made earlier
		/// travel along with each later call.
		/// </summary>
		public SENSOR_SETUP_INFO sensor;
		public SENSOR_CAPA sensorCapabilities;
		public SysSvcApi sysSvc = null;
		/// <summary>
		/// Stays null when the constructor returns at the platform check or on a missing camera,
		/// and every handler then returns at once.
		/// </summary>
		public CamApi cam = null;
		/// <summary>
		/// Set only after EnableFlash succeeds, so Form1_Closing knows whether the flash must be
		/// switched off.
		/// </summary>
		public bool flashEnabled = false;
		/// <summary>
		/// True while preview is wanted; camCallbackProc reads it to restart preview after a
		/// capture completes.
		/// </summary>
		public bool doPreview = false;

		public Form1()
		{
			InitializeComponent();

			// Sets the title of the form
			Text = title;

			//Hides minimize buttons in the upper right
			MinimizeBox = false;
			MaximizeBox = false;

			// On the other branch the constructor returns before any service or camera exists,
			// leaving the lists empty and no handlers attached.
			if (Utils.IsWinCE)
			{
				Menu = null;                            //Hides the default menu
			}
			else
			{
				MessageBox.Show("in Windows Mobile, you can not use this sample. Please refer to the Windows Mobile 6 SDK");
				return;
			}

			sysSvc = new SysSvcApi();
			HW_OPTIONS hw_options = new HW_OPTIONS();
			sysSvc.GetHardwareOptions(ref hw_options);
			// With no camera the service is released and nothing else is set up.
			if (hw_options.Camera == HW_TYPE_CAM.HW_TYPE_CAM_NOCAM)
			{
				sysSvc.Dispose();
				sysSvc = null;

				MessageBox.Show("Camera is not found!");
				return;
			}
			// For a camera-based barcode reader, any running barcode emulator window is sent its
			// close ID as WM_COMMAND before the camera is opened; FindWindow returns zero when no
			// such window exists, and then nothing is sent.
			if (hw_options.Barcode == HW_TYPE_BARCODE.BARCODE_CAMERA ||
				hw_options.Barcode == HW_TYPE_BARCODE.BARCODE_CAMERA_IMAGE)
			{
				IntPtr hwnd = Utils.FindWindow(BarcodeEmulatorInfo.WindowClass, BarcodeEmulatorInfo.WindowTitle);
				if (hwnd != IntPtr.Zero)
					Utils.SendMessage(hwnd, Utils.WM_COMMAND, BarcodeEmulatorInfo.CloseID, 0);
			}

			// The camera gets the preview box's window handle, and the callback is registered
			// before Open.
			cam = new CamApi(pbxPreview.Handle);
			cam.SetCallBack(new CamApi.CAMERACALLBACK(camCallbackProc));
			CAM_RESULT result = cam.Open();
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				sysSvc.Dispose();
				sysSvc = null;

				MessageBox.Show("Open : " + result.ToString());
				return;
			}

			// sensor supplies the current settings such as resolution; sensorCapabilities supplies
			// the ranges and defaults for the three numeric controls.
			sensor = new SENSOR_SETUP_INFO();
			cam.GetInfo(ref sensor);
			cam.GetSensorCapa(ref sensorCapabilities);

			cbxWhiteBalance.Items.Add("Auto");
			cbxWhiteBalance.Items.Add("Cloudy");
			cbxWhiteBalance.Items.Add("Fluorescent");
			cbxWhiteBalance.Items.Add("Incandescent");
			cbxWhiteBalance.Items.Add("Sunny");
			cbxWhiteBalance.SelectedIndex = 0;

			cbxFlipMirror.Items.Add("No Effect");
			cbxFlipMirror.Items.Add("Flip");
			cbxFlipMirror.Items.Add("Mirror");
			cbxFlipMirror.Items.Add("Flip & Mirror");
			cbxFlipMirror.SelectedIndex = 0;

			cbxDigitalEffect.Items.Add("No Effect");
			cbxDigitalEffect.Items.Add("Blue");
			cbxDigitalEffect.Items.Add("Green");
			cbxDigitalEffect.Items.Add("Mono");
			cbxDigitalEffect.Items.Add("Negative");
			cbxDigitalEffect.Items.Add("Red");
			cbxDigitalEffect.Items.Add("Sepia");
			cbxDigitalEffect.Items.Add("Violet");
			cbxDigitalEffect.SelectedIndex = 0;

			cbxFlashLight.Items.Add("Off");
			cbxFlashLight.Items.Add("On");
			cbxFlashLight.SelectedIndex = 0;

			cbxResolution.Items.Add("QQVGA");
			cbxResolution.Items.Add("QVGA");
			cbxResolution.Items.Add("CIF");
			cbxResolution.Items.Add("VGA");
			cbxResolution.Items.Add("SVGA");
			cbxResolution.Items.Add("XGA");
			cbxResolution.Items.Add("SXGA");
			cbxResolution.Items.Add("UXGA");
			cbxResolution.Items.Add("QXGA");

			// Combo positions are used as CAM_RESOL values here and in btnCapture_Click, so the
			// nine entries must stay in the enum's numeric order.
			cbxResolution.SelectedIndex = (int)sensor.Resol;

            // Value is set after Minimum and Maximum because NumericUpDown throws when Value lies
            // outside its range.
            nudContrast.Minimum = sensorCapabilities.Contrast.ContrastMin;
            nudContrast.Maximum = sensorCapabilities.Contrast.ContrastMax;
            nudContrast.Value = sensorCapabilities.Contrast.ContrastDefault;

            nudSaturation.Minimum = sensorCapabilities.Saturation.SaturationMin;
            nudSaturation.Maximum = sensorCapabilities.Saturation.SaturationMax;
            nudSaturation.Value = sensorCapabilities.Saturation.SaturationDefault;

            nudBrightness.Minimum = sensorCapabilities.Brightness.BrightMin;
            nudBrightness.Maximum = sensorCapabilities.Brightness.BrightMax;
            nudBrightness.Value = sensorCapabilities.Brightness.BrightDefault;

			// Handlers are attached only now, so the SelectedIndex and Value assignments above
			// send nothing to the camera.
			cbxWhiteBalance.SelectedIndexChanged += new EventHandler(cbxWhiteBalance_SelectedIndexChanged);
			cbxFlipMirror.SelectedIndexChanged += new EventHandler(cbxFlipMirror_SelectedIndexChanged);
			cbxDigitalEffect.SelectedIndexChanged += new EventHandler(cbxDigitalEffect_SelectedIndexChanged);
			cbxFlashLight.SelectedIndexChanged += new EventHandler(cbxFlashLight_SelectedIndexChanged);
			nudContrast.ValueChanged += new EventHandler(nudContrast_ValueChanged);
			nudSaturation.ValueChanged += new EventHandler(nudSaturation_ValueChanged);
			nudBrightness.ValueChanged += new EventHandler(nudBrightness_ValueChanged);
		}

		/// <summary>
		/// Order on close is flash off, preview stopped, then camera closed, and only while the
		/// camera reports open. Clearing cam afterwards makes any late handler call return early.
		/// </summary>
		private void Form1_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
			if (cam != null)
			{
				if (cam.IsOpen())
				{
					if (flashEnabled)
						cam.EnableFlash(false);
					cam.StopPreview();
					cam.Close();
				}
				cam = null;
			}

			if (sysSvc != null)
			{
				sysSvc.Dispose();
				sysSvc = null;
			}
		}

		/// <summary>
		/// Only the capture-completed message is handled; any other message passes through the
		/// switch with no effect.
		/// </summary>
		public void camCallbackProc(CamApi.CAMERAMSG camMsg)
		{
			switch (camMsg)
			{
				case CamApi.CAMERAMSG.CAMERAMSG_CAPTURE_COMPLETED:
					Utils.PlaySound("\\Windows\\Success.wav");
					System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
					// A stopped preview stays stopped, because btnStop_Click clears doPreview.
					if (doPreview)
						cam.StartPreview();
					break;

			}
		}

		private void btnPreview_Click(object sender, EventArgs e)
		{
			// doPreview follows the result, so a failed start keeps camCallbackProc from
			// restarting preview.
			if (cam == null) return;

			CAM_RESULT result = cam.StartPreview();
			if (result == CAM_RESULT.CAM_SUCCESS)
			{
				doPreview = true;
			}
			else
			{
				doPreview = false;
				MessageBox.Show("StartPreview : " + result.ToString());
			}
		}

		private void btnStop_Click(object sender, EventArgs e)
		{
			if (cam == null) return;

			CAM_RESULT result = cam.StopPreview();
			if (result == CAM_RESULT.CAM_SUCCESS)
			{
				doPreview = false;
				// Forces the picture box to repaint once preview has stopped.
				pbxPreview.Refresh();
			}
			else
			{
				MessageBox.Show("StopPreview : " + result.ToString());
			}
		}

		private void btnCapture_Click(object sender, EventArgs e)
		{
			if (cam == null) return;

			string szPath;
			// Captures are saved to the root folder named Flash Disk.
			szPath = "\\" + "Flash Disk" + "\\";

			CAPTURE_SETUP_INFO captureSetupInfo = new CAPTURE_SETUP_INFO();
			captureSetupInfo.SensorSetup = sensor;
			captureSetupInfo.SensorSetup.ColorSpace = CAM_COL_SP.CAM_COL_SP_RGB565;
			captureSetupInfo.SensorSetup.bpp = CAM_BPP.CAM_BPP_16;
			// Resolution is read from the combo at capture time; nothing else in this form writes
			// the choice into sensor.Resol.
			captureSetupInfo.SensorSetup.Resol = (CAM_RESOL)cbxResolution.SelectedIndex;
			captureSetupInfo.imgFormat = IMG_ENCODE_FORMAT.IMG_FMT_JPEG;
			captureSetupInfo.nJpegQuality = 100;
			// Date parts are zero-padded, so 2024-01-02 03:04:05 becomes "20240102030405.jpg" and
			// different times give different names.
			captureSetupInfo.sSavePath = szPath + DateTime.Now.ToString("yyyyMMddHHmmss") + ".jpg";

			// On success the wait cursor stays until camCallbackProc resets it; on failure it is
			// reset below.
			Cursor.Current = Cursors.WaitCursor;

			CAM_RESULT result = cam.Capture(ref captureSetupInfo);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Cursor.Current = Cursors.Default;

				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("Capture : " + result.ToString());
			}
		}

		private void cbxWhiteBalance_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			// The switch has no default, so an index outside 0 to 4 leaves the field as it was and
			// still calls the setter.
			switch (cbxWhiteBalance.SelectedIndex)
			{
				case 0: sensor.WhiteBalance = WHITE_BAL.WB_AUTO; break;
				case 1: sensor.WhiteBalance = WHITE_BAL.WB_CLOUDY; break;
				case 2: sensor.WhiteBalance = WHITE_BAL.WB_FLUORESCENT; break;
				case 3: sensor.WhiteBalance = WHITE_BAL.WB_INCANDESCENT; break;
				case 4: sensor.WhiteBalance = WHITE_BAL.WB_SUNNY; break;
			}
			CAM_RESULT result = cam.SetWhiteBalance(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetWhiteBalance : " + result.ToString());
			}
		}

		private void cbxFlipMirror_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			System.Diagnostics.Debug.WriteLine("cbxFlipMirror : " + cbxFlipMirror.SelectedIndex.ToString());
			switch (cbxFlipMirror.SelectedIndex)
			{
				case 0: sensor.FlipMirror = FLIP_MIRROR.NONE; break;
				case 1: sensor.FlipMirror = FLIP_MIRROR.MIR_VERTICAL; break;
				case 2: sensor.FlipMirror = FLIP_MIRROR.MIR_HORIZONTAL; break;
				case 3: sensor.FlipMirror = FLIP_MIRROR.MIR_FLIP; break;
			}
			CAM_RESULT result = cam.SetFlipMirror(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetFlipMirror : " + result.ToString());
			}
		}

		private void cbxDigitalEffect_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			switch (cbxDigitalEffect.SelectedIndex)
			{
				case 0: sensor.Effect = EFFECT.NONE; break;
				case 1: sensor.Effect = EFFECT.BLUE; break;
				case 2: sensor.Effect = EFFECT.GREEN; break;
				case 3: sensor.Effect = EFFECT.MONO; break;
				case 4: sensor.Effect = EFFECT.NEGATIVE; break;
				case 5: sensor.Effect = EFFECT.RED; break;
				case 6: sensor.Effect = EFFECT.SEPIA; break;
				case 7: sensor.Effect = EFFECT.VIOLET; break;
			}
			CAM_RESULT result = cam.SetEffect(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetEffect : " + result.ToString());
			}
		}

		private void nudContrast_ValueChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			// NumericUpDown holds a decimal, so it is converted to int before the enum cast; a
			// value of 3 becomes CONT_OPTIONS 3 whether or not that value has a name.
			sensor.Contrast = (CONT_OPTIONS)(int)nudContrast.Value;
			System.Diagnostics.Debug.WriteLine("sensor.Contrast: " + sensor.Contrast.ToString());
			CAM_RESULT result = cam.SetContrast(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetContrast : " + result.ToString());
			}
		}

		private void nudSaturation_ValueChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			sensor.Saturation = (SAT_OPTIONS)(int)nudSaturation.Value;
			System.Diagnostics.Debug.WriteLine("sensor.Saturation: " + sensor.Saturation.ToString());
			CAM_RESULT result = cam.SetSaturation(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetSaturation : " + result.ToString());
			}
		}

		private void nudBrightness_ValueChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			// Brightness is a plain int field, so no enum cast is needed.
			sensor.Brightness = (int)nudBrightness.Value;
			System.Diagnostics.Debug.WriteLine("sensor.Brightness: " + sensor.Brightness.ToString());
			CAM_RESULT result = cam.SetBrightness(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetBrightness : " + result.ToString());
			}
		}

		private void cbxFlashLight_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cam == null) return;

			// Index 0 means Off, and any other index turns the flash on.
			CAM_RESULT result = cam.EnableFlash((cbxFlashLight.SelectedIndex == 0) ? false : true);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("EnableFlash : " + result.ToString());
			}
			else
			{
				// Updated only on success, so flashEnabled matches the last state the camera
				// accepted.
				flashEnabled = (cbxFlashLight.SelectedIndex == 0) ? false : true;
			}
		}

		private void btnAutoFocus_Click(object sender, EventArgs e)
		{
			if (cam == null) return;

			// bAutoFocus is never set back to false here, so it stays true in sensor for every
			// later setter call.
			sensor.bAutoFocus = true;
			CAM_RESULT result = cam.SetAutoFocus(ref sensor);
			if (result != CAM_RESULT.CAM_SUCCESS)
			{
				Utils.PlaySound("\\Windows\\Fail.wav");

				MessageBox.Show("SetAutoFocus : " + result.ToString());
			}
		}
	}
}
