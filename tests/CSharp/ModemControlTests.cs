/*
 * Exercises the modem control program end to end: the main form, its SIM code dialog, the operator
 * settings form, and the list and profile files behind them. Start prepares the files fmMain
 * reads, installs a Windows Forms synchronization context and shows the form. PowerUp, Connect and
 * StopDialling then press buttons and wait on the status lists, while Answering answers and
 * disposes every dialog raised along the way. Most tests end with Exit, which waits until the
 * device manager reports it is not busy and then confirms the exit dialog. Dials are checked
 * through the RasDial and RasHangUp lines a TraceLog records.
 */
extern alias p016;

using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Xunit;
using fmAuth = p016::modemControl.fmAuth;
using fmMain = p016::modemControl.fmMain;
using fmOperator = p016::modemControl.fmOperator;
using IniFile = p016::modemControl.IniFile;
using OperatorInfos = p016::modemControl.OperatorInfos;
using OpParams = p016::modemControl.OpParams;

namespace DemoTests
{
    public class ModemControlTests
    {
        /// <summary>
        /// The saved dialling profile; Start deletes it and writes it again only when profile text
        /// is passed, so tests without one begin with no gprs.ini.
        /// </summary>
        const string Profile = "\\Flash Disk\\Phone_UI\\gprs.ini";
        /// <summary>
        /// Holds the tests' own OperatorParameters.xml, which each Start copies into \Windows.
        /// </summary>
        static readonly string Data = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "modem-control");
        /// <summary>
        /// The copy of the operator list kept beside the test binaries; Start deletes it so that
        /// the start-up test can see the form make it again.
        /// </summary>
        static readonly string ApnList = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ApnList.xml");

        /// <summary>Starts fmMain as Main does (on the UI context Application.Run installs), with
        /// the tests' operator list in \Windows, no copy of it yet and the saved profile given
        /// (none: no gprs.ini); returns once the device manager's first look at the modem (after
        /// 100 ms) is over.</summary>
        static fmMain Start(string data, string profile = null)
        {
            // Picks the scripted device data before fmMain looks for any hardware.
            Ui.UseData(data);
            Directory.CreateDirectory("\\Windows");
            // Overwrites any earlier copy, so every test reads the same operator list.
            File.Copy(Path.Combine(Data, "OperatorParameters.xml"), "\\Windows\\OperatorParameters.xml", true);
            File.Delete(ApnList);
            Directory.CreateDirectory("\\Flash Disk\\Phone_UI");
            File.Delete(Profile);
            if (profile != null) File.WriteAllText(Profile, profile);
            // Application.Run is never called here, so the context it would install is set by hand
            // before the form is built.
            System.Threading.SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            fmMain form = new fmMain();
            form.Show();
            // The predicate never holds, so this is a plain 300 ms wait, past the device manager's
            // first look at the modem at 100 ms.
            Ui.WaitFor(() => false, 300);
            return form;
        }

        /// <summary>Ui.Answering, then disposes the dialogs it answered: the part never disposes
        /// them, and Mono's finalizer of such a dialog fails once its owner is gone.</summary>
        static List<string> Answering(Action action, Func<Form, string, DialogResult> answer = null)
        {
            // Gathers every form the callback sees, including those answered with the caller's own
            // result.
            List<Form> dialogs = new List<Form>();
            List<string> texts = Ui.Answering(action, (f, text) =>
            {
                dialogs.Add(f);
                // With no answer given, every dialog is accepted with OK.
                return answer == null ? DialogResult.OK : answer(f, text);
            });
            // The dialogs are disposed only after the whole action has finished.
            foreach (Form f in dialogs) f.Dispose();
            return texts;
        }

        static void Click(Form form, string button) { Ui.Field<Button>(form, button).PerformClick(); }

        static string Text(Form form, string box) { return Ui.Field<Control>(form, box).Text; }

        static List<string> Lines(fmMain form, string list)
        {
            List<string> lines = new List<string>();
            // Items are compared by their ToString text.
            foreach (object item in Ui.Field<ListBox>(form, list).Items) lines.Add(item.ToString());
            return lines;
        }

