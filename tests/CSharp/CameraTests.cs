/*
 * Checks the Camera demo form by sampling the colour its preview box draws and by watching the
 * files it writes and the calls it traces. Previewing opens the form on the "camera" data set and
 * presses Preview. Shown then renders the preview box into a bitmap and reads one pixel, so each
 * setting is judged by how it changes that colour from the unaltered frame colour 200,40,40.
 * Capture is checked through the JPEG that appears under \Flash Disk, and flash and focus through
 * the trace lines recorded while a TraceLog is open.
 */
extern alias p003;

using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Xunit;
using Form1 = p003::Camera.Form1;

namespace DemoTests
{
    public class CameraTests
    {
        /// <summary>
        /// The colour the preview box shows with no frame; the stop and capture tests compare
        /// against it.
        /// </summary>
        static readonly Color background = Color.FromArgb(64, 64, 128);

        static Form1 Open(string data)
        {
            return Ui.Open<Form1>(data);
        }

        /// <summary>What the preview box shows at the middle of its top-left quarter.</summary>
        static Color Shown(Form1 form)
        {
            PictureBox box = Ui.Field<PictureBox>(form, "pbxPreview");
            // Pending messages are handled first, so the box has taken in the latest frame or
            // cleared image before it is drawn.
            Application.DoEvents();
            using (Bitmap bmp = new Bitmap(box.Width, box.Height))
            {
                box.DrawToBitmap(bmp, new Rectangle(Point.Empty, box.Size));
                // The sample point sits at a quarter of the width and height, inside the top-left
                // quarter, so a flip or mirror that moves another part of the frame there changes
                // the colour.
                return bmp.GetPixel(box.Width / 4, box.Height / 4);
            }
        }

        static Form1 Previewing()
        {
            Form1 form = Open("camera");
            Ui.Field<Button>(form, "btnPreview").PerformClick();
            return form;
        }

        [Fact]
        public void NoCameraSaysSo()
        {
            Ui.UseData("nothing");
            Form1 form = null;
            Assert.Equal(new[] { "Camera is not found!" }, Ui.Answering(() => form = new Form1()));
            Assert.Null(form.cam);
            form.Close();
        }

        [Fact]
        public void PreviewShowsTheFrameAndStopClearsIt()
        {
            Form1 form = Previewing();
            // A previewing box shows the frame colour 200,40,40 at the sample point.
            Assert.Equal(Color.FromArgb(200, 40, 40).ToArgb(), Shown(form).ToArgb());
            Ui.Field<Button>(form, "btnStop").PerformClick();
            // After Stop the box falls back to its background colour.
            Assert.Equal(background.ToArgb(), Shown(form).ToArgb());
            form.Close();
            // Closing the form releases the camera.
            Assert.Null(form.cam);
        }

        [Fact]
        public void CaptureWritesAPaddedNameJpegOfTheChosenResolutionAndResumesPreview()
        {
            Form1 form = Previewing();
            Directory.CreateDirectory("\\Flash Disk");
            // Files already present are listed first, so the new shot can be told apart from
            // earlier ones.
            string[] before = Directory.GetFiles("\\Flash Disk", "*.jpg");
            Ui.Field<ComboBox>(form, "cbxResolution").SelectedIndex = 1;
            Ui.Field<Button>(form, "btnCapture").PerformClick();
            string[] after = null;
            Assert.True(Ui.WaitFor(() => (after = Directory.GetFiles("\\Flash Disk", "*.jpg")).Length > before.Length));
            // The shot is the one file in the later listing that the earlier one lacks.
            string shot = Array.Find(after, f => Array.IndexOf(before, f) < 0);
            // ParseExact with a fixed yyyyMMddHHmmss pattern needs every part zero-padded to its
            // width, and the name must hold the capture time.
            DateTime taken = DateTime.ParseExact(Path.GetFileNameWithoutExtension(shot), "yyyyMMddHHmmss", null);
            // The timestamp must lie within 10 seconds before now.
            Assert.InRange((DateTime.Now - taken).TotalSeconds, 0, 10);
            // The bytes are read into memory first, so no handle stays open on the file and the
            // File.Delete below can remove it.
            using (Image jpeg = Image.FromStream(new MemoryStream(File.ReadAllBytes(shot))))
                Assert.Equal(new Size(320, 240), jpeg.Size);
            File.Delete(shot);
            // Preview resumes after capture, so the box again shows something other than the
            // background.
            Assert.True(Ui.WaitFor(() => Shown(form).ToArgb() != background.ToArgb()));
            form.Close();
        }

        [Theory]
        [InlineData("cbxFlipMirror", 1, 40, 40, 200)]
        [InlineData("cbxFlipMirror", 2, 40, 200, 40)]
        [InlineData("cbxDigitalEffect", 4, 55, 215, 215)]
        public void FlipMirrorAndEffectChangeThePicture(string combo, int index, int r, int g, int b)
        {
            // Effect index 4 shows 55,215,215, which is each channel of 200,40,40 subtracted from
            // 255.
            Form1 form = Previewing();
            Ui.Field<ComboBox>(form, combo).SelectedIndex = index;
            Assert.Equal(Color.FromArgb(r, g, b).ToArgb(), Shown(form).ToArgb());
            form.Close();
        }

        [Theory]
        [InlineData("cbxWhiteBalance")]
        [InlineData("nudContrast")]
        [InlineData("nudSaturation")]
        [InlineData("nudBrightness")]
        public void WhiteBalanceAndLevelsChangeThePicture(string control)
        {
            Form1 form = Previewing();
            Color before = Shown(form);
            Control c = Ui.Field<Control>(form, control);
            // Combos are set to index 3 and numeric boxes to their maximum; the test only checks
            // that the sampled colour differs from the one before.
            if (c is ComboBox) ((ComboBox)c).SelectedIndex = 3;
            else ((NumericUpDown)c).Value = ((NumericUpDown)c).Maximum;
            Assert.NotEqual(before.ToArgb(), Shown(form).ToArgb());
            form.Close();
        }

        [Fact]
        public void FlashAndAutoFocusReachTheCameraAndCloseTurnsTheFlashOff()
        {
            Form1 form = Open("camera");
            using (TraceLog log = new TraceLog())
            {
                Ui.Field<ComboBox>(form, "cbxFlashLight").SelectedIndex = 1;
                Ui.Field<Button>(form, "btnAutoFocus").PerformClick();
                form.Close();
                // The close is inside the using block, so the flash being turned off at close is
                // traced after the flash on and the autofocus.
                Assert.Equal(new[] { "EnableFlash True", "AutoFocus", "EnableFlash False" }, log.Lines);
            }
        }
    }
}
