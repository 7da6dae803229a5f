using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using Xunit;

namespace DemoTests
{
    public class BCodeGenTests
    {
        /// <summary>Runs BCodeGen's Main in a fresh folder; the image it wrote to \Temp\BCD.bmp, or null.</summary>
        static Bitmap Run(params string[] args)
        {
            string dir = Path.Combine(Path.GetTempPath(), "bcodegen-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            string cwd = Environment.CurrentDirectory;
            Environment.CurrentDirectory = dir;
            try
            {
                Assembly.Load("BCodeGen").EntryPoint.Invoke(null, new object[] { args });
                // Under Mono the file is named \Temp\BCD.bmp in the current folder, which
                // MONO_IOMAP hides from File; the folder holds nothing else.
                string[] files = Directory.GetFiles(dir);
                if (files.Length == 0) return null;
                using (Bitmap image = new Bitmap(files[0])) return new Bitmap(image);
            }
            finally { Environment.CurrentDirectory = cwd; }
        }

        /// <summary>Bars alone draw every row alike; a label under them makes the bottom row differ.</summary>
        static bool Labelled(Bitmap image)
        {
            for (int x = 0; x < image.Width; x++)
                if (image.GetPixel(x, image.Height / 2) != image.GetPixel(x, image.Height - 1))
                    return true;
            return false;
        }

        [Fact]
        public void OneDBarcodeDrawsItsLabelOnlyWhenAsked()
        {
            Assert.True(Labelled(Run("4", "HELLO", "1")));
            Assert.False(Labelled(Run("4", "HELLO", "0")));
        }

        [Fact]
        public void ZXingBarcodeDrawsItsLabelOnlyWhenAskedAtTheGivenSize()
        {
            Bitmap labelled = Run("64", "1234567", "1", "60", "200");
            Assert.True(Labelled(labelled));
            Assert.Equal(new Size(200, 60), labelled.Size);
            Assert.False(Labelled(Run("64", "1234567", "0", "60", "200")));
            Assert.False(Labelled(Run("64", "1234567", "0")));
        }

        [Fact]
        public void ZXingBarcodeTakesTheDefaultSize()
        {
            Assert.Equal(new Size(100, 100), Run("2048", "HELLO", "1").Size);
        }

        [Fact]
        public void ShortOrMalformedCommandLinesWriteNoFile()
        {
            Assert.Null(Run("4", "HELLO"));
            Assert.Null(Run("4", "HELLO", "2"));
            Assert.Null(Run("2048", "HELLO", "1", "120"));
        }
    }
}
