// Stand-in for the device's camera API (NCamApi): CamApi and the types 019's structs sit beside,
// written from its callers in this repository. What the sensor sees is frame.ppm, and its
// resolution and setting ranges are camera.txt, in the device data folder. The preview paints the
// frame, as the settings change it, into the window the CamApi was built on; Capture writes it as
// a JPEG of the chosen resolution and quality, then reports completion on the caller's UI thread.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using DeviceStandIn;

namespace NCamApi
{
    /// <summary>
    /// Open loads the sensor frame and the ranges in camera.txt, starts each setting at its
    /// default, and hooks the Paint event of the control found for the handle given at
    /// construction; with no frame it reports no sensor. Each Set method copies one field of the
    /// caller's struct into the shared setup and, while previewing, invalidates the window so
    /// window_Paint draws again. Preview and Capture both go through Picture, which runs every
    /// frame pixel through Adjust (white-balance gain, then saturation, contrast and brightness
    /// relative to the defaults, then the effect), applies the flip or mirror, and scales to the
    /// target size with nearest-neighbour sampling. Capture renders from the setup passed to it
    /// rather than the stored one, maps an IOException to CAM_ERROR_SAVE, and its completion
    /// callback runs only if the camera is still open when the posted call arrives.
    /// </summary>
    public enum CAM_RESULT
    {
        CAM_SUCCESS = 0,
        CAM_ERROR_NOT_OPENED = 1,
        CAM_ERROR_NO_SENSOR = 2,
        CAM_ERROR_SAVE = 3,
    }

    public enum CAM_RESOL
    {
        CAM_RESOL_QQVGA, CAM_RESOL_QVGA, CAM_RESOL_CIF, CAM_RESOL_VGA, CAM_RESOL_SVGA,
        CAM_RESOL_XGA, CAM_RESOL_SXGA, CAM_RESOL_UXGA, CAM_RESOL_QXGA,
    }

    public enum CAM_COL_SP { CAM_COL_SP_RGB565 }
    public enum CAM_BPP { CAM_BPP_16 = 16 }
    public enum IMG_ENCODE_FORMAT { IMG_FMT_JPEG }
    public enum WHITE_BAL { WB_AUTO, WB_CLOUDY, WB_FLUORESCENT, WB_INCANDESCENT, WB_SUNNY }
    public enum FLIP_MIRROR { NONE, MIR_VERTICAL, MIR_HORIZONTAL, MIR_FLIP }
    public enum EFFECT { NONE, BLUE, GREEN, MONO, NEGATIVE, RED, SEPIA, VIOLET }

    /// <summary>Contrast and saturation levels are plain numbers in SENSOR_CAPA's ranges.</summary>
    public enum CONT_OPTIONS { }
    public enum SAT_OPTIONS { }

    public struct SENSOR_SETUP_INFO
    {
        public CAM_RESOL Resol;
        public CAM_COL_SP ColorSpace;
        public CAM_BPP bpp;
        public WHITE_BAL WhiteBalance;
        public FLIP_MIRROR FlipMirror;
        public EFFECT Effect;
        public CONT_OPTIONS Contrast;
        public SAT_OPTIONS Saturation;
        public int Brightness;
        public bool bAutoFocus;
    }

    public struct stCONTRAST
    {
        public int ContrastDefault;
        public int ContrastMin;
        public int ContrastMax;
    }

    public struct stBRIGHTNESS
    {
        public int BrightDefault;
        public int BrightMin;
        public int BrightMax;
    }

    public struct SENSOR_CAPA
    {
        public stCONTRAST Contrast;
        public stSATURATION Saturation;
        public stBRIGHTNESS Brightness;
    }

    public struct CAPTURE_SETUP_INFO
    {
        public SENSOR_SETUP_INFO SensorSetup;
        public IMG_ENCODE_FORMAT imgFormat;
        public int nJpegQuality;
        public string sSavePath;
    }

    public class CamApi
    {
        public enum CAMERAMSG { CAMERAMSG_CAPTURE_COMPLETED }

        public delegate void CAMERACALLBACK(CAMERAMSG msg);

        // Picture sizes in CAM_RESOL order.
        static readonly Size[] sizes = {
            new Size(160, 120), new Size(320, 240), new Size(352, 288), new Size(640, 480), new Size(800, 600),
            new Size(1024, 768), new Size(1280, 1024), new Size(1600, 1200), new Size(2048, 1536) };

        // Colour gains in WHITE_BAL order, and the tints of the grey effects in EFFECT order.
        static readonly float[][] gains = {
            new float[] { 1f, 1f, 1f }, new float[] { 1.1f, 1f, 0.9f }, new float[] { 1.05f, 0.9f, 1.05f },
            new float[] { 0.8f, 1f, 1.25f }, new float[] { 1.05f, 1f, 0.95f } };
        static readonly float[][] tints = {
            null, new float[] { 0.5f, 0.5f, 1f }, new float[] { 0.5f, 1f, 0.5f }, new float[] { 1f, 1f, 1f },
            null, new float[] { 1f, 0.5f, 0.5f }, new float[] { 1.1f, 0.85f, 0.6f }, new float[] { 0.8f, 0.5f, 1f } };

