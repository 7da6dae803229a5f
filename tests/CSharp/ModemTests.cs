/*
 * Exercises the modem demo form end to end by clicking its buttons and reading its log list box,
 * against a data set chosen by name ("modem", "modem-locked" or "nothing"). The helpers open the
 * form and power it up. They dial and wait until the expected log line appears, because power and
 * RAS states arrive through callbacks rather than during the click. Auth answers the PIN/PUK
 * dialog and hands back only the log lines that exchange added. TraceLog blocks capture the native
 * calls the form makes while they are open, so the tests can check exact call order on dial, sleep
 * and close.
 */
extern alias p017;

using System.Collections.Generic;
using System.Windows.Forms;
using NModemApi;
using Xunit;
using Form1 = p017::Modem.Form1;

namespace DemoTests
{
    public class ModemTests
    {
        /// <summary>
        /// Opens a Form1 on the named data set. The no-modem test is the one test that builds the
        /// form directly instead.
        /// </summary>
        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        static List<string> Log(Form1 form)
        {
            // A fresh copy is built on each call, so the WaitFor lambdas see lines that arrive
            // after the click.
            List<string> lines = new List<string>();
            foreach (object item in Ui.Field<ListBox>(form, "lbxLog").Items) lines.Add(item.ToString());
            return lines;
        }

        /// <summary>
        /// PerformClick runs the button's handler on the test thread, so anything the handler logs
        /// at once can be read straight after.
        /// </summary>
        static void Click(Form1 form, string button) { Ui.Field<Button>(form, button).PerformClick(); }

        static Form1 PoweredUp(string data)
        {
            Form1 form = Open(data);
            Click(form, "btnPowerUp");
            // Power-up completes through a callback, so later clicks would otherwise reach an
            // unpowered modem; the power test shows that case logging "Not powered on".
            Assert.True(Ui.WaitFor(() => Log(form).Contains("PowerUp : SUCCESS")));
            return form;
        }

        static void Dial(Form1 form)
        {
            Click(form, "btnRasDial");
            Assert.True(Ui.WaitFor(() => Log(form).Contains("RAS : RASCS_Connected")));
        }

        /// <summary>Clicks Auth Status, answering the PIN/PUK dialog with the codes given.</summary>
        static List<string> Auth(Form1 form, string code, string newCode = "")
        {
            // Only lines added after this count are returned: with 2 lines before and 3 added,
            // GetRange(2, 3) yields just those 3.
            int before = Log(form).Count;
            // The dialog callback fills both code boxes and confirms with OK; newCode stays ""
            // when only a PIN is asked for.
            Ui.Answering(() => Click(form, "btnAuthStatus"), (f, text) =>
            {
                Ui.Field<TextBox>(f, "tbxCode").Text = code;
                Ui.Field<TextBox>(f, "tbxNewCode").Text = newCode;
                return DialogResult.OK;
            });
            return Log(form).GetRange(before, Log(form).Count - before);
        }

        [Fact]
        public void NoModemSaysSoAndMakesNoContext()
        {
            // No modem is in this data set, and Open is not used, so the data is chosen before the
            // constructor runs.
            Ui.UseData("nothing");
            Form1 form = null;
            // The form is assigned inside the lambda so it can still be checked and closed
            // afterwards; the not-found box is the single message expected.
            Assert.Equal(new[] { "Modem is not found!" }, Ui.Answering(() => form = new Form1()));
            Assert.Null(form.modem);
            form.Close();
        }

        [Fact]
        public void PowerUpAndDownCompleteThroughTheCallback()
        {
            Form1 form = Open("modem");
            Click(form, "btnPowerUp");
            // While power-up is pending, dialing is blocked; the button is enabled again once
            // SUCCESS is logged.
            Assert.False(Ui.Field<Button>(form, "btnRasDial").Enabled);
            Assert.True(Ui.WaitFor(() => Log(form).Contains("PowerUp : SUCCESS")));
            // Comparing the whole log shows that power-up wrote exactly these two lines and
            // nothing else.
            Assert.Equal(new[] { "PowerUp Initialize...", "PowerUp : SUCCESS" }, Log(form));
            Assert.True(Ui.Field<Button>(form, "btnRasDial").Enabled);
            Click(form, "btnPowerDown");
            Assert.True(Ui.WaitFor(() => Log(form).Contains("PowerDown : SUCCESS")));
            Click(form, "btnGetRssi");
            // After power-down, the RSSI request's last log line is the refusal rather than a
            // reading.
            Assert.Equal("Not powered on", Log(form)[Log(form).Count - 1]);
            form.Close();
        }

