// Stand-in for 002's barcode library BarcodeGenerator, written from its caller (002_BCodeGen):
// the bars are drawn by ZXing.Net's 1D writers, and the label text goes under them when
// IncludeLabel is set.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using ZXing;
using ZXing.Common;
using ZXing.Rendering;

namespace BarcodeGenerator
{
    /// <summary>The 1D codes; AUTO draws Code 128, which takes any text.</summary>
    public enum TYPE
    {
        AUTO = 0, CODABAR, CODE39, CODE93, CODE128, EAN8, EAN13, ITF, UPCA, UPCE, MSI, PLESSEY
    }

    public enum LabelPositions { BOTTOMCENTER }

    public enum SaveTypes { BMP }

    public class Barcode
    {
        static readonly BarcodeFormat[] Formats =
        {
            BarcodeFormat.CODE_128, BarcodeFormat.CODABAR, BarcodeFormat.CODE_39, BarcodeFormat.CODE_93,
            BarcodeFormat.CODE_128, BarcodeFormat.EAN_8, BarcodeFormat.EAN_13, BarcodeFormat.ITF,
            BarcodeFormat.UPC_A, BarcodeFormat.UPC_E, BarcodeFormat.MSI, BarcodeFormat.PLESSEY
        };

        Image image;

        public LabelPositions LabelPosition { get; set; }
        public Font LabelFont { get; set; } = new Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular);
        public bool IncludeLabel { get; set; }

        /// <summary>Draws data as a 300 x 150 barcode of the given type; throws for a type that is
        /// not a 1D code or for data the code cannot hold.</summary>
        public Image Encode(TYPE type, string data)
        {
            if (type < TYPE.AUTO || (int)type >= Formats.Length)
                throw new ArgumentException("Unsupported barcode type: " + (int)type);
            BarcodeWriter writer = new BarcodeWriter();
            writer.Format = Formats[(int)type];
            writer.Options = new EncodingOptions { Width = 300, Height = 150, PureBarcode = !IncludeLabel };
            writer.Renderer = new BitmapRenderer { TextFont = LabelFont };
            image = writer.Write(data);
            return image;
        }

        public void SaveImage(string fileName, SaveTypes saveType)
        {
            image.Save(fileName, ImageFormat.Bmp);
        }
    }
}