        /// <summary>
        /// Read as object so the tests need not name the device manager's type; null means fmMain
        /// never created one or has released it.
        /// </summary>
        static object Manager(fmMain form) { return Ui.Field<object>(form, "devManager"); }

        /// <summary>
        /// Finds a public property by name through reflection; a misspelt name gives null from
        /// GetProperty and so a NullReferenceException here.
        /// </summary>
        static T Get<T>(object owner, string property) { return (T)owner.GetType().GetProperty(property).GetValue(owner, null); }

        /// <summary>The tray icon as the framework shows it.</summary>
        static NotifyIcon Tray(fmMain form) { return Ui.Field<NotifyIcon>(Ui.Field<object>(form, "notifyIcon"), "trayIcon"); }

        /// <summary>Whether the tray shows the named icon of the part's resources.</summary>
        static bool TrayShows(fmMain form, string icon)
        {
            // The resource class and its icon properties are non-public, so both are reached
            // through reflection.
            Type resources = typeof(fmMain).Assembly.GetType("modemControl.Properties.Resources");
            System.Drawing.Icon shown = (System.Drawing.Icon)resources.GetProperty(icon, System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.NonPublic).GetValue(null, null);
            // Icons are matched by handle, not by picture, and a tray with no icon yet counts as
            // not showing it.
            return Tray(form).Icon != null && Tray(form).Icon.Handle == shown.Handle;
        }

        /// <summary>Powers up, answering a PIN/PUK dialog with the codes given, until the modem
        /// status list or the PIN status shows the text.</summary>
        static List<string> PowerUp(fmMain form, string until, string code = "", string newCode = "")
        {
            return Answering(() =>
            {
                // Power-up can raise a PIN or PUK dialog, so the click happens inside Answering,
                // and the wait allows 15 seconds.
                Click(form, "btnPwrUp");
                // The expected text may appear in either the modem status list or the PIN status
                // box, so one helper serves both registration and PIN outcomes.
                Assert.True(Ui.WaitFor(() => Lines(form, "lbxModemStatus").Contains(until) || Text(form, "tbxAuthStatus") == until, 15000));
            }, (f, text) =>
            {
                // Only fmAuth gets codes; any other box, such as an error message, is accepted
                // with OK.
                if (!(f is fmAuth)) return DialogResult.OK;
                Ui.Field<TextBox>(f, "tbxCode").Text = code;
                // Filling both boxes lets one answer serve a PIN request as well as a PUK request
                // that also wants a new PIN, as the PUK test does with 12345678 and 4321.
                Ui.Field<TextBox>(f, "tbxNewCode").Text = newCode;
                return DialogResult.OK;
            });
        }

        static void Connect(fmMain form)
        {
            Click(form, "btnConnect");
            // Waiting for btnPwrUp as well means the form has finished the dial and enabled its
            // buttons again, not only that RAS reported the connection.
            Assert.True(Ui.WaitFor(() => Lines(form, "lbxRasStatus").Contains("RASCS_Connected") && Ui.Field<Button>(form, "btnPwrUp").Enabled));
        }

        /// <summary>Closes the form through the exit dialog (Exit), once the modem is not busy and
        /// a dial's icon animation (250 ms a frame) has seen the end of the dial.</summary>
        static void Exit(fmMain form)
        {
            // A fixed 500 ms covers two 250 ms animation frames after the dial ended.
            Ui.WaitFor(() => false, 500);
            // isBusy is polled for up to 15 seconds.
            Assert.True(Ui.WaitFor(() => !Get<bool>(Manager(form), "isBusy"), 15000));
            // Every dialog raised by Close, the exit question included, is answered with OK, which
            // exits rather than hides.
            Answering(() => form.Close(), (f, text) => DialogResult.OK);
        }

        /// <summary>
        /// A saved profile in gprs.ini form: a [Profile] section with the APN, phone number and
        /// credentials that a dial uses.
        /// </summary>
        const string Apn = "[Profile]\nApn=internet.example\nPhoneNumber=*99***1#\nUserName=user\nPassword=secret\n";