        [Fact]
        public void RasDialConnectsWithApnUserAndPasswordAndHangUpDisconnects()
        {
            Form1 form = PoweredUp("modem");
            // The trace is read inside the using block, so it covers just the dial.
            using (TraceLog trace = new TraceLog())
            {
                Dial(form);
                // The test sets no text box, so the entry name, number, APN and credentials in
                // this line come from the form's initial field values.
                Assert.Contains("RasDial HSDPA-MDM *99# +CGDCONT=1,\"IP\",\"www.apn.example\" apnuser@carrier.example/YOUR_PASSWORD", trace.Lines);
            }
            Assert.True(form.isConnected);
            Assert.True(Ui.Field<Button>(form, "btnRasHangUp").Enabled);
            Click(form, "btnRasHangUp");
            // The hang-up result is logged during the click, but the Disconnected state arrives
            // later through the RAS callback, hence the wait.
            Assert.Contains("RasHangUp : " + _Native.RAS.RASError.SUCCESS, Log(form));
            Assert.True(Ui.WaitFor(() => Log(form).Contains("RAS : RASCS_Disconnected")));
            Assert.False(form.isConnected);
            form.Close();
        }

        [Fact]
        public void FailedDialLogsTheErrorAndGivesTheControlsBack()
        {
            // With this data set the dial fails at once with no carrier, and the controls are
            // handed back.
            Form1 form = PoweredUp("modem-locked");
            Click(form, "btnRasDial");
            Assert.Equal("RasDial : ERROR_NO_CARRIER", Log(form)[Log(form).Count - 1]);
            Assert.True(Ui.Field<Button>(form, "btnRasDial").Enabled);
            // An empty entry name gives a different error, and the power-down button stays usable.
            Ui.Field<TextBox>(form, "tbxEntryName").Text = "";
            Click(form, "btnRasDial");
            Assert.Equal("RasDial : ERROR_CANNOT_FIND_PHONEBOOK_ENTRY", Log(form)[Log(form).Count - 1]);
            Assert.True(Ui.Field<Button>(form, "btnPowerDown").Enabled);
            form.Close();
        }

        [Fact]
        public void DialErrorReportedMidwayHangsUpAndGivesTheControlsBack()
        {
            Form1 form = PoweredUp("modem");
            using (TraceLog trace = new TraceLog())
            {
                Click(form, "btnRasDial");
                // Directly after the click the dial is in progress, so the button is disabled.
                Assert.False(Ui.Field<Button>(form, "btnRasDial").Enabled);
                // RAS reports a failed authentication: the state it reached, with the error (691).
                Message m = Message.Create(form.msgWnd.Hwnd, 0xCCCD, new System.IntPtr((int)_Native.RAS.RasConnState.RASCS_Authenticate), new System.IntPtr(691));
                Microsoft.WindowsCE.Forms.MessageWindow.PostMessage(ref m);
                // The error must be handled within 1000 ms, and the form must hang up and
                // re-enable dialing.
                Assert.True(Ui.WaitFor(() => Ui.Field<Button>(form, "btnRasDial").Enabled, 1000));
                Assert.Contains("RasHangUp", trace.Lines);
            }
            // A condition that is never true simply pauses for 2.5 s, letting any late callback
            // arrive before the test checks that no connection was reported.
            Ui.WaitFor(() => false, 2500);
            Assert.DoesNotContain("RAS : RASCS_Connected", Log(form));
            Assert.False(form.isConnected);
            form.Close();
        }

        [Fact]
        public void ApnTooLongForTheEntryIsRefusedWithoutACrash()
        {
            Form1 form = PoweredUp("modem");
            Ui.Field<TextBox>(form, "tbxAPN").Text = "internet.long-name.carrier.example";
            Click(form, "btnRasDial");
            // Before any entry exists, the long APN makes entry creation fail and the controls
            // come back.
            Assert.Equal("CreateRasEntryName : " + _Native.RAS.RASError.ERROR_UNKNOWN, Log(form)[Log(form).Count - 1]);
            Assert.True(Ui.Field<Button>(form, "btnRasDial").Enabled);
            Ui.Field<TextBox>(form, "tbxAPN").Text = "www.apn.example";
            // With a shorter APN the entry is created and the dial connects.
            Dial(form);
            Click(form, "btnRasHangUp");
            Assert.True(Ui.WaitFor(() => Log(form).Contains("RAS : RASCS_Disconnected")));
            Ui.Field<TextBox>(form, "tbxAPN").Text = "internet.long-name.carrier.example";
            using (TraceLog trace = new TraceLog())
            {
                Click(form, "btnRasDial");
                // Once the entry exists, the long APN is refused when it is modified, yet the dial
                // still goes ahead with the APN already stored in the entry.
                Assert.Contains("modifyAPN : APN too long", Log(form));
                Assert.Contains(trace.Lines, line => line.StartsWith("RasDial HSDPA-MDM *99# +CGDCONT=1,\"IP\",\"www.apn.example\" "));
            }
            Assert.True(Ui.WaitFor(() => form.isConnected));
            form.Close();
        }

