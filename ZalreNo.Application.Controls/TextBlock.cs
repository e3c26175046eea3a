/*
 * A label-like panel that draws its Text inside DockPadding. In single-line mode the text does not
 * wrap; in multiline mode it wraps. Either way it is cut at a word boundary with an ellipsis. Each
 * change of text, font or size measures the text again at the current inner width and stores the
 * height needed as PreferredHeight, so a container can size the control to fit. The two
 * StringFormat objects are static and shared by every instance.
 */
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ZalreNo.Application.Controls
{

    public class TextBlock : Panel
    {
        private int m_preferredHeight;
        private bool m_multiLine;
        private static StringFormat s_psfSingleLine;
        private static StringFormat s_psfMultiLine;

        static TextBlock()
        {
            // Create a string format for a single line text block
            s_psfSingleLine = new StringFormat(StringFormat.GenericDefault);

            // LineLimit shows only whole lines, and NoWrap keeps the text on one line; trimming
            // then adds the ellipsis.
            s_psfSingleLine.FormatFlags = StringFormatFlags.NoWrap | StringFormatFlags.LineLimit;
            s_psfSingleLine.Trimming = StringTrimming.EllipsisWord;

            // Create a string format for a multi line text block
            s_psfMultiLine = new StringFormat(StringFormat.GenericDefault);

            s_psfMultiLine.FormatFlags = StringFormatFlags.LineLimit;
            s_psfMultiLine.Trimming = StringTrimming.EllipsisWord;
        }

        public TextBlock()
        {
            m_multiLine = false;
            // Holds a one-line height until the first text, font or size change measures the text.
            m_preferredHeight = Font.Height;

            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.UserPaint, true);
        }

        [Browsable(false)]
        public new DockPaddingEdges DockPadding
        {
            get 
            {
                // Hidden from the property grid; TextPadding exposes the same object under Layout
                // instead.
                return base.DockPadding;
            }
        }

        [Category("Appearance")]
        [Description("Determines if the control will display multiple lines of text")]
        public bool Multiline
        {
            get 
            {
                return m_multiLine;
            }
            set 
            {
                // No new measurement or repaint here; PaintBlock uses the new format at its next
                // paint, and PreferredHeight changes at the next text, font or size change.
                m_multiLine = value;
             }
        }

        [Browsable(false)]
        public int PreferredHeight
        {
            get 
            {
                return m_preferredHeight;
            }
        }

        [Browsable(true), Category("Appearance")]
        [Description("The text that will appear in this control")]
        public override string Text
        {
            get 
            { 
                return base.Text; 
            }
            set 
            { 
                base.Text = value;
            }
        }

        [Category("Layout"), Browsable(true)]
        [Description("Defines the padding values that will be used to draw the text")]
        public DockPaddingEdges TextPadding
        {
            get 
            {
                return DockPadding; 
            }
        }


        protected override void OnFontChanged(System.EventArgs pArgs)
        {
            // Font and size changes go through OnTextChanged so PreferredHeight is measured again;
            // this also raises TextChanged for subscribers.
            OnTextChanged( pArgs );
            base.OnFontChanged (pArgs);
        }

        protected override void OnSizeChanged(System.EventArgs pArgs)
        {
            OnTextChanged( pArgs );
            base.OnSizeChanged (pArgs);
        }

        /// <summary>
        /// The preferred height is what the text needs at the current width inside the padding,
        /// plus the top and bottom padding.
        /// </summary>
        protected override void OnTextChanged(System.EventArgs pArgs)
        {
            Bitmap pBitmap = new Bitmap(1, 1);
            Graphics pGraphics = Graphics.FromImage(pBitmap);
            // A 1×1 bitmap only provides a Graphics to measure with. The width is kept at least 1
            // in case the padding is as wide as the control or wider.
            SizeF pSize = pGraphics.MeasureString(Text, Font, System.Math.Max(TextBounds.Width, 1), m_multiLine ? s_psfMultiLine : s_psfSingleLine);
            pGraphics.Dispose();
            pBitmap.Dispose();

            // The measured height is rounded up and the padding is added. For example, 27.3 with 4
            // px at top and bottom gives 28 + 8 = 36.
            m_preferredHeight = (int)System.Math.Ceiling(pSize.Height) + DockPadding.Top + DockPadding.Bottom;
            Invalidate();
            base.OnTextChanged(pArgs);
        }

        protected override void OnPaint(PaintEventArgs pPaintArgs)
        {
            SolidBrush pBrush = new SolidBrush(ForeColor);
            // Uses the same format as the measurement, so the painted text matches
            // PreferredHeight.
            pPaintArgs.Graphics.DrawString(Text, Font, pBrush, TextBounds, m_multiLine ? s_psfMultiLine : s_psfSingleLine);
            pBrush.Dispose();
            base.OnPaint(pPaintArgs);
        }

        private Rectangle TextBounds
        {
            get
            {
                // The client area minus the padding on each side; it can be zero or negative when
                // the padding is larger than the control.
                return new Rectangle(DockPadding.Left, DockPadding.Top, Width - DockPadding.Left - DockPadding.Right, Height - DockPadding.Top - DockPadding.Bottom);
            }
        }
    }  
}
