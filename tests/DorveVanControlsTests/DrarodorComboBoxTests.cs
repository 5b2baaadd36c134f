/*
 * Tests the flat painting by showing a combo box on a real form, letting it paint, copying its
 * screen area into a bitmap and comparing single pixels with the arrow and button colours. Each
 * test checks one mode, switches a property and reads the screen again.
 */
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace DorveVan.Controls.Tests
{
    // The flat look is drawn on the window after WM_PAINT, so it is read back from the screen.
    public class DrarodorComboBoxTests
    {
        private static Form ShowOn(Control control)
        {
            Form form = new Form { StartPosition = FormStartPosition.Manual, Location = new Point(40, 40) };
            form.Controls.Add(control);
            form.Show();
            return form;
        }

        private static Bitmap FromScreen(Control control)
        {
            // About 300 ms of message pumping lets WM_PAINT run before the screen is read; without
            // it the pixels could still be unpainted.
            for (int i = 0; i < 10; i++)
            {
                Application.DoEvents();
                Thread.Sleep(30);
            }
            Bitmap bmp = new Bitmap(control.Width, control.Height);
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.CopyFromScreen(control.PointToScreen(Point.Empty), Point.Empty, control.Size);
            }
            return bmp;
        }

        private static drarodorComboBox NewCombo()
        {
            drarodorComboBox combo = new drarodorComboBox { Location = new Point(10, 10), Width = 150 };
            combo.Items.AddRange(new object[] { "One", "Two" });
            return combo;
        }

        // The centre of the arrow and a corner of the button area, at the right of the control.
        private static Point Arrow(Control c)
        {
            int width = SystemInformation.HorizontalScrollBarArrowWidth;
            // This matches the arrow centre in PaintFlat: with Width 150 and an arrow width of 17,
            // x is 150 - 1 - 17 + 8 = 140, the same as 132 + 17 / 2.
            return new Point(c.Width - 1 - width + width / 2, c.Height / 2);
        }

        private static Point ButtonCorner(Control c)
        {
            // The point is inside the button strip but above the arrow, whose top is two pixels
            // above the vertical centre.
            return new Point(c.Width - 3, 3);
        }

        private static int At(Bitmap bmp, Point p)
        {
            // ToArgb compares colour values only, so a named colour such as DarkOrange matches a
            // pixel with the same components.
            return bmp.GetPixel(p.X, p.Y).ToArgb();
        }

        [Fact]
        public void FlatMode_DrawsTheButtonAreaAndTheArrowInArrowColor()
        {
            drarodorComboBox combo = NewCombo();
            using (ShowOn(combo))
            {
                Bitmap bmp = FromScreen(combo);
                Assert.Equal(Color.DarkOrange.ToArgb(), At(bmp, Arrow(combo)));
                Assert.Equal(combo.ButtonColor.ToArgb(), At(bmp, ButtonCorner(combo)));
                combo.ArrowColor = Color.Blue;
                Assert.Equal(Color.Blue.ToArgb(), At(FromScreen(combo), Arrow(combo)));
            }
        }

        [Fact]
        public void FlatModeOff_LeavesTheStandardLook()
        {
            drarodorComboBox combo = NewCombo();
            using (ShowOn(combo))
            {
                combo.FlatMode = false;
                Bitmap bmp = FromScreen(combo);
                // With flat mode off, the standard rendering is expected to show neither colour at
                // these points.
                Assert.NotEqual(combo.ArrowColor.ToArgb(), At(bmp, Arrow(combo)));
                Assert.NotEqual(combo.ButtonColor.ToArgb(), At(bmp, ButtonCorner(combo)));
                combo.FlatMode = true;
                Assert.Equal(combo.ArrowColor.ToArgb(), At(FromScreen(combo), Arrow(combo)));
            }
        }
    }
}