        readonly IntPtr hwnd;
        Control window = null;
        bool opened = false;
        bool previewing = false;
        Bitmap frame = null;
        SENSOR_SETUP_INFO setup;
        SENSOR_CAPA capa;
        CAMERACALLBACK callback = null;
        SynchronizationContext context = null;

        public CamApi(IntPtr hwnd)
        {
            this.hwnd = hwnd;
        }

        public CAM_RESULT SetCallBack(CAMERACALLBACK proc)
        {
            callback = proc;
            context = SynchronizationContext.Current;
            return CAM_RESULT.CAM_SUCCESS;
        }

        /// <summary>camera.txt: Resol=CAM_RESOL member; Contrast, Saturation, Brightness=min,max,default.</summary>
        public CAM_RESULT Open()
        {
            if (opened) return CAM_RESULT.CAM_SUCCESS;
            frame = ReadFrame();
            if (frame == null) return CAM_RESULT.CAM_ERROR_NO_SENSOR;
            foreach (string line in DeviceData.Lines("camera.txt"))
            {
                string[] pair = line.Split('=');
                if (pair.Length != 2) continue;
                string[] r = pair[1].Split(',');
                switch (pair[0].Trim())
                {
                    case "Resol":
                        setup.Resol = (CAM_RESOL)Enum.Parse(typeof(CAM_RESOL), pair[1].Trim());
                        break;
                    case "Contrast":
                        capa.Contrast.ContrastMin = int.Parse(r[0]);
                        capa.Contrast.ContrastMax = int.Parse(r[1]);
                        capa.Contrast.ContrastDefault = int.Parse(r[2]);
                        setup.Contrast = (CONT_OPTIONS)capa.Contrast.ContrastDefault;
                        break;
                    case "Saturation":
                        capa.Saturation.SaturationMin = int.Parse(r[0]);
                        capa.Saturation.SaturationMax = int.Parse(r[1]);
                        capa.Saturation.SaturationDefault = int.Parse(r[2]);
                        setup.Saturation = (SAT_OPTIONS)capa.Saturation.SaturationDefault;
                        break;
                    case "Brightness":
                        capa.Brightness.BrightMin = int.Parse(r[0]);
                        capa.Brightness.BrightMax = int.Parse(r[1]);
                        capa.Brightness.BrightDefault = int.Parse(r[2]);
                        setup.Brightness = capa.Brightness.BrightDefault;
                        break;
                }
            }
            window = Control.FromHandle(hwnd);
            if (window != null) window.Paint += new PaintEventHandler(window_Paint);
            opened = true;
            return CAM_RESULT.CAM_SUCCESS;
        }

        /// <summary>frame.ppm, a plain PPM (P3): width, height, maximum, then R G B per pixel.</summary>
        static Bitmap ReadFrame()
        {
            List<int> n = new List<int>();
            List<string> lines = DeviceData.Lines("frame.ppm");
            if (lines.Count == 0 || !lines[0].StartsWith("P3")) return null;
            foreach (string word in string.Join(" ", lines.ToArray()).Substring(2).Split((char[])null, StringSplitOptions.RemoveEmptyEntries))
                n.Add(int.Parse(word));
            Bitmap bmp = new Bitmap(n[0], n[1]);
            for (int i = 0; i < n[0] * n[1]; i++)
                bmp.SetPixel(i % n[0], i / n[0], Color.FromArgb(
                    n[3 + 3 * i] * 255 / n[2], n[4 + 3 * i] * 255 / n[2], n[5 + 3 * i] * 255 / n[2]));
            return bmp;
        }

        public bool IsOpen()
        {
            return opened;
        }

        public CAM_RESULT Close()
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            if (window != null) window.Paint -= new PaintEventHandler(window_Paint);
            opened = false;
            previewing = false;
            return CAM_RESULT.CAM_SUCCESS;
        }

        public CAM_RESULT GetInfo(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            info = setup;
            return CAM_RESULT.CAM_SUCCESS;
        }