        [Fact]
        public void StartShowsTheTrayIconAndCopiesTheOperatorList()
        {
            fmMain form = Start("modem");
            Assert.True(Tray(form).Visible);
            Assert.True(TrayShows(form, "disconnect"));
            Assert.True(File.Exists(ApnList));
            // Connect stays disabled until a power-up has registered the modem; Settings is usable
            // at once.
            Assert.False(Ui.Field<Button>(form, "btnConnect").Enabled);
            Assert.True(Ui.Field<Button>(form, "btnSetting").Enabled);
            Exit(form);
        }

        [Fact]
        public void NoModemSaysSoInsteadOfFailing()
        {
            Ui.UseData("nothing");
            fmMain form = null;
            // The box is raised inside the constructor, so the form is built inside Answering and
            // assigned from the lambda.
            Assert.Equal(new[] { "Modem not found!" }, Answering(() => form = new fmMain()));
            Assert.Null(Manager(form));
            // The form was never shown, so it is disposed directly instead of going through Exit
            // and its dialog.
            form.Dispose();
        }

        [Fact]
        public void PowerUpRegistersAndPowerDownReportsIt()
        {
            fmMain form = Start("modem");
            PowerUp(form, "Registered, 2G Network");
            // The list holds exactly these three lines in this order.
            Assert.Equal(new[] { "PowerUp Initialize...", "PowerUp Succeeded", "Registered, 2G Network" }, Lines(form, "lbxModemStatus"));
            Assert.Equal("Ready", Text(form, "tbxAuthStatus"));
            Assert.True(Ui.WaitFor(() => Ui.Field<Button>(form, "btnConnect").Enabled));
            // With a 2G registration and no connection, the tray shows _2g_ico_off.
            Assert.True(Ui.WaitFor(() => TrayShows(form, "_2g_ico_off")));
            Click(form, "btnPwrDown");
            Assert.True(Ui.WaitFor(() => Lines(form, "lbxModemStatus").Contains("PowerDown Succeeded")));
            Assert.True(Ui.Field<Button>(form, "btnPwrUp").Enabled);
            Exit(form);
        }

        [Fact]
        public void ConnectListsTheRasStatesAndDisconnectHangsUp()
        {
            fmMain form = Start("modem", Apn);
            PowerUp(form, "Registered, 2G Network");
            using (TraceLog trace = new TraceLog())
            {
                Connect(form);
                // The traced RasDial line starts with the entry name and ends with the context
                // command built from the profile's APN, followed by user name and password joined
                // by a slash.
                Assert.Contains(trace.Lines, line => line.StartsWith("RasDial HSDPA-MDM") && line.EndsWith(" +CGDCONT=1,\"IP\",\"internet.example\" user/secret"));
            }
            // RASCS_OpenPort is listed first, so the list records the dial from its first state.
            Assert.Equal("RASCS_OpenPort", Lines(form, "lbxRasStatus")[0]);
            Assert.True(Ui.WaitFor(() => TrayShows(form, "_2g_ico_on")));
            Click(form, "btnDisconnect");
            Assert.True(Ui.WaitFor(() => Lines(form, "lbxRasStatus").Contains("RASCS_Disconnected")));
            Assert.False(Get<bool>(Manager(form), "Connected"));
            // After the hang-up the tray goes back from _2g_ico_on to _2g_ico_off.
            Assert.True(Ui.WaitFor(() => TrayShows(form, "_2g_ico_off")));
            Exit(form);
        }

        /// <summary>Dials until RAS reaches the state, lets stop end the dial (it checks the
        /// hang-up in the trace), then waits for the end of the dial, which never connects.</summary>
        static fmMain StopDialling(string state, Action<fmMain, TraceLog> stop)
        {
            fmMain form = Start("modem", Apn);
            PowerUp(form, "Registered, 2G Network");
            using (TraceLog trace = new TraceLog())
            {
                Click(form, "btnConnect");
                // The dial is stopped at a chosen point by waiting until that state is listed.
                Assert.True(Ui.WaitFor(() => Lines(form, "lbxRasStatus").Contains(state)));
                stop(form, trace);
            }
            Assert.True(Ui.WaitFor(() => Lines(form, "lbxRasStatus").Contains("RASCS_Disconnected") && Ui.Field<Button>(form, "btnPwrUp").Enabled));
            // The extra 2 s gives any late RASCS_Connected time to appear before its absence is
            // checked.
            Ui.WaitFor(() => false, 2000);
            Assert.DoesNotContain("RASCS_Connected", Lines(form, "lbxRasStatus"));
            return form;
        }