        [Fact]
        public void RssiIsRead()
        {
            Form1 form = PoweredUp("modem");
            Click(form, "btnGetRssi");
            Assert.Equal("RSSI : -65", Log(form)[Log(form).Count - 1]);
            form.Close();
        }

        [Fact]
        public void NetworkStatusIsRegisteredOnlyOnceTheSimIsReady()
        {
            Form1 form = PoweredUp("modem-locked");
            Click(form, "btnGetNetStatus");
            // The locked SIM leaves the modem unregistered until the correct PIN ("1234") is
            // given, after which it reports roaming.
            Assert.Equal(MODEM_NETWORK_REGISTRATION_STATUS.REGIST_NONE.ToString(), Log(form)[Log(form).Count - 1]);
            Auth(form, "1234");
            Click(form, "btnGetNetStatus");
            Assert.Equal(MODEM_NETWORK_REGISTRATION_STATUS.REGIST_ROAMING.ToString(), Log(form)[Log(form).Count - 1]);
            form.Close();
        }

        [Fact]
        public void SimCardStatusIsShown()
        {
            Form1 form = PoweredUp("modem-locked");
            Click(form, "btnCardStatus");
            Assert.Equal(MODEM_SIM_PIN_AUTH_STATUS.PIN_STATUS_PINREQUIRED.ToString(), Log(form)[Log(form).Count - 1]);
            form.Close();
        }

        [Fact]
        public void RightPinMakesTheSimReady()
        {
            Form1 form = PoweredUp("modem-locked");
            Assert.Equal(new[] { "PIN", "Ready" }, Auth(form, "1234"));
            // After unlocking, a second Auth logs only "Ready": the codes typed no longer matter.
            Assert.Equal(new[] { "Ready" }, Auth(form, ""));
            form.Close();
        }

        [Fact]
        public void WrongPinLeadsToThePukWhichSetsANewPin()
        {
            Form1 form = PoweredUp("modem-locked");
            // One wrong PIN moves the SIM to PUK. Then "1234" is rejected as input, and "87654321"
            // as a wrong PUK. "12345678" with new PIN "1111" makes the SIM ready.
            Assert.Equal(new[] { "PIN", "Incorrect password", "SimEnterPin failed" }, Auth(form, "4321"));
            Assert.Equal(new[] { "PUK", "Incorrect input value", "SimEnterPuk failed" }, Auth(form, "1234", "1111"));
            Assert.Equal(new[] { "PUK", "Incorrect password", "SimEnterPuk failed" }, Auth(form, "87654321", "1111"));
            Assert.Equal(new[] { "PUK", "Ready" }, Auth(form, "12345678", "1111"));
            form.Close();
        }

        [Fact]
        public void SleepHangsUpAndPowersOff()
        {
            Form1 form = PoweredUp("modem");
            Dial(form);
            using (TraceLog trace = new TraceLog())
            {
                // Calling the notify callback with true must hang up first and then cut power,
                // with no other traced calls in between.
                form.notifyCallbackProc(true);
                Assert.Equal(new[] { "RasHangUp", "PowerEnable False" }, trace.Lines);
            }
            Assert.False(form.isConnected);
            Assert.Equal(MODEM_POWER_STATUS.POWER_OFF, form.modem.GetPowerStatus());
            form.Close();
        }

        [Fact]
        public void CloseHangsUpAndPowersOff()
        {
            Form1 form = PoweredUp("modem");
            Dial(form);
            using (TraceLog trace = new TraceLog())
            {
                // Closing runs the same shutdown as sleep, and afterwards the modem field is
                // cleared.
                form.Close();
                Assert.Equal(new[] { "RasHangUp", "PowerEnable False" }, trace.Lines);
            }
            Assert.Null(form.modem);
        }
    }
}
