/*
 * Checks the GPS settings code that builds and reads CFG-NAV5 messages, and the native helper that
 * reports the Fn key. Reply builds a reply frame with a chosen model, length field and payload
 * size. The tests feed it to Parse, which keeps the platform model in static state that
 * getPlatformModel reads back. setPlatformModel is checked by parsing its own output, so building
 * and parsing must agree on layout and checksum.
 */
extern alias p014;

using System.IO;
using Xunit;
using Settings = p014::GPS.NavigationEngineSettings;
using Utils = p014::_Native.Utils;

namespace DemoTests
{
    public class GpsTests
    {
        /// <summary>A CFG-NAV5 message: header with the given length field, payload with the
        /// platform model at offset 2, checksum.</summary>
        static byte[] Reply(byte model, int lengthField, int payloadLength)
        {
            // Six header bytes, the payload and two checksum bytes: a 36-byte payload makes a
            // 44-byte message.
            byte[] m = new byte[payloadLength + 8];
            m[0] = 0xB5; m[1] = 0x62; m[2] = 0x06; m[3] = 0x24;
            // The length field is written little-endian and may differ from the real payload size,
            // which the length test relies on.
            m[4] = (byte)lengthField; m[5] = (byte)(lengthField >> 8);
            // The payload starts at byte 6, so its offset 2 is byte 8.
            m[8] = model;
            byte a = 0, b = 0;
            // Two running byte sums over class, ID, length and payload, wrapping at 256. For the
            // poll bytes 06 24 00 00 they end at a = 0x2A and b = 0x84, the last two bytes of the
            // expected poll.
            for (int i = 2; i < m.Length - 2; i++) { a += m[i]; b += a; }
            m[m.Length - 2] = a; m[m.Length - 1] = b;
            return m;
        }

        [Fact]
        public void PollIsTheEightByteCfgNav5Poll()
        {
            byte[] buff = new byte[8];
            int len = 0;
            Assert.True(Settings.PollConfiguration(ref buff, ref len));
            Assert.Equal(new byte[] { 0xB5, 0x62, 0x06, 0x24, 0x00, 0x00, 0x2A, 0x84 }, buff);
            Assert.Equal(8, len);
            byte[] small = new byte[7];
            // A 7-byte buffer cannot hold the 8-byte poll, so the call fails.
            Assert.False(Settings.PollConfiguration(ref small, ref len));
        }

        [Fact]
        public void ParseKeepsAGoodReplyAndRefusesABadChecksumOrLength()
        {
            Assert.True(Settings.Parse(Reply(4, 36, 36), 44));
            Assert.Equal(Settings.PlatformModel.Automotive, Settings.getPlatformModel());

            byte[] bad = Reply(5, 36, 36);
            // Flipping one bit of the final checksum byte makes Parse refuse the message.
            bad[43] ^= 1;
            Assert.False(Settings.Parse(bad, 44));
            // A length field of 256 with a 32-byte payload is refused too, and neither refused
            // message changes the stored model, which stays Automotive.
            Assert.False(Settings.Parse(Reply(5, 256, 32), 40));
            Assert.Equal(Settings.PlatformModel.Automotive, Settings.getPlatformModel());
        }

        [Fact]
        public void SetPlatformModelBuildsAMessageThatParsesBack()
        {
            Assert.True(Settings.Parse(Reply(0, 36, 36), 44));
            byte[] buff = new byte[64];
            int len = 0;
            // The built message is 44 bytes, the same length as the parsed reply, and parsing it
            // back stores Sea.
            Assert.True(Settings.setPlatformModel(Settings.PlatformModel.Sea, ref buff, ref len));
            Assert.Equal(44, len);
            Assert.True(Settings.Parse(buff, len));
            Assert.Equal(Settings.PlatformModel.Sea, Settings.getPlatformModel());
        }

        [Fact]
        public void FnKeyIsHeldAsTheUnitSays()
        {
            string folder = Ui.UseData("fn-key");
            Assert.True(Utils.isFnKeyDown);
            // Rewriting settings.txt in the data folder flips the answer, so the property reads
            // the setting anew each time it is asked.
            File.WriteAllText(Path.Combine(folder, "settings.txt"), "FnKey=0\n");
            Assert.False(Utils.isFnKeyDown);
        }
    }
}