        [Fact]
        public void CancelWhileDiallingHangsUp()
        {
            fmMain form = StopDialling("RASCS_PortOpened", (dialling, trace) =>
            {
                // While dialling, the Disconnect button reads Cancel and hangs up when clicked.
                Assert.Equal("Cancel", Text(dialling, "btnDisconnect"));
                Click(dialling, "btnDisconnect");
                Assert.Contains("RasHangUp", trace.Lines);
            });
            Assert.False(Get<bool>(Manager(form), "Connected"));
            // Once the dial has ended, the label reads Disconnect again.
            Assert.Equal("Disconnect", Text(form, "btnDisconnect"));
            Exit(form);
        }

        [Fact]
        public void DialErrorReportedMidwayHangsUp()
        {
            fmMain form = StopDialling("RASCS_OpenPort", (dialling, trace) =>
            {
                // RAS reports a failed authentication: the state it reached, with the error (691).
                IntPtr window = Ui.Field<Microsoft.WindowsCE.Forms.MessageWindow>(Manager(dialling), "m_MsgWnd").Hwnd;
                Message m = Message.Create(window, 0xCCCD, new IntPtr((int)_Native.RAS.RasConnState.RASCS_Authenticate), new IntPtr(691));
                // The message is posted, so the hang-up happens later and is awaited for up to 1
                // s.
                Microsoft.WindowsCE.Forms.MessageWindow.PostMessage(ref m);
                Assert.True(Ui.WaitFor(() => trace.Lines.Contains("RasHangUp"), 1000));
            });
            Exit(form);
        }

        [Fact]
        public void RedialUsesThePhoneNumberSavedInSettings()
        {
            fmMain form = Start("modem", Apn);
            PowerUp(form, "Registered, 2G Network");
            Connect(form);
            Click(form, "btnDisconnect");
            Assert.True(Ui.WaitFor(() => Lines(form, "lbxRasStatus").Contains("RASCS_Disconnected")));
            // Clearing the list makes the next Connect wait for a fresh RASCS_Connected instead of
            // the first dial's.
            Ui.Field<ListBox>(form, "lbxRasStatus").Items.Clear();
            using (TraceLog trace = new TraceLog())
            {
                Connect(form);
                // The redial's RasDial line carries the profile's phone number, *99***1#, right
                // after the entry name.
                Assert.Contains(trace.Lines, line => line.StartsWith("RasDial HSDPA-MDM *99***1# "));
            }
            Click(form, "btnDisconnect");
            Exit(form);
        }

        [Fact]
        public void AfterARestartTheFirstDialUsesThePhoneNumberSavedInSettings()
        {
            // The same phone number check as the redial test, made on the very first dial, with
            // the modem-phonebook data set.
            fmMain form = Start("modem-phonebook", Apn);
            PowerUp(form, "Registered, 2G Network");
            using (TraceLog trace = new TraceLog())
            {
                Connect(form);
                Assert.Contains(trace.Lines, line => line.StartsWith("RasDial HSDPA-MDM *99***1# "));
            }
            Click(form, "btnDisconnect");
            Exit(form);
        }

        [Fact]
        public void ConnectWithoutAProfileOpensTheSettings()
        {
            fmMain form = Start("modem");
            PowerUp(form, "Registered, 2G Network");
            // Connect without a profile opens the settings form instead of dialling; cancelling it
            // leaves the RAS status list empty.
            List<string> opened = Answering(() => Click(form, "btnConnect"), (f, text) => DialogResult.Cancel);
            Assert.Equal(new[] { "Operator Setting" }, opened);
            Assert.Empty(Lines(form, "lbxRasStatus"));
            Exit(form);
        }

