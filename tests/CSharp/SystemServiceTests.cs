/*
 * Checks the system service settings form against the "system-service" data and a "nothing"
 * folder. It covers the device ID, the radio power switches, vibrator and flash light, timeouts
 * and brightness per power source, keypad case, the reset and suspend buttons and the hardware
 * option list. Settings written by one form are read back by a second form opened on the same data
 * folder, since Open does not call UseData. Check boxes are tapped through OnClick so that their
 * own toggle and click handlers run, and device calls are caught in a trace log.
 */
extern alias p027;

using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;
using Form1 = p027::SystemService.Form1;

namespace DemoTests
{
    public class SystemServiceTests
    {
        static Form1 Open()
        {
            Form1 form = null;
            // Boxes the constructor opens are answered and thrown away; the test that checks them
            // builds its form itself.
            Ui.Answering(() => form = new Form1());
            form.Show();
            return form;
        }

        static T Get<T>(Form1 form, string name) { return Ui.Field<T>(form, name); }

        /// <summary>A tap on a check box, which toggles it as a person's would.</summary>
        static void Tap(Form1 form, string name) { Ui.Call(Get<CheckBox>(form, name), "OnClick", System.EventArgs.Empty); }

        /// <summary>
        /// Order: the device turn-off timeout, the backlight turn-off timeout, then backlight
        /// brightness.
        /// </summary>
        static decimal[] Spinners(Form1 form)
        {
            return new[] { Get<NumericUpDown>(form, "nudTurnOffDevice").Value, Get<NumericUpDown>(form, "nudTurnOffBacklight").Value, Get<NumericUpDown>(form, "nudBacklightBrightness").Value };
        }

        [Fact]
        public void DeviceIdIsShown()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            Assert.Equal("TEST-0042", Get<TextBox>(form, "tbxDeviceID").Text);
            form.Close();
        }

        [Fact]
        public void WiFiAndBluetoothPowerIsReadAndSwitched()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            Assert.True(Get<CheckBox>(form, "chkWiFi").Checked);
            Assert.False(Get<CheckBox>(form, "chkBluetooth").Checked);
            Tap(form, "chkWiFi");
            Tap(form, "chkBluetooth");
            form.Close();
            // Reopened on the same folder, the new form reads back the toggled states.
            form = Open();
            Assert.False(Get<CheckBox>(form, "chkWiFi").Checked);
            Assert.True(Get<CheckBox>(form, "chkBluetooth").Checked);
            form.Close();
        }

        [Fact]
        public void VibratorAndFlashLightReachTheDevice()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            using (TraceLog log = new TraceLog())
            {
                Tap(form, "chkVibrator");
                Tap(form, "chkFlashLight");
                Tap(form, "chkFlashLight");
                Assert.Equal(new[] { "SetVibratorEnable True", "EnableFlashLight True", "EnableFlashLight False" }, log.Lines);
            }
            form.Close();
        }

        [Fact]
        public void EachPowerSourceKeepsItsOwnTimeoutsAndBrightness()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            // Mode index 0 starts at 180, 30 and 60.
            Assert.Equal(new decimal[] { 180, 30, 60 }, Spinners(form));
            Get<NumericUpDown>(form, "nudTurnOffDevice").Value = 300;
            Get<NumericUpDown>(form, "nudTurnOffBacklight").Value = 45;
            Get<NumericUpDown>(form, "nudBacklightBrightness").Value = 70;
            Get<ComboBox>(form, "cbxMode").SelectedIndex = 1;
            // Index 1 shows 900, 120 and 100; switching back to index 0 below shows the edited
            // 300, 45 and 70, so each mode keeps its own values.
            Assert.Equal(new decimal[] { 900, 120, 100 }, Spinners(form));
            Get<ComboBox>(form, "cbxMode").SelectedIndex = 0;
            Assert.Equal(new decimal[] { 300, 45, 70 }, Spinners(form));
            form.Close();
        }

        [Fact]
        public void KeypadStatusIsReadAndWritten()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            Assert.Equal("Upper case", Get<ComboBox>(form, "cbxKeypadStatus").Text);
            // Index 0 is Lower case, and the change is written at once, as the reopened form
            // shows.
            Get<ComboBox>(form, "cbxKeypadStatus").SelectedIndex = 0;
            form.Close();
            form = Open();
            Assert.Equal("Lower case", Get<ComboBox>(form, "cbxKeypadStatus").Text);
            form.Close();
        }

        [Fact]
        public void SoftResetAndSuspendReachTheDevice()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            using (TraceLog log = new TraceLog())
            {
                Get<Button>(form, "btnSoftReset").PerformClick();
                Get<Button>(form, "btnEnterSuspendState").PerformClick();
                Assert.Equal(new[] { "SoftReset", "EnterSuspendState" }, log.Lines);
            }
            form.Close();
        }

        [Fact]
        public void HardwareOptionListShowsTheModules()
        {
            Ui.UseData("system-service");
            Form1 form = Open();
            List<string> boxes = Ui.Answering(() => Get<Button>(form, "btnHWOptions").PerformClick());
            // A single box lists each module and whether it is available.
            Assert.Equal(new[] { "Barcode : Available\r\nBluetooth : Available\r\nCamera : ---\r\nFingerPrint : ---\r\nGPS : ---\r\n"
                + "RFID HF : ---\r\nModem : ---\r\nMSR : ---\r\nPrinter : ---\r\nSmartCard : ---\r\nRFID UHF : ---\r\nWiFi : Available\r\n" }, boxes);
            form.Close();
            Assert.Null(form.sysService);
        }

        [Fact]
        public void UnitWithoutModulesOrSettingsReportsEachFailedRead()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            List<string> boxes = Ui.Answering(() => form = new Form1());
            // With no data, each of the four reads made at start opens its own failure box, in
            // this order, and the form is still built.
            Assert.Equal(new[] { "SuspendReadTimeoutValue : SYSSVC_RESULT_EFAIL", "BacklightReadTimeoutValue : SYSSVC_RESULT_EFAIL",
                "BacklightReadBrightness : SYSSVC_RESULT_EFAIL", "GetKBDStatus : SYSSVC_RESULT_EFAIL" }, boxes);
            // The radio switches are disabled, and no system service reference is kept even before
            // the close.
            Assert.False(Get<CheckBox>(form, "chkWiFi").Enabled);
            Assert.False(Get<CheckBox>(form, "chkBluetooth").Enabled);
            Assert.Null(form.sysService);
            form.Close();
        }
    }
}
