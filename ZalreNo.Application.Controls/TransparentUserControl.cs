/*
 * A UserControl with a transparent background; the style is turned on first because Control
 * rejects a transparent BackColor without it.
 */
using System.Drawing;
using System.Windows.Forms;

namespace ZalreNo.Application.Controls
{
    public class TransparentUserControl : UserControl
    {
        public TransparentUserControl()
        {
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            this.BackColor = Color.Transparent;
         }
    }
}