        [Fact]
        public void PinEntryUnlocksTheSim()
        {
            fmMain form = Start("modem-locked");
            // The PIN 1234 is accepted at the first try, so the SIM dialog is the only box raised.
            Assert.Equal(new[] { "SIM Authentication" }, PowerUp(form, "Registered, 3G Network", "1234"));
            Assert.Equal("Ready", Text(form, "tbxAuthStatus"));
            Exit(form);
        }

        [Fact]
        public void CancellingThePinDialogOfAConnectStopsTheConnect()
        {
            fmMain form = Start("modem-huawei-locked");
            Answering(() =>
            {
                Click(form, "btnPwrUp");
                // Cancelling the PIN at power-up leaves the PIN status showing PIN; the wait also
                // needs the manager idle before Connect is pressed.
                Assert.True(Ui.WaitFor(() => Text(form, "tbxAuthStatus") == "PIN" && !Get<bool>(Manager(form), "isBusy"), 15000));
            }, (f, text) => DialogResult.Cancel);
            int asked = 0;
            List<string> boxes = Answering(() => Click(form, "btnConnect"), (f, text) =>
            {
                // The first PIN request is cancelled; a later one would get 1234, but the
                // assertion below shows that no second dialog came.
                if (++asked == 1) return DialogResult.Cancel;
                Ui.Field<TextBox>(f, "tbxCode").Text = "1234";
                return DialogResult.OK;
            });
            Assert.Equal(new[] { "SIM Authentication" }, boxes);
            // The stopped connect leaves Connect enabled for another try.
            Assert.True(Ui.Field<Button>(form, "btnConnect").Enabled);
            Exit(form);
        }

        [Fact]
        public void WrongLastPinAsksForThePukAtTheNextPowerUp()
        {
            fmMain form = Start("modem-locked");
            // A wrong PIN ends power-up with EnterPIN Failed and an Incorrect password box.
            List<string> boxes = PowerUp(form, "EnterPIN Failed", "1111");
            Assert.Contains("Incorrect password", boxes);
            Click(form, "btnPwrDown");
            Assert.True(Ui.WaitFor(() => Lines(form, "lbxModemStatus").Contains("PowerDown Succeeded")));
            // The next power-up asks for the PUK, which is answered with 12345678 and the new PIN
            // 4321.
            PowerUp(form, "Registered, 3G Network", "12345678", "4321");
            Assert.Equal("Ready", Text(form, "tbxAuthStatus"));
            Exit(form);
        }

        /// <summary>Opens Settings from fmMain and runs the steps on the settings form once it
        /// has read the profile; the steps answer the pickers themselves.</summary>
        static List<string> Settings(fmMain form, Action<fmOperator> steps)
        {
            return Answering(() => Click(form, "btnSetting"), (f, text) =>
            {
                fmOperator settings = f as fmOperator;
                // Any other dialog is accepted with OK.
                if (settings == null) return DialogResult.OK;
                // The form counts as ready once it is enabled and shows a country, after it has
                // read the profile.
                Ui.WaitFor(() => settings.Enabled && Text(settings, "tbxCountry") != "");
                steps(settings);
                // The steps close the form with its own Save or Cancel button, so the answer
                // itself returns None.
                return DialogResult.None;
            });
        }

        /// <summary>Clicks a "..." button and picks the item in the list it opens.</summary>
        static void Pick(fmOperator settings, string button, string item)
        {
            Answering(() => Click(settings, button), (f, text) =>
            {
                // The item is chosen by its text in the picker's list, then the picker is
                // accepted.
                Ui.Field<ListBox>(f, "lbxItems").SelectedItem = item;
                return DialogResult.OK;
            });
        }

