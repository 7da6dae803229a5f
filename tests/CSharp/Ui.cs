using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DemoTests
{
    /// <summary>
    /// Drives the parts' forms as a person would: points the stand-ins at a test data folder,
    /// pumps the UI thread until a condition holds, and answers the modal boxes a job opens.
    /// </summary>
    public static class Ui
    {
        /// <summary>Points the stand-ins at tests/data/name, copied first to a fresh folder so
        /// that files a test writes are its own.</summary>
        public static string UseData(string name)
        {
            string source = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name);
            string dir = Path.Combine(Path.GetTempPath(), "device-data-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            foreach (string file in Directory.GetFiles(source))
                File.Copy(file, Path.Combine(dir, Path.GetFileName(file)));
            Environment.SetEnvironmentVariable("DEVICE_DATA", dir);
            return dir;
        }

        /// <summary>Points the stand-ins at tests/data/name, builds the form as Main does (answering
        /// the boxes its constructor opens) and shows it.</summary>
        public static T Open<T>(string data) where T : Form, new()
        {
            UseData(data);
            T form = null;
            Answering(() => form = new T());
            form.Show();
            return form;
        }

                /// <summary>Pumps the UI thread until the condition holds; false after the timeout.</summary>
        public static bool WaitFor(Func<bool> condition, int timeoutMs = 5000)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (!condition())
            {
                if (watch.ElapsedMilliseconds > timeoutMs) return false;
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
            return true;
        }

        /// <summary>Runs the action (which opens modal boxes) and answers each box that opens
        /// with answer(form, text); returns the texts of the boxes in order.</summary>
        public static List<string> Answering(Action action, Func<Form, string, DialogResult> answer = null)
        {
            List<string> texts = new List<string>();
            HashSet<Form> seen = new HashSet<Form>();
            foreach (Form f in Application.OpenForms) seen.Add(f);
            Timer timer = new Timer();
            timer.Interval = 50;
            timer.Tick += delegate
            {
                foreach (Form f in new List<Form>(ToList(Application.OpenForms)))
                {
                    if (seen.Contains(f) || !f.Visible || !f.Modal) continue;
                    seen.Add(f);
                    string text = BoxText(f);
                    texts.Add(text);
                    DialogResult result = answer == null ? DialogResult.OK : answer(f, text);
                    if (result != DialogResult.None) f.DialogResult = result;
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); timer.Dispose(); }
            return texts;
        }

        /// <summary>The message of a message box, else the form's caption.</summary>
        public static string BoxText(Form f)
        {
            FieldInfo field = f.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            return field != null ? (string)field.GetValue(f) : f.Text;
        }

        static List<Form> ToList(FormCollection forms)
        {
            List<Form> list = new List<Form>();
            foreach (Form f in forms) list.Add(f);
            return list;
        }

        /// <summary>Reads a private or public field of a part's form.</summary>
        public static T Field<T>(object owner, string name)
        {
            FieldInfo field = owner.GetType().GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            return (T)field.GetValue(owner);
        }

        /// <summary>Calls a private or public method of a part's form.</summary>
        public static object Call(object owner, string name, params object[] args)
        {
            MethodInfo method = owner.GetType().GetMethod(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            return method.Invoke(owner, args);
        }
    }

    /// <summary>Collects what the stand-ins trace (vibrator, lights, ...) during a test.</summary>
    public class TraceLog : TraceListener
    {
        public readonly List<string> Lines = new List<string>();
        public TraceLog() { Trace.Listeners.Add(this); }
        public override void Write(string message) { Lines.Add(message); }
        public override void WriteLine(string message) { Lines.Add(message); }
        protected override void Dispose(bool disposing) { Trace.Listeners.Remove(this); base.Dispose(disposing); }
    }
}
