/*
 * Paints the body of a task pane that sits under a TaskPaneCaption. When a caption is attached, it
 * fills the background with the caption's StartColor/EndColor gradient, lined up with the
 * caption's position. It draws a border that leaves a gap in the top edge under the caption, and
 * adds the same two-tone shadow the caption uses. Without a caption it draws a plain closed
 * border.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ZalreNo.Application.Controls
{
    public class TaskPanePanel : Panel
    {
        /// <summary>
        /// Used only for painting; its Left and Right are compared with this panel's, so both are
        /// read in their parent's coordinates.
        /// </summary>
        private TaskPaneCaption m_pCaption;

        public TaskPanePanel()
        {
            m_pCaption = null;

            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.UserPaint, true);
        }

        public TaskPaneCaption Caption
        {
            get
            {
                return m_pCaption;
            }
            set
            {
                // No repaint here; the caption's colours and position take effect at the next
                // paint.
                m_pCaption = value;
            }
        }

        protected override void OnPaint(PaintEventArgs pPaintArgs)
        {
            SmoothingMode prevSmooth = pPaintArgs.Graphics.SmoothingMode;
            System.Drawing.Brush brush;            

            if (m_pCaption != null)
            {
                // Left-aligned case: the gradient spans the caption's width from x 0, and the fill
                // is clamped to Width-2 so it does not cover the right shadow columns. For
                // example, a 200 px caption on a 180 px panel fills 178 px.
                if (m_pCaption.Left == Left)
                {
                    brush = new LinearGradientBrush(new Rectangle(0, 0, m_pCaption.Width, Height), m_pCaption.StartColor, m_pCaption.EndColor, LinearGradientMode.Horizontal);
                    int width;
                    if (m_pCaption.Width < Width - 2)
                        width = m_pCaption.Width;
                    else
                        width = Width - 2;

                    pPaintArgs.Graphics.FillRectangle(brush, 0, 0, width, Height - 2);
                    brush.Dispose();

                }
                else if (m_pCaption.Right == Right)
                {
                    // Right-aligned case: the gradient is placed where the caption's left edge
                    // falls in panel coordinates, which is Width minus the caption's width.
                    brush = new LinearGradientBrush(new Rectangle(Width - m_pCaption.Width, 0, m_pCaption.Width, Height), m_pCaption.StartColor, m_pCaption.EndColor, LinearGradientMode.Horizontal);
                    pPaintArgs.Graphics.FillRectangle(brush, 1 - m_pCaption.Width + Width, 0, Width - 2, Height - 2);
                    brush.Dispose();
                }
                else if ((m_pCaption.Left > Left) && (m_pCaption.Right < Right))
                {
                    // Centred case: one fill lies directly under the caption, and a second fill
                    // with the reversed gradient covers a caption-wide strip to its left.
                    brush = new LinearGradientBrush(new Rectangle(m_pCaption.Left - Left, 0, m_pCaption.Width, Height), m_pCaption.StartColor, m_pCaption.EndColor, LinearGradientMode.Horizontal);
                    pPaintArgs.Graphics.FillRectangle(brush, m_pCaption.Left - Left, 0, m_pCaption.Width, Height - 2);

                    brush.Dispose();

                    brush = new LinearGradientBrush(new Rectangle(m_pCaption.Left - Left - m_pCaption.Width, 0, m_pCaption.Width, Height), m_pCaption.EndColor, m_pCaption.StartColor, LinearGradientMode.Horizontal);
                    pPaintArgs.Graphics.FillRectangle(brush, m_pCaption.Left - Left - m_pCaption.Width, 0, m_pCaption.Width, Height - 2);

                    brush.Dispose();
                }
            }

            // Borders are drawn without anti-aliasing so the one-pixel lines stay sharp.
            pPaintArgs.Graphics.SmoothingMode = SmoothingMode.None;
            System.Drawing.Pen pen = new System.Drawing.Pen(SystemColors.ControlDark);

            // The left, bottom and right borders use the same x = Width-3 and y = Height-3 edges
            // as the caption's border.
            pPaintArgs.Graphics.DrawLine(pen, 0, 0, 0, Height - 3);
            pPaintArgs.Graphics.DrawLine(pen, 0, Height - 3, Width - 3, Height - 3);
            pPaintArgs.Graphics.DrawLine(pen, Width - 3, Height - 3, Width - 3, 0);
            if (m_pCaption == null)
            {
                pPaintArgs.Graphics.DrawLine(pen, 0, 0, Width - 3, 0);
            }
            else
            {
                // The top edge is drawn in two parts, leaving a gap under the caption. For
                // example, caption offset 0 and width 200 start the second part at x 197, the
                // caption's right border.
                pPaintArgs.Graphics.DrawLine(pen, 0, 0, m_pCaption.Left - Left, 0);
                pPaintArgs.Graphics.DrawLine(pen, m_pCaption.Width + m_pCaption.Left - 3 - Left, 0, Width - 3, 0);
            }

            pen.Dispose();
            pPaintArgs.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            // Draw shadow
            pen = new System.Drawing.Pen(SystemColors.ScrollBar);
            // The dark shadow lies one pixel outside the border, on the bottom and right edges.
            pPaintArgs.Graphics.DrawLine(pen, 0, Height - 2, Width - 2, Height - 2);
            pPaintArgs.Graphics.DrawLine(pen, Width - 2, 0, Width - 2, Height - 2);

            pen.Dispose();
            pPaintArgs.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

            // Draw second shadow
            pen = new System.Drawing.Pen(SystemColors.Control);
            // The light shadow is on the outermost pixel row and column.
            pPaintArgs.Graphics.DrawLine(pen, 0, Height - 1, Width - 1, Height - 1);
            pPaintArgs.Graphics.DrawLine(pen, Width - 1, 0, Width - 1, Height - 1);

            pen.Dispose();

            pPaintArgs.Graphics.SmoothingMode = prevSmooth;

            // Runs last, so Paint event handlers draw over the panel's own painting.
            base.OnPaint(pPaintArgs);
        }
    }   
}