        [Fact]
        public void SettingsPickCountryOperatorAndApnAndSaveTheProfile()
        {
            fmMain form = Start("modem");
            Dictionary<string, string> seen = new Dictionary<string, string>();
            Settings(form, settings =>
            {
                // With no profile yet, the form starts on South Korea and LANTELIN.
                seen["default"] = Text(settings, "tbxCountry") + "/" + Text(settings, "tbxOperator");
                Pick(settings, "btnEditCountry", "Germany");
                // Picking a country fills operator, APN and user name from its first operator,
                // Telekom.
                seen["country"] = Text(settings, "tbxOperator") + " " + Text(settings, "tbxAPN") + " " + Text(settings, "tbxUserName");
                Pick(settings, "btnEditOperator", "Vodafone");
                // Vodafone has no user name, hence the trailing space in the expected text.
                seen["operator"] = Text(settings, "tbxAPN") + " " + Text(settings, "tbxUserName");
                Pick(settings, "btnEditOperator", "Telekom");
                Pick(settings, "btnEditAPN", "m2m.telekom.example");
                // Picking the APN brings its phone number, DHCP off and a fixed IP address.
                seen["apn"] = Text(settings, "tbxPhoneNum") + " " + Ui.Field<CheckBox>(settings, "chkUseDHCP").Checked + " " + Text(settings, "tbxIPAddress");
                // With DHCP off, the IP address box can be edited.
                seen["ip"] = Ui.Field<TextBox>(settings, "tbxIPAddress").ReadOnly.ToString();
                Click(settings, "btnSave");
            });
            Assert.Equal("South Korea/LANTELIN", seen["default"]);
            Assert.Equal("Telekom internet.telekom.example telekom", seen["country"]);
            Assert.Equal("web.vodafone.example ", seen["operator"]);
            Assert.Equal("*99***1# False 127.0.0.3", seen["apn"]);
            Assert.Equal("False", seen["ip"]);
            IniFile ini = new IniFile();
            ini.Load(Profile);
            // The saved profile holds the picked names together with the codes and address that
            // came with the APN entry, and UseDHCP is written as 0.
            Assert.Equal("Germany|Telekom|m2m.telekom.example|1|262|0|127.0.0.3", string.Join("|", new[] {
                ini.GetKeyValue("Profile", "CountryName"), ini.GetKeyValue("Profile", "ISP"), ini.GetKeyValue("Profile", "Apn"),
                ini.GetKeyValue("Profile", "AreaCode"), ini.GetKeyValue("Profile", "RegionCode"), ini.GetKeyValue("Profile", "UseDHCP"),
                ini.GetKeyValue("Profile", "IPADDR") }));
            Exit(form);
        }

        [Fact]
        public void SettingsSaveNeedsTheMandatoryItemsAndCancelKeepsTheProfile()
        {
            fmMain form = Start("modem");
            List<string> boxes = null;
            Settings(form, settings =>
            {
                Pick(settings, "btnEditCountry", "Germany");
                // Clearing the APN after the pick makes Save refuse with a single box.
                Ui.Field<TextBox>(settings, "tbxAPN").Text = "";
                boxes = Answering(() => Click(settings, "btnSave"));
                Click(settings, "btnCancel");
            });
            Assert.Equal(new[] { "Country, Operator, PhoneNumber and APN are mandatory items." }, boxes);
            IniFile ini = new IniFile();
            ini.Load(Profile);
            // The profile still names South Korea, not the Germany picked before Cancel.
            Assert.Equal("South Korea", ini.GetKeyValue("Profile", "CountryName"));
            Exit(form);
        }

        [Fact]
        public void IdentificationShowsTheModem()
        {
            fmMain form = Start("modem");
            string shown = null;
            Answering(() => Click(form, "btnIdentification"), (f, text) =>
            {
                shown = Text(f, "tbxModem") + " " + Text(f, "tbxPower");
                return DialogResult.OK;
            });
            // The power box reads Off because this test never powers the modem up.
            Assert.Equal(NSysSvcApi.HW_TYPE_MODEM.MODEM_TYPE_HSDPA_QUALCOM_LTE_QSC6340 + " Off", shown);
            Exit(form);
        }

