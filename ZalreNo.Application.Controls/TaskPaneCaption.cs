/*
 * Draws a task-pane header bar with a horizontal gradient, rounded corners, a two-tone shadow, its
 * Text and a round button at the right holding two chevrons. OnResize places the 16×16 hot
 * rectangle that both the mouse handlers and PaintButton use. Moving over it lights the button,
 * and releasing the mouse inside it switches between expanded and collapsed. Each switch repaints
 * first and then raises OnExpand or OnCollapse. While collapsed, the bottom corners are rounded
 * and shadowed. While expanded, the bottom stays open so the bar can join a TaskPanePanel below,
 * which reads this caption's StartColor and EndColor.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.Windows.Forms;

namespace ZalreNo.Application.Controls
{
    /// <summary>
    /// Raised when a caption expands or collapses.
    /// </summary>
    public delegate void CaptionStateChangeHandler();

    public partial class TaskPaneCaption : Panel
    {
        /// <summary>
        /// Subscriber lists behind the OnExpand and OnCollapse events; null means no subscribers.
        /// </summary>
        private CaptionStateChangeHandler m_onExpand;
        private CaptionStateChangeHandler m_onCollapse;
        private Color m_startColor;
        private Color m_endColor;
        private Color m_buttonForeColor;
        private Color m_buttonHighlightColor;
        /// <summary>
        /// True while the pointer is over m_hotRect, which lights the button.
        /// </summary>
        private bool m_highlight;
        private CaptionState m_state;
        /// <summary>
        /// Stays empty until the first OnResize, so the button and hit tests use the rectangle
        /// computed there.
        /// </summary>
        private Rectangle m_hotRect;

        public TaskPaneCaption()
        {
            m_startColor = SystemColors.Control;
            m_endColor = SystemColors.Window;
            m_buttonForeColor = SystemColors.ControlDarkDark;
            m_buttonHighlightColor = SystemColors.ControlLightLight;
            // A new caption starts collapsed.
            m_state = CaptionState.Collapsed;

            m_onExpand = null;
            m_onCollapse = null;

            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.UserPaint, true);
            // Needed so the BackColor override can return Transparent and the parent shows through
            // in the corners left unpainted.
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
        }

        public void Collapse()
        {
            // Nothing happens if the caption is already collapsed, so handlers never get a
            // repeated notice.
            if (m_state != CaptionState.Collapsed)
            {
                m_state = CaptionState.Collapsed;
                Refresh();

                RaiseOnCollapse();
            }
        }

        public void Expand()
        {
            if (m_state != CaptionState.Expanded)
            {
                m_state = CaptionState.Expanded;

                // The caption repaints before the event is raised, so handlers already see the new
                // look.
                Refresh();
                RaiseOnExpand();
            }
        }

        public Color ButtonForegroundColor
        {
            get
            {
                return m_buttonForeColor;
            }
            set
            {
                // No repaint here; the new colour shows at the next paint, as with the other
                // colour setters.
                m_buttonForeColor = value;
            }
        }

        public Color ButtonHighlightColor
        {
            get
            {
                return m_buttonHighlightColor;
            }
            set
            {
                m_buttonHighlightColor = value;
            }
        }

        public bool Collapsed
        {
            get
            {
                return m_state == CaptionState.Collapsed;
            }
        }

        public Color EndColor
        {
            get
            {
                return m_endColor;
            }
            set
            {
                m_endColor = value;
            }
        }

        public bool Expanded
        {
            get
            {
                return m_state == CaptionState.Expanded;
            }
        }

        public Color StartColor
        {
            get
            {
                return m_startColor;
            }
            set
            {
                m_startColor = value;
            }
        }

        public override Color BackColor
        {
            get
            {
                // Always transparent, and assignments are ignored, so the parent shows around the
                // rounded corners.
                return Color.Transparent;
            }
            set
            {
            }
        }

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


        protected override void OnMouseLeave(EventArgs pArgs)
        {
            if (m_highlight)
            {
                // Turns off the highlight when the pointer leaves the control, because no further
                // mouse-move arrives to do it.
                m_highlight = false;
                Refresh();
            }
            base.OnMouseLeave(pArgs);
        }

        protected override void OnMouseMove(MouseEventArgs pArgs)
        {
            bool highlight = m_hotRect.Contains(new Point(pArgs.X, pArgs.Y));

            // Repaints only when the pointer crosses the hot rectangle's edge, not on every move.
            if (highlight != m_highlight)
            {
                m_highlight = highlight;
                Refresh();
            }
            base.OnMouseMove(pArgs);
        }


        protected override void OnMouseUp(MouseEventArgs pArgs)
        {
            // Only the release position is tested, so a press elsewhere that ends on the button
            // still toggles the state.
            if (m_hotRect.Contains(new Point(pArgs.X, pArgs.Y)))
            {
                if (m_state == CaptionState.Collapsed)
                    Expand();
                else
                    Collapse();
            }
            base.OnMouseUp(pArgs);
        }

        protected override void OnPaint(PaintEventArgs pPaintArgs)
        {
            // Order matters: the border and shadow go over the background fill, and the button is
            // drawn last so it sits on top.
            PaintBackground(pPaintArgs);
            PaintBorder(pPaintArgs);
            PaintShadow(pPaintArgs);
            PaintText(pPaintArgs);
            PaintButton(pPaintArgs);
        }

        protected override void OnResize(EventArgs pArgs)
        {
            // Gives a 16×16 square whose right edge is 7 px from the control's right and which is
            // centred vertically, less 1 px. For example, Width 200 and Height 24 give X 177 and Y
            // (24-16)/2-1 = 3.
            m_hotRect = new Rectangle(Width - 23, (Height - 16) / 2 - 1, 16, 16);

            base.OnResize(pArgs);
        }

        private void PaintBackground(PaintEventArgs pPaintArgs)
        {
            int width = Width;
            int height = Height;

            // The gradient runs across the full width from StartColor at the left to EndColor at
            // the right; TaskPanePanel uses the same colours.
            LinearGradientBrush brush = new LinearGradientBrush(new Rectangle(0, 0, width, height), m_startColor, m_endColor, LinearGradientMode.Horizontal);

            // The first two rows are inset by 2 px and 1 px, which leaves the top corners rounded
            // for the border diagonals.
            pPaintArgs.Graphics.FillRectangle(brush, 2, 0, width - 4, 1);
            pPaintArgs.Graphics.FillRectangle(brush, 1, 1, width - 2, 1);

            // Expanded fills down to the bottom edge to join the panel below; collapsed stops 4 px
            // short and adds two inset rows that round the bottom corners.
            if (m_state == CaptionState.Expanded)
                pPaintArgs.Graphics.FillRectangle(brush, 0, 2, width - 4, height - 1);
            else
            {
                pPaintArgs.Graphics.FillRectangle(brush, 0, 2, width - 4, height - 6);
                pPaintArgs.Graphics.FillRectangle(brush, 1, height - 4, width - 4, 1);
                pPaintArgs.Graphics.FillRectangle(brush, 2, height - 3, width - 5, 1);
            }
            
            brush.Dispose();
        }

        private void PaintBorder(PaintEventArgs pPaintArgs)
        {
            Pen     pen = new Pen( SystemColors.ControlDark );
            // The caller's smoothing mode is saved and restored on exit.
            SmoothingMode prevMode = pPaintArgs.Graphics.SmoothingMode;
            int     width, height;

            width  = Width;
            height = Height;
            pPaintArgs.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            // The left border is at x 0 and the right border at width-3; the two columns to its
            // right belong to PaintShadow.
            pPaintArgs.Graphics.DrawLine( pen, 2, 0, width-5, 0 );

            if( m_state == CaptionState.Expanded )
            {
                // Expanded draws no bottom line, so the caption stays open toward the panel below.
                pPaintArgs.Graphics.DrawLine( pen, 0, 2, 0, height-1 );
                pPaintArgs.Graphics.DrawLine( pen, width-3, 2, width-3, height-1 );
            }
            else
            {
                pPaintArgs.Graphics.DrawLine( pen, 0, 2, 0, height-5 );
                pPaintArgs.Graphics.DrawLine( pen, width-3, 2, width-3, height-5 );
                pPaintArgs.Graphics.DrawLine( pen, 2, height-3, width-5, height-3 );
            }

            pPaintArgs.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            // Diagonals close the top corners left open by PaintBackground and the straight edges.
            pPaintArgs.Graphics.DrawLine( pen, 0, 2, 2, 0 );
            pPaintArgs.Graphics.DrawLine( pen, width-3, 2, width-5, 0 );


            // Only collapsed needs bottom corner diagonals, matching the rounded bottom in
            // PaintBackground.
            if( m_state == CaptionState.Collapsed )
            {
                pPaintArgs.Graphics.DrawLine( pen, 0, height-5, 2, height-3 );
                pPaintArgs.Graphics.DrawLine( pen, width-3, height-5, width-5, height-3 );
            }

            pen.Dispose();

            pPaintArgs.Graphics.SmoothingMode = prevMode;
        }

        private void PaintShadow(PaintEventArgs pPaintArgs)
        {
            int width , height;
            Pen darkPen, brightPen;
            SmoothingMode prevMode = pPaintArgs.Graphics.SmoothingMode;

            width  = Width;
            height = Height;
            pPaintArgs.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            // The darker shadow sits one pixel outside the border, at width-2 and height-2.
            darkPen = new Pen( SystemColors.ScrollBar );

            if( m_state == CaptionState.Expanded )
                pPaintArgs.Graphics.DrawLine( darkPen, width-2, 3, width-2, height-1);
            else
            {
                pPaintArgs.Graphics.DrawLine( darkPen, width-2, 3, width-2, height-5 );
                pPaintArgs.Graphics.DrawLine( darkPen, 3, height-2, width-5, height-2 );
                pPaintArgs.Graphics.DrawLine( darkPen, width-5, height-2, width-2, height-5 );
                pPaintArgs.Graphics.DrawLine( darkPen, width-4, height-2, width-2, height-4 );
            }

            darkPen.Dispose();

            // The lighter shadow sits at the outer edge, at width-1 and height-1.
            brightPen = new Pen( SystemColors.Control );

            if( m_state == CaptionState.Expanded )
                pPaintArgs.Graphics.DrawLine( brightPen, width-1, 3, width-1, height-1 );
            else
            {
                pPaintArgs.Graphics.DrawLine( brightPen, width-1, 4, width-1, height-4 );
                pPaintArgs.Graphics.DrawLine( brightPen, 4, height-1 , width-4, height-1 );
                pPaintArgs.Graphics.DrawLine( brightPen, width-3, height-1 , width-1, height-3 );
            }

            brightPen.Dispose();

            pPaintArgs.Graphics.SmoothingMode = prevMode;
        }

        private void PaintButton(PaintEventArgs pPaintArgs)
        {
            Graphics pg = pPaintArgs.Graphics;
            SmoothingMode prevMode = pg.SmoothingMode;
            // One pixel smaller than the hot rectangle, so the anti-aliased outline's right and
            // bottom stay inside its 16 px.
            Rectangle circle = new Rectangle(m_hotRect.X, m_hotRect.Y, m_hotRect.Width - 1, m_hotRect.Height - 1);

            pg.SmoothingMode = SmoothingMode.AntiAlias;

            // Under the pointer the button is filled with the highlight colour; the ring and the
            // chevrons are drawn in the button colour.
            if (m_highlight)
            {
                SolidBrush brush = new SolidBrush(m_buttonHighlightColor);
                pg.FillEllipse(brush, circle);
                brush.Dispose();
            }

            Pen pen = new Pen(m_buttonForeColor);
            pg.DrawEllipse(pen, circle);
            pen.Dispose();

            // Two chevrons point up while expanded (a click collapses) and down while collapsed.
            pen = new Pen(m_buttonForeColor, 1.5f);
            // The loop runs twice, for rows Y+4 and Y+8. Each chevron is 6 px wide and 3 px tall.
            // With Y 3 and the caption expanded, the tips are at 7 and 11 and the ends at 10 and
            // 14, so the chevrons point up; collapsed swaps tip and ends.
            int cx = m_hotRect.X + 7;
            for (int row = m_hotRect.Y + 4; row <= m_hotRect.Y + 8; row += 4)
            {
                int tip = (m_state == CaptionState.Expanded) ? row : row + 3;
                int ends = (m_state == CaptionState.Expanded) ? row + 3 : row;
                pg.DrawLines(pen, new Point[] { new Point(cx - 3, ends), new Point(cx, tip), new Point(cx + 3, ends) });
            }
            pen.Dispose();

            pg.SmoothingMode = prevMode;
        }

        private void PaintText(PaintEventArgs pPaintArgs)
        {
            System.Drawing.Font bold;
            Graphics pg = pPaintArgs.Graphics;
            RectangleF bounds = new RectangleF();
            TextRenderingHint oldHint = pg.TextRenderingHint;
            
            pg.TextRenderingHint = TextRenderingHint.SystemDefault;
            // The bold title marks the expanded state; a new font is built on each paint and
            // disposed below.
            if( m_state == CaptionState.Expanded )
                bold = new System.Drawing.Font( Font, FontStyle.Bold );
            else
                bold = new System.Drawing.Font( Font, FontStyle.Regular );

            // Left inset 8 and width Width-31 end the text at Width-23, where the button starts.
            // The text is centred in Height-2, so Height 24 and a 13 px font put it at y 4.5.
            bounds = new RectangleF( 8, ((Height-2) - bold.Height) * 0.5f, Width - 31, bold.Height);
            using (SolidBrush brush = new SolidBrush(ForeColor))
                pPaintArgs.Graphics.DrawString(Text, bold, brush, bounds, StringFormat.GenericTypographic);
            
            bold.Dispose();

            pg.TextRenderingHint = oldHint;
        }

        public event CaptionStateChangeHandler OnExpand
        {
            add 
            {
                // Each handler is wrapped in a new CaptionStateChangeHandler before it is combined
                // into the private list.
                m_onExpand += new CaptionStateChangeHandler(value);
            }
            remove 
            {
                m_onExpand -= new CaptionStateChangeHandler(value);
            }
        }

        protected void RaiseOnExpand()
        {
            // Does nothing when no one has subscribed; protected so derived captions can raise the
            // event too.
            if (m_onExpand != null)
                m_onExpand();
        }

        public event CaptionStateChangeHandler OnCollapse
        {
            add 
            {
                m_onCollapse += new CaptionStateChangeHandler(value);
            }
            remove 
            {
                m_onCollapse -= new CaptionStateChangeHandler(value);
            }
        }

        protected void RaiseOnCollapse()
        {
            // Same null check as RaiseOnExpand.
            if (m_onCollapse != null)
                m_onCollapse();
        }

        /// <summary>
        /// The values are only compared for equality within this class.
        /// </summary>
        private enum CaptionState 
        {
            Collapsed = 2,
            Expanded = 1
        }
    }    
}
