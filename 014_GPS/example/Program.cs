using System;
using System.Collections.Generic;
using System.IO;

namespace GPS
{
    /// <summary>
    /// Example: builds the poll message, parses the receiver's CFG-NAV5 reply from the file named
    /// on the command line (hex bytes, '#' comment lines), sets the Pedestrian platform model,
    /// switches GPS power on and tells whether the Fn key is held.
    /// </summary>
    static class Program
    {
        static int Main(string[] args)
        {
            byte[] buff = new byte[64];
            int len = 0;

            NavigationEngineSettings.PollConfiguration(ref buff, ref len);
            Console.WriteLine("Poll: " + BitConverter.ToString(buff, 0, len));

            List<byte> reply = new List<byte>();
            foreach (string line in File.ReadAllLines(args[0]))
                if (!line.TrimStart().StartsWith("#"))
                    foreach (string hex in line.Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries))
                        reply.Add(Convert.ToByte(hex, 16));
            if (!NavigationEngineSettings.Parse(reply.ToArray(), reply.Count))
            {
                Console.WriteLine("Reply refused");
                return 1;
            }
            Console.WriteLine("Platform model: " + NavigationEngineSettings.getPlatformModel());

            NavigationEngineSettings.setPlatformModel(NavigationEngineSettings.PlatformModel.Pedestrian, ref buff, ref len);
            Console.WriteLine("Set Pedestrian: " + BitConverter.ToString(buff, 0, len));

            Console.WriteLine("GPS power on: " + _Native.Utils.setGpsPower(true));
            Console.WriteLine("Fn key down: " + _Native.Utils.isFnKeyDown);
            return 0;
        }
    }
}