        [Fact]
        public void HideThenDoubleClickTheTrayIconShowsTheWindowAgain()
        {
            fmMain form = Start("modem");
            Click(form, "btnHide");
            Assert.False(form.Visible);
            // The double-click handler is called directly through reflection.
            Ui.Call(Ui.Field<object>(form, "notifyIcon"), "trayIcon_DoubleClick", null, EventArgs.Empty);
            Assert.True(form.Visible);
            Exit(form);
        }

        [Fact]
        public void CloseAsksToExitHideOrStay()
        {
            fmMain form = Start("modem");
            // Cancel keeps the window, Retry hides it while the form lives on, and OK disposes it
            // and releases the tray icon wrapper and the device manager.
            Assert.Equal(new[] { "ModemControl" }, Answering(() => form.Close(), (f, text) => DialogResult.Cancel));
            Assert.True(form.Visible);
            Answering(() => form.Close(), (f, text) => DialogResult.Retry);
            Assert.False(form.Visible);
            Assert.False(form.IsDisposed);
            Answering(() => form.Close(), (f, text) => DialogResult.OK);
            Assert.True(form.IsDisposed);
            Assert.Null(Ui.Field<object>(form, "notifyIcon"));
            Assert.Null(Manager(form));
        }

        [Fact]
        public void OperatorListAddsOnlyNewEntriesAndSavesThemToItsFile()
        {
            string path = Path.Combine(Ui.UseData("modem-control"), "OperatorParameters.xml");
            OperatorInfos list = new OperatorInfos(path);
            Assert.Equal(new[] { "Germany", "South Korea" }, list.getCountries());
            Assert.Equal(new[] { "Vodafone", "Telekom" }, list.getOperators("Germany"));
            OpParams listed = list.getOperatorParms("Germany", "Telekom")[0];
            // An entry already in the list is not added again, and the call returns false.
            Assert.False(list.updateOperatorParms(listed));
            OpParams added = new OpParams();
            added.Country = "France";
            added.Operator = "Orange";
            added.APN = "orange.example";
            added.MCC = 208;
            added.MNC = 1;
            added.DHCP = false;
            added.IPAddress = "127.0.0.9";
            Assert.True(list.updateOperatorParms(added));
            // The new entry reaches the file through SaveXml, and a fresh OperatorInfos reads it
            // back.
            list.SaveXml();
            OpParams read = new OperatorInfos(path).getOperatorParms("France", "Orange")[0];
            // PhoneNum was never set, yet it reads back as *99#.
            Assert.Equal("France Orange orange.example 208 1 *99# False 127.0.0.9", string.Join(" ", new object[] {
                read.Country, read.Operator, read.APN, read.MCC, read.MNC, read.PhoneNum, read.DHCP, read.IPAddress }));
            // Lookups match country and operator together: Orange exists only under France.
            Assert.Empty(new OperatorInfos(path).getOperatorParms("Germany", "Orange"));
        }

        [Fact]
        public void IniFileKeepsKeysAcrossSaveAndLoad()
        {
            string path = Path.Combine(Ui.UseData("modem-control"), "test.ini");
            IniFile ini = new IniFile();
            ini.AddSection("Profile");
            ini.SetKeyValue("Profile", "Apn", "first");
            // A second set of the same key replaces the first value.
            ini.SetKeyValue("Profile", "Apn", "second");
            // Setting a key in a section not yet added creates that section.
            ini.SetKeyValue("Other", "Key", "a=b");
            ini.Save(path);
            IniFile read = new IniFile();
            read.Load(path);
            // Section and key names are matched without regard to case.
            Assert.Equal("second", read.GetKeyValue("profile", "APN"));
            // Only the first = separates key from value, so a value may contain =.
            Assert.Equal("a=b", read.GetKeyValue("Other", "Key"));
            // Missing keys and missing sections both read as empty text.
            Assert.Equal("", read.GetKeyValue("Profile", "Missing"));
            Assert.Equal("", read.GetKeyValue("Missing", "Apn"));
            // The file has no blank lines or spaces: each section in the order it was added,
            // followed by its keys.
            Assert.Equal("[Profile]|Apn=second|[Other]|Key=a=b", string.Join("|", File.ReadAllLines(path)));
        }
    }
}
