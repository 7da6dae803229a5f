/*
 * Checks that the form's notify buttons put power sleep and wake events from the "sleep-wakeup"
 * data into its log list, and that disabling or closing stops them. Open builds the form without
 * answering boxes and shows it.
 */
extern alias p021;

using System.Collections.Generic;
using System.Windows.Forms;
using Xunit;
using Form1 = p021::SystemService_ReceiveSleepWakeupNotification.Form1;

namespace DemoTests
{
    public class ReceiveSleepWakeupNotificationTests
    {
        static Form1 Open()
        {
            Ui.UseData("sleep-wakeup");
            Form1 form = new Form1();
            form.Show();
            return form;
        }

        static List<string> Log(Form1 form)
        {
            List<string> lines = new List<string>();
            foreach (object item in Ui.Field<ListBox>(form, "lbxLog").Items) lines.Add((string)item);
            return lines;
        }

        [Fact]
        public void EnableNotifyLogsTheSleepAndWakeOfAPowerButtonPress()
        {
            Form1 form = Open();
            Ui.Field<Button>(form, "btnEnable").PerformClick();
            // After the enable result, the log gets a suspend block and a wake block, each framed
            // by +++ and --- lines around 1, 2 and 3; the wait allows fifteen seconds.
            Assert.True(Ui.WaitFor(() => Log(form).Count == 11, 15000));
            Assert.Equal(new[] { "Enable Notify : SYSSVC_RESULT_SUCCESS",
                "+++ enter suspend mode", "1", "2", "3", "--- enter suspend mode",
                "+++ wake up from suspend mode", "1", "2", "3", "--- wake up from suspend mode" }, Log(form));
            form.Close();
        }

        [Fact]
        public void DisableNotifyStopsTheNotifications()
        {
            Form1 form = Open();
            Ui.Field<Button>(form, "btnEnable").PerformClick();
            Ui.Field<Button>(form, "btnDisable").PerformClick();
            // The condition is never true, so this only pumps the UI for half a second, time in
            // which a late notification would reach the log.
            Ui.WaitFor(() => false, 500);
            Assert.Equal(new[] { "Enable Notify : SYSSVC_RESULT_SUCCESS", "Disable Notify : SYSSVC_RESULT_SUCCESS" }, Log(form));
            form.Close();
        }

        [Fact]
        public void ClosingStopsTheNotifications()
        {
            Form1 form = Open();
            Ui.Field<Button>(form, "btnEnable").PerformClick();
            form.Close();
            Ui.WaitFor(() => false, 500);
            Assert.Equal(new[] { "Enable Notify : SYSSVC_RESULT_SUCCESS" }, Log(form));
            // Closing also drops the system service reference.
            Assert.Null(form.sysService);
        }
    }
}
