/*
 * Draws a flat look on top of the standard combo box. After the base handles each WM_PAINT, and
 * while flat mode is on, it paints a border and a right-hand button in the button colour and a
 * downward arrow in the arrow colour.
 */
using System.Drawing;
using System.Windows.Forms;

namespace DorveVan.Controls
{
    public partial class drarodorComboBox
    {
        private const int WM_PAINT = 0x000F;

        private Color _buttonColor = Color.Gainsboro;
        private Color _arrowColor = Color.DarkOrange;
        private bool _flatMode = true;

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            // The flat look is drawn over what the base has painted; FlatMode off keeps the standard look.
            if (m.Msg == WM_PAINT && _flatMode)
            {
                using (Graphics g = Graphics.FromHwnd(Handle))
                {
                    PaintFlat(g);
                }
            }
        }

        private void PaintFlat(Graphics g)
        {
            int buttonWidth = SystemInformation.HorizontalScrollBarArrowWidth;
            // The button is inset one pixel so the border stays visible: with Width 150 and an
            // arrow width of 17, the button covers x 132 to 148 and the border uses x 149.
            Rectangle button = new Rectangle(Width - buttonWidth - 1, 1, buttonWidth, Height - 2);
            using (Pen border = new Pen(_buttonColor))
            {
                g.DrawRectangle(border, 0, 0, Width - 1, Height - 1);
            }
            using (Brush fill = new SolidBrush(_buttonColor))
            {
                g.FillRectangle(fill, button);
            }
            int cx = button.X + button.Width / 2;
            int cy = button.Y + button.Height / 2;
            // The arrow's flat top sits two pixels above the centre and its point three pixels
            // below, so the centre pixel lies inside the arrow.
            Point[] arrow = { new Point(cx - 4, cy - 2), new Point(cx + 5, cy - 2), new Point(cx, cy + 3) };
            using (Brush arrowBrush = new SolidBrush(_arrowColor))
            {
                g.FillPolygon(arrowBrush, arrow);
            }
        }
    }
}
