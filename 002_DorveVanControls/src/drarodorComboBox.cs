/*
 * Extends ComboBox with appearance properties; the ArrowColor and FlatMode setters store the value
 * and call Invalidate so the control repaints with it.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace DorveVan.Controls
{
    public partial class drarodorComboBox : ComboBox
    {
        /// <summary>
        /// Read-only, and hidden from both the property grid and designer code generation.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
        public System.Drawing.Color ButtonColor{
            get { return _buttonColor; }
        }
        [Category("外观")]
        [Description("设置按钮的颜色")]
        [DefaultValue(typeof(System.Drawing.Color), "DarkOrange")]
        public System.Drawing.Color ArrowColor {
            get { return _arrowColor; }
            // Without Invalidate, the new color would appear only after some other repaint.
            set { _arrowColor = value; this.Invalidate(); }
        }

        [Category("外观")]
        [Description("设置是否为常态")]
        [DefaultValue(true)]
        public bool FlatMode {
            get { return _flatMode; }
            set { _flatMode = value; this.Invalidate(); }
        }
    }
}
