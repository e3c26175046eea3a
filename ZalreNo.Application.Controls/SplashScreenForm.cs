/*
 * Shows a splash window whose look comes from a 32-bit ARGB background bitmap with a status
 * message on top. The static constructor looks up UpdateLayeredWindow once, and each instance uses
 * the result to pick a mode. In layered mode, CreateLayeredImage draws the message onto a copy of
 * the background, and UpdateLayeredImage pushes that copy to the window, so the bitmap's alpha
 * shapes the window. In the other mode, and in the designer, OnPaint draws the background over
 * BackColor and the status label shows the text itself. The window is pushed when its handle is
 * created and again on each StatusMessage change.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace ZalreNo.Application.Controls
{
    // This form uses a bitmap with ARGB color values for it's background image.
    // If using it with a layered window, ARGB color values are used to set 
    // bitmap transparencies. For non layered windows this form renders
    // the background image over the BackColor.
    [DesignerAttribute("System.Windows.Forms.Design.DocumentDesigner, System.Design")]
    public partial class SplashScreenForm : Form
    {
        private bool m_layered;
        private FormBorderStyle m_borderStyle;
        private Bitmap m_pBackground;
        private Label m_pStatusLabel;
        private string m_pStatusMessage;
        /// <summary>
        /// Address of UpdateLayeredWindow, shared by every instance; zero means the window is
        /// painted normally.
        /// </summary>
        private static IntPtr s_pUpdateLayeredWindow;

        /// <summary>
        /// Matches the native signature so the looked-up address can be called through
        /// Marshal.GetDelegateForFunctionPointer; the pointers are passed as raw struct addresses.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        private unsafe delegate int UpdateLayeredWindowProc(IntPtr hwnd, IntPtr hdcDst, Point* pptDst, Size* psize, IntPtr hdcSrc, Point* pptSrc, int crKey, int* pblend, int dwFlags);

        static SplashScreenForm()
        {
            // UpdateLayeredWindow is looked up at run time; where user32 or the entry point does
            // not exist the address stays zero and the splash paints itself.
            try
            {
                s_pUpdateLayeredWindow = NativeMethods.GetProcAddress(NativeMethods.LoadLibraryA("user32.dll"), "UpdateLayeredWindow");
            }
            catch (DllNotFoundException)
            {
                s_pUpdateLayeredWindow = IntPtr.Zero;
            }
            catch (EntryPointNotFoundException)
            {
                s_pUpdateLayeredWindow = IntPtr.Zero;
            }
        }
		
		public SplashScreenForm()
        {						
			m_pBackground = null;
            m_pStatusLabel = null;
            m_pStatusMessage = null;
			// Fixed for the life of the instance; CreateParams, OnHandleCreated, OnPaint,
			// OnPaintBackground and StatusMessage all branch on it.
			m_layered = (s_pUpdateLayeredWindow != IntPtr.Zero);
            // A layered window is shaped only by the bitmap, so it gets no frame; the fallback
            // keeps a fixed single border.
            m_borderStyle = m_layered ? FormBorderStyle.None : FormBorderStyle.FixedSingle;
            // Sets the base property directly, because this class's own FormBorderStyle setter
            // ignores assignments.
            base.FormBorderStyle = m_borderStyle;
		}

        public override System.Drawing.Image BackgroundImage
        {
			get 
			{
				// Returns the private copy, not the image that was assigned.
				return m_pBackground;
			}

			set 
			{
				// The old copy is owned by this form, so it is disposed before being replaced.
				if (m_pBackground != null)
					m_pBackground.Dispose();

				m_pBackground = null;

				if (value != null)
				{
                    // Copies the image so the caller may dispose the original; the copy is what
                    // both paint paths and CreateLayeredImage read.
                    m_pBackground = new Bitmap(value);
					
					// Both paint modes rely on per-pixel alpha, so anything other than 32bpp ARGB
					// is rejected.
					if (m_pBackground.PixelFormat != PixelFormat.Format32bppArgb)
						throw new Exception("The image must be of Format32bppArgb format");
				}

                // Causes a repaint in the non-layered mode; in layered mode the window is only
                // pushed again on the next StatusMessage change.
                Refresh();
			}
		}

        [Browsable(false)]
        public new FormBorderStyle FormBorderStyle
        {
            get 
            {
                // Reports the style chosen in the constructor; assignments are ignored so the
                // layered window keeps no border.
                return m_borderStyle;
            }
            set 
            {
            }
        }

        [Browsable(true), Category("Misc")]
        [Description("Defines the label control that is used to display status messages")]
        public Label StatusMessageLabel
        {
            get 
            { 
                return m_pStatusLabel; 
            }
            set
            {
                m_pStatusLabel = value;

                if (m_pStatusLabel != null)
                {
                    // A label attached later still shows the message that is already set.
                    m_pStatusLabel.Text = m_pStatusMessage;
                    // Lets the background image show around the label's text in the non-layered
                    // mode.
                    m_pStatusLabel.BackColor = Color.Transparent;
                }
            }
        }

        [Browsable(true), Category("Appearance")]
        [Description("The text that will appear as the status message")]
        public string StatusMessage
        {
            get 
            { 
                return m_pStatusMessage; 
            }
            set 
            { 
                // The message is stored even with no label, and is used once a label is attached.
                m_pStatusMessage = value;

                if (m_pStatusLabel != null)
                {
                    // In layered mode the label's own Text is not updated; the whole window image
                    // is rebuilt with the text drawn at the label's position.
                    if (!DesignMode && m_layered)
                        UpdateLayeredImage();
                    else
                    {
                        // Refresh paints right away, so the message appears even while the caller
                        // is busy and no paint messages are being handled.
                        m_pStatusLabel.Text = value;
                        m_pStatusLabel.Refresh();
                    }
                }
            }
        }

        /// <summary>
        /// We don't need the text property.
        /// </summary>
        [Browsable(false), Category("Appearance")]
        public override string Text
        {
            get 
            { 
                // Always empty; the setter ignores assignments, so no caption text ever reaches
                // the window.
                return string.Empty; 
            }
            set 
            { 
            }
        }
		

        protected override CreateParams CreateParams
        {
            get
            {
                // Window styles are read when the handle is created, so m_layered must already be
                // set by then, as the constructor does.
                if (!DesignMode && m_layered)
                {
                    const int WS_EX_LAYERED = 0x80000;
                    CreateParams pParams = base.CreateParams;
                    // Adds the layered bit to the styles the base form would use, keeping the
                    // rest.
                    pParams.ExStyle = pParams.ExStyle | WS_EX_LAYERED;
				
                    return pParams;
                }

                return base.CreateParams;
            }
        }


		protected override void OnHandleCreated(System.EventArgs pArgs)
		{
			// UpdateLayeredWindow needs a window handle, so the first push waits until the handle
			// exists.
			base.OnHandleCreated( pArgs );

            if (!DesignMode && m_layered)
                UpdateLayeredImage();
		}


		protected override void OnPaint(PaintEventArgs pArgs)
		{
			// In layered mode nothing is painted here, because the window's content is the bitmap
			// pushed by UpdateLayeredImage.
			if (DesignMode || !m_layered)
			{
				if (m_pBackground != null)
				{
                    Rectangle pRectangle = ClientRectangle;
                    // The buffer uses the background's ARGB format, so translucent pixels blend
                    // with the BackColor fill beneath them.
                    Bitmap pBuffer = new Bitmap(ClientRectangle.Width, pRectangle.Height, m_pBackground.PixelFormat);
					Graphics pGraphics = Graphics.FromImage( pBuffer );
					
                    //  Render the background image to a buffer
                    using (SolidBrush pBrush = new SolidBrush( this.BackColor ))
                        pGraphics.FillRectangle( pBrush, ClientRectangle );
					// The image is stretched to the client rectangle, not drawn at its natural
					// size.
					pGraphics.DrawImage( m_pBackground, ClientRectangle );
					pGraphics.Dispose();

					//	Blit the buffer to the window
                    pArgs.Graphics.DrawImage(pBuffer, ClientRectangle);
                    // Drawing goes to an off-screen buffer first and is then copied in one step.
                    pBuffer.Dispose();
				}
				else
					base.OnPaint( pArgs );
			}
		}

		protected override void OnPaintBackground( PaintEventArgs pArgs )
		{
			if (DesignMode || !m_layered)
			{
				// At run time in the non-layered mode the background is left unpainted, because
				// OnPaint fills BackColor itself.
				if (!DesignMode)
					return;

                // In the designer the BackColor is filled here.
                pArgs.Graphics.FillRectangle(new SolidBrush(BackColor), ClientRectangle);
			}
		}

		private Bitmap CreateLayeredImage()
		{
			// With no background there is nothing to push; the caller then returns early.
			if (m_pBackground == null)
				return null;

            // Text is drawn onto a copy so the stored background stays clean for the next message;
            // the caller disposes the copy.
            Bitmap pLayeredImage = new Bitmap(m_pBackground);

			if (m_pStatusLabel != null && m_pStatusMessage != null && m_pStatusMessage.Length > 0)
			{
                // GenericDefault starts with near (left) alignment, so left-aligned cases need no
                // branch below.
                StringFormat pFormat = new StringFormat(StringFormat.GenericDefault);

                // Only the horizontal part of the label's TextAlign is used; the text is always
                // drawn from the top of the label. For example, MiddleRight gives right-aligned
                // text at the label's top edge.
                switch (m_pStatusLabel.TextAlign)
                {
                    case ContentAlignment.BottomCenter:
                    case ContentAlignment.MiddleCenter:
                    case ContentAlignment.TopCenter:
                        pFormat.Alignment = StringAlignment.Center;
                        break;

                    case ContentAlignment.BottomRight:
                    case ContentAlignment.MiddleRight:
                    case ContentAlignment.TopRight:
                        pFormat.Alignment = StringAlignment.Far;
                        break;
                }

                Graphics pGraphics = Graphics.FromImage(pLayeredImage);

                pGraphics.TextRenderingHint = TextRenderingHint.SystemDefault;
			    // The label's Location is used as bitmap coordinates, so pixel (0,0) of the
			    // background stands for the form's top-left corner.
			    RectangleF pBounds = new RectangleF( new PointF( m_pStatusLabel.Location.X, m_pStatusLabel.Location.Y ), new SizeF( m_pStatusLabel.Size ) );
                // The text takes the label's colour and font, so it looks the same in both modes.
                using (SolidBrush pBrush = new SolidBrush(m_pStatusLabel.ForeColor))
                    pGraphics.DrawString(m_pStatusMessage, m_pStatusLabel.Font, pBrush, pBounds, pFormat);
                pGraphics.Dispose();
                pFormat.Dispose();
            }

			return pLayeredImage;
		}

		/// <summary>
		/// Pushes the background, with the status message drawn on it, to the layered window;
		/// the bitmap's alpha gives the window its shape.
		/// </summary>
		private unsafe void UpdateLayeredImage()
		{
			Bitmap pImage = CreateLayeredImage();
			if (pImage == null)
				return;

			// The screen DC is the destination DC given to UpdateLayeredWindow; the memory DC
			// holds the bitmap that is the source.
			IntPtr hScreenDC = NativeMethods.GetDC(IntPtr.Zero);
			IntPtr hMemDC = NativeMethods.CreateCompatibleDC(hScreenDC);
			// Passes a fully transparent colour, the background colour for transparent areas of
			// the image.
			IntPtr hBitmap = pImage.GetHbitmap(Color.FromArgb(0));
			IntPtr hOldBitmap = NativeMethods.SelectObject(hMemDC, hBitmap);
			Size size = pImage.Size;
			Point source = Point.Empty;
			// BLENDFUNCTION: AC_SRC_OVER, constant alpha 255, AC_SRC_ALPHA (per-pixel alpha).
			int blend = 0x01FF0000;
			// Tells UpdateLayeredWindow to use the blend function, so the colour key argument of 0
			// is not used.
			const int ULW_ALPHA = 2;

			// The window keeps its position (no destination point) and takes the image's size.
			UpdateLayeredWindowProc pUpdateLayeredWindow = (UpdateLayeredWindowProc)Marshal.GetDelegateForFunctionPointer(s_pUpdateLayeredWindow, typeof(UpdateLayeredWindowProc));
			pUpdateLayeredWindow(Handle, hScreenDC, null, &size, hMemDC, &source, 0, &blend, ULW_ALPHA);

			// The original bitmap is put back into the memory DC before the image bitmap is
			// deleted, since GDI does not free a bitmap that is still selected; all resources are
			// then released in reverse order of acquisition.
			NativeMethods.SelectObject(hMemDC, hOldBitmap);
			NativeMethods.DeleteObject(hBitmap);
			NativeMethods.DeleteDC(hMemDC);
			NativeMethods.ReleaseDC(IntPtr.Zero, hScreenDC);
			pImage.Dispose();
		}
    }	
}