        public CAM_RESULT GetSensorCapa(ref SENSOR_CAPA capabilities)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            capabilities = capa;
            return CAM_RESULT.CAM_SUCCESS;
        }

        public CAM_RESULT StartPreview()
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            previewing = true;
            return Changed();
        }

        /// <summary>Stops painting; the caller repaints its window to clear the last frame.</summary>
        public CAM_RESULT StopPreview()
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            previewing = false;
            return CAM_RESULT.CAM_SUCCESS;
        }

        void window_Paint(object sender, PaintEventArgs e)
        {
            if (!previewing) return;
            using (Bitmap picture = Picture(window.ClientSize, setup))
                e.Graphics.DrawImage(picture, 0, 0);
        }

        CAM_RESULT Changed()
        {
            if (previewing && window != null) window.Invalidate();
            return CAM_RESULT.CAM_SUCCESS;
        }

        /// <summary>Takes the shot (the preview pauses for it) and writes it to sSavePath.</summary>
        public CAM_RESULT Capture(ref CAPTURE_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            previewing = false;
            EncoderParameters quality = new EncoderParameters(1);
            quality.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, (long)info.nJpegQuality);
            ImageCodecInfo jpeg = Array.Find(ImageCodecInfo.GetImageEncoders(), c => c.FormatID == ImageFormat.Jpeg.Guid);
            try
            {
                using (Bitmap picture = Picture(sizes[(int)info.SensorSetup.Resol], info.SensorSetup))
                using (FileStream file = new FileStream(info.sSavePath, FileMode.Create))
                    picture.Save(file, jpeg, quality);
            }
            catch (IOException)
            {
                return CAM_RESULT.CAM_ERROR_SAVE;
            }
            DeviceData.Post(context, delegate { Raise(CAMERAMSG.CAMERAMSG_CAPTURE_COMPLETED); });
            return CAM_RESULT.CAM_SUCCESS;
        }

        void Raise(CAMERAMSG msg)
        {
            CAMERACALLBACK proc = callback;
            if (opened && proc != null) proc(msg);
        }

        /// <summary>The frame as the settings change it, at the given size.</summary>
        Bitmap Picture(Size size, SENSOR_SETUP_INFO s)
        {
            Bitmap picture = new Bitmap(size.Width, size.Height);
            using (Bitmap source = new Bitmap(frame.Width, frame.Height))
            {
                for (int y = 0; y < frame.Height; y++)
                    for (int x = 0; x < frame.Width; x++)
                        source.SetPixel(x, y, Adjust(frame.GetPixel(x, y), s));
                if (s.FlipMirror == FLIP_MIRROR.MIR_VERTICAL) source.RotateFlip(RotateFlipType.RotateNoneFlipY);
                if (s.FlipMirror == FLIP_MIRROR.MIR_HORIZONTAL) source.RotateFlip(RotateFlipType.RotateNoneFlipX);
                if (s.FlipMirror == FLIP_MIRROR.MIR_FLIP) source.RotateFlip(RotateFlipType.RotateNoneFlipXY);
                using (Graphics g = Graphics.FromImage(picture))
                {
                    g.InterpolationMode = InterpolationMode.NearestNeighbor;
                    g.PixelOffsetMode = PixelOffsetMode.Half;
                    g.DrawImage(source, new Rectangle(Point.Empty, size));
                }
            }
            return picture;
        }

        Color Adjust(Color c, SENSOR_SETUP_INFO s)
        {
            float[] gain = gains[(int)s.WhiteBalance];
            float[] rgb = { c.R * gain[0] / 255f, c.G * gain[1] / 255f, c.B * gain[2] / 255f };
            float saturation = 1 + ((int)s.Saturation - capa.Saturation.SaturationDefault) * 0.25f;
            float contrast = 1 + ((int)s.Contrast - capa.Contrast.ContrastDefault) * 0.25f;
            float brightness = (s.Brightness - capa.Brightness.BrightDefault) * 0.1f;
            float grey = 0.3f * rgb[0] + 0.59f * rgb[1] + 0.11f * rgb[2];
            for (int i = 0; i < 3; i++)
                rgb[i] = 0.5f + (grey + (rgb[i] - grey) * saturation - 0.5f) * contrast + brightness;
            grey = 0.3f * rgb[0] + 0.59f * rgb[1] + 0.11f * rgb[2];
            for (int i = 0; i < 3; i++)
            {
                if (s.Effect == EFFECT.NEGATIVE) rgb[i] = 1 - rgb[i];
                else if (tints[(int)s.Effect] != null) rgb[i] = grey * tints[(int)s.Effect][i];
                rgb[i] = Math.Max(0, Math.Min(255, rgb[i] * 255 + 0.5f));
            }
            return Color.FromArgb((int)rgb[0], (int)rgb[1], (int)rgb[2]);
        }

        public CAM_RESULT EnableFlash(bool enable)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            Trace.WriteLine("EnableFlash " + enable);
            return CAM_RESULT.CAM_SUCCESS;
        }

        public CAM_RESULT SetWhiteBalance(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            setup.WhiteBalance = info.WhiteBalance;
            return Changed();
        }

        public CAM_RESULT SetFlipMirror(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            setup.FlipMirror = info.FlipMirror;
            return Changed();
        }

        public CAM_RESULT SetEffect(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            setup.Effect = info.Effect;
            return Changed();
        }

        public CAM_RESULT SetContrast(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            setup.Contrast = info.Contrast;
            return Changed();
        }

        public CAM_RESULT SetSaturation(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            setup.Saturation = info.Saturation;
            return Changed();
        }

        public CAM_RESULT SetBrightness(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            setup.Brightness = info.Brightness;
            return Changed();
        }

        /// <summary>The lens focuses once for each request.</summary>
        public CAM_RESULT SetAutoFocus(ref SENSOR_SETUP_INFO info)
        {
            if (!opened) return CAM_RESULT.CAM_ERROR_NOT_OPENED;
            if (info.bAutoFocus) Trace.WriteLine("AutoFocus");
            return CAM_RESULT.CAM_SUCCESS;
        }
    }
}
