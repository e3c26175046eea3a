/*
 * Provides Windows Forms controls and helpers: text boxes that swallow Enter, list views and a
 * tree view that filter window messages, and panels and a splitter that paint themselves.
 * AutoComplete fills a text box's custom suggestion source by reading a bound list through
 * BindingListConverter. That converter turns each item into text with an ObjectToString delegate
 * and starts over on every list change; EnumConverter does the same for any IEnumerable.
 * ListViewEx checks ListViewItemEx.Enabled before a notification reaches the base list view.
 * Several classes call native window functions through unsafe pointer casts of their handles.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace ZalreNo.Application.Controls
{
	/// <summary>
	/// Holds static helpers for posting window messages and for deferring a list view selection.
	/// </summary>
	public class ApiHelpers
	{
		public unsafe static bool PostWindowMessage(System.IntPtr hwnd, int msg, System.IntPtr wParam, System.IntPtr lParam)
		{
			// Returns true only when the native call returns exactly 1; wParam is narrowed with
			// ToInt32 and then cast to uint.
			return (NativeMethods.PostMessageA((HWND__*)hwnd.ToPointer(), (uint)msg, (uint)wParam.ToInt32(), 
				lParam.ToInt32()) == 1);
		}

		/// <summary>
		/// Selects and focuses a row once the current event handler has returned, so the
		/// selection is not undone by the message still being handled.
		/// </summary>
		public static void AsyncSelectListViewItem(ListView pListView, int index)
		{
			pListView.BeginInvoke((MethodInvoker)delegate
			{
				// The index is looked up in Items only when the queued delegate runs, so the item
				// at that position at that later time is the one selected.
				ListViewItem pItem = pListView.Items[index];
				pItem.Selected = true;
				pItem.Focused = true;
			});
		}

		public ApiHelpers() {}
	}

	/// <summary>
	/// Converts an item of a bound list to the text offered for it.
	/// </summary>
	public delegate string ObjectToString(object pObject);

	//
	// Custom string enumeration for ListBoxes and ComboBoxes
	//
	internal class BindingListConverter : UCOMIEnumString
	{		
		public BindingListConverter(IBindingList pBindList, ObjectToString pConverter)
		{
			m_pBindList=pBindList;
			m_pConverter = pConverter;
			// Subscribing here means any list change restarts enumeration from the first item; the
			// converter is applied only as items are read in Next.
			pBindList.ListChanged += new ListChangedEventHandler(OnListChanged);
			m_pEnum = pBindList.GetEnumerator();
		}

		public virtual void Clone(out UCOMIEnumString ppenum)
		{
			// The clone gets its own enumerator at the start, not at this object's position, and
			// subscribes to ListChanged itself.
			ppenum = new BindingListConverter(m_pBindList, m_pConverter);
		}

		public virtual int Reset()
		{
			// Always returns 0; a fresh enumerator replaces the old one rather than rewinding it.
			m_pEnum=m_pBindList.GetEnumerator();
			return 0;
		}

		public virtual int Skip(int celt)
		{
			int num;
			// Example: Skip(3) on a two-item list counts celt down to 1, MoveNext then fails, and
			// 1 is returned; Skip(0) moves nothing and returns 0.
			if (celt!=0)
				while (m_pEnum.MoveNext())
				{
					celt--;
					if (celt == 0)
						break;
				}											
			if (celt==0)
				num=0;
			else
				num=1;
			return num;
		}

		/// <summary>
		/// Fills rgelt with up to celt converted items and sets pceltFetched to their number;
		/// returns 0 when all celt were fetched and 1 when the list ran out first.
		/// </summary>
		public virtual int Next(int celt, string[] rgelt, out int pceltFetched)
		{
			int fetched = 0;
			// rgelt must hold at least celt entries. Example: with 70 items and celt 64, the first
			// call fetches 64 and returns 0, and the next fetches 6 and returns 1.
			while (fetched < celt && m_pEnum.MoveNext())
			{
				rgelt[fetched] = m_pConverter(m_pEnum.Current);
				fetched++;
			}
			pceltFetched = fetched;
			if (fetched == celt)
				return 0;
			return 1;
		}

		//
		// Helper methods
		//
		private void OnListChanged(object pSender, ListChangedEventArgs pArgs)
		{
			// Drops the current position so the next read starts over on the changed list.
			Reset();
		}

		//
		// Fields
		//
		IBindingList m_pBindList;
		IEnumerator m_pEnum;
		ObjectToString m_pConverter;

	}

	/// <summary>
	/// Same string enumeration over a plain IEnumerable; with no change notification it starts over
	/// only on Reset or in a new clone.
	/// </summary>
	internal class EnumConverter : UCOMIEnumString
	{		
		public EnumConverter(IEnumerable pEnumerable, ObjectToString pConverter)
		{
			m_pEnumerable = pEnumerable;
			m_pConverter = pConverter;
			m_pEnum = pEnumerable.GetEnumerator();
		}

		public virtual void Clone(out UCOMIEnumString ppenum)
		{
			ppenum = new EnumConverter(m_pEnumerable, m_pConverter);
		}

		public virtual int Reset()
		{
			m_pEnum=m_pEnumerable.GetEnumerator();
			return 0;
		}

		public virtual int Skip(int celt)
		{
			int num;
			if (celt!=0)
				while (m_pEnum.MoveNext())
				{
					celt--;
					if (celt == 0)
						break;
				}											
			if (celt==0)
				num=0;
			else
				num=1;
			return num;
		}

		/// <summary>
		/// Fills rgelt with up to celt converted items and sets pceltFetched to their number;
		/// returns 0 when all celt were fetched and 1 when the list ran out first.
		/// </summary>
		public virtual int Next(int celt, string[] rgelt, out int pceltFetched)
		{
			// A celt of 0 fetches nothing and returns 0.
			int fetched = 0;
			while (fetched < celt && m_pEnum.MoveNext())
			{
				rgelt[fetched] = m_pConverter(m_pEnum.Current);
				fetched++;
			}
			pceltFetched = fetched;
			if (fetched == celt)
				return 0;
			return 1;
		}

		//
		// Fields
		//
		IEnumerable m_pEnumerable;
		IEnumerator m_pEnum;
		ObjectToString m_pConverter;
	}

	/// <summary>
	/// Ties a TextBox to a bound list; the option mask m_dwOptions is turned into the text box's
	/// AutoCompleteMode whenever a setter changes it.
	/// </summary>
	public class AutoComplete
	{
		/// <summary>
		/// Offers the converted items of pBindList as the suggestions of pTextBox through the
		/// framework's own TextBox auto-complete, refilled whenever the list changes.
		/// </summary>
		public AutoComplete(TextBox pTextBox, IBindingList pBindList, ObjectToString pConverter)
		{
			m_pTextBox = pTextBox;
			// The converter subscribes before this object does, so on a list change its Reset runs
			// before Refill, which also resets it itself.
			m_pEnum = new BindingListConverter(pBindList, pConverter);
			pBindList.ListChanged += new ListChangedEventHandler(OnListChanged);
			// AutoCompleteMode keeps the text box's own value until one of the option setters
			// runs.
			m_pTextBox.AutoCompleteSource = AutoCompleteSource.CustomSource;
			Refill();
			m_bEnabled = true;
		}

		public bool AutoAppend
		{
			// Bit 2 of the mask; AutoSuggest is bit 1 and UseTab bit 0x10, the only bits the
			// setters change.
			get {return ((((m_dwOptions >> 1) & 1)) != 0);}
			set {SetOption(2, value);}
		}

		public bool AutoSuggest
		{
			get {return (((m_dwOptions & 1)) != 0);}
			set {SetOption(1, value);}
		}

		public bool Enabled
		{
			get {return m_bEnabled;}
		}

		public bool FilterPrefixes
		{
			get {return ((((m_dwOptions >> 3) & 1)) != 0);}
		}

		public bool RtlReading
		{
			get {return ((((m_dwOptions >> 6) & 1)) != 0);}
		}

		public bool Search
		{
			get {return ((((m_dwOptions >> 2) & 1)) != 0);}
		}

		public bool UpDownKeyDropsList
		{
			get {return ((((m_dwOptions >> 5) & 1)) != 0);}
		}

		public bool UseTab
		{
			get {return ((((m_dwOptions >> 4) & 1)) != 0);}
			set {SetOption(0x10, value);}
		}
		
		//
		// Helper methods
		//
		private void SetOption(uint dwOption, bool bSet)
		{
			// Example: setting AutoSuggest then AutoAppend takes the mask from 0 to 1 to 3 and the
			// mode from Suggest to SuggestAppend; clearing AutoSuggest then leaves 2 and Append.
			if (bSet)
				m_dwOptions |= dwOption;
			else
				m_dwOptions &= ~dwOption;
			// Only suggest and append have a framework mode; the other options are kept for
			// their getters.
			if (AutoSuggest && AutoAppend)
				m_pTextBox.AutoCompleteMode = AutoCompleteMode.SuggestAppend;
			else if (AutoSuggest)
				m_pTextBox.AutoCompleteMode = AutoCompleteMode.Suggest;
			else if (AutoAppend)
				m_pTextBox.AutoCompleteMode = AutoCompleteMode.Append;
			else
				m_pTextBox.AutoCompleteMode = AutoCompleteMode.None;
		}

		private void OnListChanged(object pSender, ListChangedEventArgs pArgs)
		{
			Refill();
		}

		private void Refill()
		{
			// The suggestions are read through the string enumeration in blocks, and the whole
			// source is replaced at once so the text box restarts its suggestions only once.
			AutoCompleteStringCollection pItems = new AutoCompleteStringCollection();
			// Next returns 0 while a block comes back full, so the loop ends on the first short or
			// empty block; with exactly 64 items a second call fetches 0 and returns 1.
			string[] rgItems = new string[64];
			int fetched, hr;
			m_pEnum.Reset();
			do
			{
				hr = m_pEnum.Next(rgItems.Length, rgItems, out fetched);
				for (int iDex = 0; iDex < fetched; iDex++)
					pItems.Add(rgItems[iDex]);
			} while (hr == 0);
			// Assigning a new collection replaces all earlier suggestions, so items removed from
			// the list disappear too.
			m_pTextBox.AutoCompleteCustomSource = pItems;
		}

		//
		// Fields
		//
		unsafe IAutoComplete2 * m_pac;
		bool m_bEnabled;
		uint m_dwOptions;
		TextBox m_pTextBox;
		UCOMIEnumString m_pEnum;
	}

	/// <summary>
	/// Single-line TextBox that raises SelectionChanged when Enter is released, and on losing focus
	/// only if the text differs, ignoring case, from what was last reported.
	/// </summary>
	public class AutoCompleteTextBox : TextBox
	{
		//
		// Construction/destruction
		//
		public AutoCompleteTextBox()
		{
			m_pstrLastSelection = null;
			SelectionChanged = null;
			CausesValidation = false;
			Multiline = false;
		}

		public event EventHandler SelectionChanged;

		public unsafe void Reset()
		{			
			Clear();
			// Reading Handle creates the window if it does not exist yet; the message is then sent
			// with fixed arguments after the text is cleared.
			System.IntPtr thisHwnd = Handle;			
			NativeMethods.SendMessageA((HWND__*)thisHwnd.ToPointer(), 
				0x102, 8, 0x010001);
		}

		//
		// Overrides
		//
		protected override void OnKeyPress(KeyPressEventArgs pArgs)
		{
			// A carriage return is marked handled and kept from the base processing.
			if (pArgs.KeyChar == '\r')
			{
				pArgs.Handled = true;
				return;
			}
			base.OnKeyPress(pArgs);
		}

		protected override void OnKeyUp(KeyEventArgs pArgs)
		{
			if (pArgs.KeyCode == Keys.Return)
			{
				// Clearing the stored text makes Enter always raise SelectionChanged, even when
				// the text is unchanged; the base OnKeyUp is skipped for Enter.
				m_pstrLastSelection = null;
				RaiseSelectionChanged();
				pArgs.Handled = true;
				return;
			}
			base.OnKeyUp(pArgs);
		}

		protected override void OnLostFocus(EventArgs pArgs)
		{
			RaiseSelectionChanged();
			base.OnLostFocus(pArgs);
		}

		//
		// Helper methods
		//
		private void RaiseSelectionChanged()
		{
			// Example: last reported "Abc" and current "abc" compare equal with ignoreCase true,
			// so no event fires, yet the stored text becomes "abc".
			if (m_pstrLastSelection==null || String.Compare(m_pstrLastSelection, Text, true)!=0)
			{
				if (SelectionChanged != null)
					SelectionChanged(this, new EventArgs());
			}
			m_pstrLastSelection = Text;
		}

		//
		// Fields
		//
		string m_pstrLastSelection;
	}


	/// <summary>
	/// Panel drawn as a group box whose title is a check box; its checked state sets whether the
	/// other children are enabled.
	/// </summary>
	public class CheckGroupBox : Panel
	{		
		public CheckGroupBox()
		{
			CheckedChanged = null;
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			m_pCheckBox = new CheckBox();
			m_pCheckBox.Left = 8;
			m_pCheckBox.Top = 0;
			m_pCheckBox.Height = 20;
			m_pCheckBox.Width = 100;
			m_pCheckBox.FlatStyle = FlatStyle.System;
			// Checked is set before the handler is attached, so construction raises no
			// CheckedChanged.
			m_pCheckBox.Checked = true;
			this.Controls.Add(m_pCheckBox);
			m_pCheckBox.CheckedChanged += new EventHandler(OnCheckedChanged);
		}

		//
		// Properties
		//

		[Description("Indicates whether the check box is checked or unchecked")]
		[Browsable(true)]
		[Category("Appearance")]
		public bool Checked
		{
			get {return m_pCheckBox.Checked;}
			set {m_pCheckBox.Checked=value;}
		}

		[Category("Appearance")]
		[Browsable(true)]
		[Description("The text that will appear as the title of this control")]
		public override string Text
		{
			get {return m_pCheckBox.Text;}
			set 
			{			
				int iCheckBoxWidth;
				SizeF textSize;
				using (Graphics pGraphics = this.CreateGraphics())
					textSize = pGraphics.MeasureString(value, this.Font);
				// The check box is widened to the measured text width plus a fixed padding chosen
				// by s_bWin9X; text 60 pixels wide gives 73 when that field is zero.
				iCheckBoxWidth=(int)textSize.Width;
				m_pCheckBox.Text=value;
				if (s_bWin9X!=0)
					m_pCheckBox.Width=iCheckBoxWidth+0x12;
				else
					m_pCheckBox.Width=iCheckBoxWidth+0xD;				
			}
		}

		//
		// Painting
		//
		protected override void OnPaint(PaintEventArgs pPaintArgs)
		{
			Graphics grfx = pPaintArgs.Graphics;
			SmoothingMode oldMode = grfx.SmoothingMode;
			grfx.SmoothingMode = SmoothingMode.HighQuality;
			
			// Fill with parent colour
			Color controlColor = BackColor;
			Brush brush = new SolidBrush(controlColor);			
			grfx.FillRectangle(brush, 0, 0, base.Width, base.Height);
			
			// Round out a forrect
			RectangleF rect = new RectangleF(0, 9, base.Width-1, base.Height - 10);
			GraphicsPath path = GetRoundedRect(rect, 4);

			// Draw it
			Color borderColor = SystemColors.ControlDark;
			Pen pen = new Pen(borderColor, 1);
			grfx.DrawPath(pen, path);
			pen.Dispose();
			path.Dispose();

			// Draw the background for the title
			grfx.FillRectangle(brush, m_pCheckBox.Left-2, m_pCheckBox.Top, m_pCheckBox.Width, m_pCheckBox.Height);
			brush.Dispose();
			grfx.SmoothingMode = oldMode;
		}
		
		//
		// Event handling
		//
		private void OnCheckedChanged(object pSender, EventArgs pArgs)
		{
			int iDex;
			bool bChecked = m_pCheckBox.Checked;
			// Every child except the check box, matched by window handle, takes the checked state;
			// the event fires after the children are updated.
			for (iDex = 0; iDex < base.Controls.Count; iDex++)
			{
				if (base.Controls[iDex].Handle != m_pCheckBox.Handle)
					base.Controls[iDex].Enabled = bChecked;
			}
			if (CheckedChanged != null)
				CheckedChanged(this, new EventArgs());
		}

		//
		// Helpers
		//
		private GraphicsPath GetRoundedRect(RectangleF baseRect, float radius)
		{
			// Each corner uses a square of side 2*radius, so radius 4 puts the arcs in 8x8
			// squares; straight edges join consecutive arcs and CloseFigure adds the last one.
			float diameter = radius * 2;
			RectangleF arc = new RectangleF();
			SizeF sizeF = new SizeF(diameter, diameter);			
			PointF pointF = baseRect.Location;
			arc = new RectangleF(pointF, sizeF);
			GraphicsPath path = new GraphicsPath();
  			
			// top left arc  
			path.AddArc(arc, 180, 90);
 
			// top right arc  
			arc.X = baseRect.Right - diameter;
			path.AddArc(arc, 270, 90);

			// bottom right arc
			arc.Y = baseRect.Bottom - diameter;
			path.AddArc(arc, 0, 90);

			// bottom left arc 
			arc.X = baseRect.Left;
			path.AddArc(arc, 90, 90);

			// close
			path.CloseFigure();
			return path;
		}

		//
		// Events
		//
		public event EventHandler CheckedChanged;

		//
		// Fields
		//
		CheckBox m_pCheckBox;
		static int s_bWin9X;
	}

	/// <summary>
	/// Panel painted with a linear gradient from StartColor to EndColor in the direction given by
	/// Style.
	/// </summary>
	public class GradientPanel : Panel
	{		
		public GradientPanel()
		{
			m_endColor = SystemColors.Window;
			m_startColor = SystemColors.Control;
			m_style = LinearGradientMode.ForwardDiagonal;
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			return;
		}

		//
		// Properties
		//
		public Color EndColor
		{
			// Setting a color or Style does not repaint; the change shows at the next paint.
			get {return m_endColor;}
			set {m_endColor = value;}
		}

		public Color StartColor
		{
			get {return m_startColor;}
			set {m_startColor = value;}
		}

		public System.Drawing.Drawing2D.LinearGradientMode Style
		{
			get {return m_style;}
			set {m_style = value;}
		}

		//
		// Painting
		//
		protected override void OnPaint(PaintEventArgs pPaintArgs)
		{
			// Skipped when the panel has no area, so no gradient brush is built over an empty
			// rectangle; base painting still runs.
			if (Width!=0 && Height!=0)
			{
				// Paint bkgnd				
				LinearGradientBrush brush = new LinearGradientBrush(new Rectangle(0, 0, Width, Height), 
					m_startColor, m_endColor, m_style);
				pPaintArgs.Graphics.FillRectangle(brush, new Rectangle(0, 0, Width, Height));
				brush.Dispose();
			}
			base.OnPaint(pPaintArgs);
		}

		//
		// Fields
		//
		private Color m_endColor;
		private Color m_startColor;
		private LinearGradientMode m_style;
	}

	/// <summary>
	/// ListView that answers one kind of notification itself for ListViewItemEx rows whose Enabled
	/// is false.
	/// </summary>
	public class ListViewEx : ListView
	{
		public ListViewEx()
		{
		}

		unsafe protected override void OnHandleCreated(EventArgs pArgs)
		{	
			base.OnHandleCreated(pArgs);
			System.IntPtr thisHwnd = base.Handle;			
			HWND__* thisWnd = (HWND__*)thisHwnd.ToPointer();
			// The current extended style is read first and bit 0x10000 is ORed in, so bits set
			// elsewhere are kept.
			int ex = NativeMethods.SendMessageA(thisWnd, (uint)Windows.Constants.Messages.LVM_GETEXTENDEDLISTVIEWSTYLE, 0, 0);
			NativeMethods.SendMessageA(thisWnd, (uint)Windows.Constants.Messages.LVM_SETEXTENDEDLISTVIEWSTYLE, 0, ex | 0x10000);			
		}

		unsafe protected override void WndProc(ref Message pMessage)
		{
			if (pMessage.Msg != 0x204E)
			{
				base.WndProc(ref pMessage);
				return;
			}
			System.IntPtr thisPtr = pMessage.LParam;
			// For message 0x204E the LParam is read as ints: entry 2 is compared with -100, entry
			// 7 is tested for bit 8, and entry 3 is used as a row index.
			int * nmhdr = (int *)thisPtr.ToPointer();
			if (nmhdr[2] != -100)
			{
				base.WndProc(ref pMessage);
				return;
			}
			uint changedFlags = (uint)nmhdr[7];
			if ((changedFlags & 8) == 8)
			{
				try
				{
					int currentRow = nmhdr[3];
					// An item that is not a ListViewItemEx throws InvalidCastException, which is
					// caught so the message goes to the base; a disabled item gets Result 1 and
					// the base never sees it.
					if (!((ListViewItemEx)(base.Items[currentRow])).Enabled)
					{
						pMessage.Result = new System.IntPtr(1);
						return;
					}
				}
				catch (InvalidCastException){}
			}
			base.WndProc(ref pMessage);
		}
	}

	/// <summary>
	/// ListView item with an Enabled flag, true by default, that ListViewEx checks.
	/// </summary>
	public class ListViewItemEx : ListViewItem
	{
		public ListViewItemEx(string[] rgItemText, int imageIndex) : base(rgItemText, imageIndex){}

		public ListViewItemEx(string pText, int imageIndex) : base(pText, imageIndex){}

		public ListViewItemEx(ListViewSubItem[] rgSubItems, int imageIndex) : base(rgSubItems, imageIndex){}

		public ListViewItemEx(string[] rgItemText) :base (rgItemText){}

		public ListViewItemEx(string pText) : base (pText) {}

		public ListViewItemEx() {}

		public bool Enabled
		{
			get {return m_enabled;}
			set {m_enabled=value;}
		}

		private bool m_enabled = true;
	}

	/// <summary>
	/// Splitter painted as a vertical gradient with a shaded ellipse in its middle.
	/// </summary>
	public class NiceSplitter : Splitter
	{
		public NiceSplitter()
		{			
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			this.BackColor = Color.Transparent;
		}

		//
		// Painting
		//
		protected override void OnPaint(PaintEventArgs pPaintArgs)
		{
			Graphics grfx=pPaintArgs.Graphics;
			Brush brush;
			SmoothingMode oldMode = grfx.SmoothingMode;

			// Do the background
			Color c1 = SystemColors.Window;
			Color c2=SystemColors.Control;

			Rectangle fullPr = new Rectangle(0, 0, base.Width, base.Height);
			brush = new LinearGradientBrush(fullPr, c2, c1, LinearGradientMode.Vertical);
			grfx.FillRectangle(brush, fullPr);
			brush.Dispose();

			// Do the ellipse
			grfx.SmoothingMode = SmoothingMode.AntiAlias;
			brush = new LinearGradientBrush(fullPr, SystemColors.Window, SystemColors.Control, LinearGradientMode.Vertical);
			// The ellipse is inset 8 pixels at top and bottom; on a splitter 100 pixels tall it
			// spans y 8 to 92.
			grfx.FillEllipse(brush, 0, 8, base.Width-1, base.Height-16);
			brush.Dispose();
			// The smoothing mode is restored so later painting on the same Graphics is unaffected.
			grfx.SmoothingMode=oldMode;
			return;
		}
	}

	/// <summary>
	/// Single-line TextBox that consumes Enter instead of passing it on.
	/// </summary>
	public class NoBeepTextBox : TextBox
	{
		//
		// Construction/destruction
		//
		public NoBeepTextBox()
		{
			Multiline = false;
		}

		//
		// Overrides
		//
		protected override void OnKeyPress(KeyPressEventArgs pArgs)
		{
			// Swallowing the carriage return keeps it from KeyPress handlers and the base
			// processing.
			if (pArgs.KeyChar == '\r')
			{
				pArgs.Handled = true;
				return;
			}
			base.OnKeyPress(pArgs);
		}

		protected override void OnKeyUp(KeyEventArgs pArgs)
		{
			if (pArgs.KeyCode == Keys.Return)
			{
				// Enter runs the Validating handlers directly; the base OnKeyUp is not called
				// for it, so KeyUp handlers see every key but Enter.
				OnValidating(new CancelEventArgs());
				pArgs.Handled = true;
				return;
			}
			base.OnKeyUp(pArgs);
		}
	}

	/// <summary>
	/// ListView that lets through only the first of a run of 0x100 messages until a 0x101 message
	/// arrives.
	/// </summary>
	public class NoFlickerListView : ListView
	{
		public NoFlickerListView()
		{
			m_blockKeyDown = false;
		}

		unsafe protected override void OnHandleCreated(EventArgs pArgs)
		{
			base.OnHandleCreated(pArgs);
			System.IntPtr thisPtr = base.Handle;
			HWND__ * thisHwnd = (HWND__ *)thisPtr.ToPointer();
			int ex = NativeMethods.SendMessageA(thisHwnd, (uint)Windows.Constants.Messages.LVM_GETEXTENDEDLISTVIEWSTYLE, 0, 0);
			NativeMethods.SendMessageA(thisHwnd, (uint)Windows.Constants.Messages.LVM_SETEXTENDEDLISTVIEWSTYLE, 0, ex | 0x10000);			
		}

		protected override void WndProc(ref Message pMessage)
		{
			switch (pMessage.Msg)
			{
				case 0x100:
					// Example: three 0x100 messages then a 0x101 let the first 0x100 and the 0x101
					// reach the base handler and drop the other two.
					if (m_blockKeyDown)
						return;
					m_blockKeyDown = true;
					break;
				case 0x101:
					m_blockKeyDown = false;
					break;
			}
			base.WndProc(ref pMessage);
			return;
		}

		bool m_blockKeyDown;
	}

	/// <summary>
	/// TreeView that, while ReadOnly is set, answers some messages and notifications itself instead
	/// of passing them on.
	/// </summary>
	public class ReadOnlyTreeView : TreeView
	{
		public ReadOnlyTreeView()
		{
			m_readOnly = false;
		}

		//
		// Properties
		//
		[Category("Behavior")]
		[Description("Determines if the control can be modified or not")]
		public bool ReadOnly
		{
			get {return m_readOnly;}
			set {m_readOnly=value;}
		}

		/// <summary>
		/// Shows a node in the bold form of the tree's font.
		/// </summary>
		public void MakeNodeBold(TreeNode pNode)
		{
			pNode.NodeFont = new Font(Font, FontStyle.Bold);
			// Setting the text again makes the tree measure the node in its new font, so the
			// wider bold text is not clipped.
			pNode.Text = pNode.Text;
		}

		//
		// Windows messages
		//
		unsafe protected override void WndProc(ref Message pMessage)
		{
			// With ReadOnly false every message goes straight to the base handler.
			if (!m_readOnly)
			{
				base.WndProc(ref pMessage);
				return;
			}

			switch (pMessage.Msg)
			{
				case 0x201:
				case 0x204:
				case 0x207:
				{
					// Messages 0x201, 0x204 and 0x207 get Result zero and never reach the base
					// handler.
					pMessage.Result = System.IntPtr.Zero;
					break;
				}

				default:
					if (pMessage.Msg == 0x204E)
					{
						System.IntPtr thisPtr = pMessage.LParam;
						int * nmhdr = (int *)thisPtr.ToPointer();
						int code = nmhdr[2];					
						// For 0x204E the third int at LParam is matched against four codes; a
						// match gets Result 1 without the base handler, and any other code passes
						// on.
						if (((code == -401) || (code == -450)) || ((code == -405) || (code == -454)))
						{
							pMessage.Result = new System.IntPtr(1);
						}
						else					
							base.WndProc(ref pMessage);
					}
					else					
						base.WndProc(ref pMessage);
					break;
			}
		}

		//
		// Fields
		//
		bool m_readOnly;
	}
}
