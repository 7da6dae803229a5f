// Stand-in support: where the stand-ins find what the device would sense. Linked into every
// managed stand-in library (see Directory.Build.targets).
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

namespace DeviceStandIn
{
    internal static class DeviceData
    {
        /// <summary>The folder DEVICE_DATA names, else device-data beside the program.</summary>
        public static string Folder
        {
            get
            {
                string dir = Environment.GetEnvironmentVariable("DEVICE_DATA");
                if (string.IsNullOrEmpty(dir))
                    dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "device-data");
                return dir;
            }
        }

        public static string PathOf(string name)
        {
            return Path.Combine(Folder, name);
        }

        /// <summary>The lines of a sample file, less blank lines and '#' comment lines.</summary>
        public static List<string> Lines(string name)
        {
            List<string> lines = new List<string>();
            string path = PathOf(name);
            if (!File.Exists(path)) return lines;
            foreach (string raw in File.ReadAllLines(path))
            {
                string line = raw.Trim();
                if (line.Length == 0 || line.StartsWith("#")) continue;
                lines.Add(line);
            }
            return lines;
        }

        /// <summary>Runs work on the context a part registered on (its UI thread), else on the
        /// thread pool.</summary>
        public static void Post(SynchronizationContext context, SendOrPostCallback work)
        {
            if (context != null)
                context.Post(work, null);
            else
                ThreadPool.QueueUserWorkItem(delegate { work(null); });
        }

        /// <summary>Writes value into a caller's buffer string in place, NUL-terminated.</summary>
        public static void Fill(ref string buffer, string value)
        {
            int size = buffer == null ? 0 : buffer.Length;
            string text = value + "\0";
            buffer = text.Length < size ? text + new string('\0', size - text.Length) : text;
        }
    }
}
