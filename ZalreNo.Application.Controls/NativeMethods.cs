using System;
using System.Runtime.InteropServices;

namespace ZalreNo.Application.Controls
{
	/// <summary>
	/// Native window handle as the Windows headers declare it; only its address is ever used.
	/// </summary>
	internal struct HWND__
	{
		public int unused;
	}

	/// <summary>
	/// Native shell auto-complete interface. It is never created: COM activation is not
	/// available everywhere, so AutoComplete goes through the framework's TextBox auto-complete.
	/// </summary>
	internal struct IAutoComplete2
	{
	}

	/// <summary>
	/// The Windows entry points the controls call.
	/// </summary>
	internal unsafe static class NativeMethods
	{
		[DllImport("user32.dll")]
		public static extern int SendMessageA(HWND__* hWnd, uint Msg, uint wParam, int lParam);

		[DllImport("user32.dll")]
		public static extern int PostMessageA(HWND__* hWnd, uint Msg, uint wParam, int lParam);

		[DllImport("kernel32.dll")]
		public static extern IntPtr LoadLibraryA(string lpLibFileName);

		[DllImport("kernel32.dll")]
		public static extern IntPtr GetProcAddress(IntPtr hModule, string lpProcName);

		[DllImport("user32.dll")]
		public static extern IntPtr GetDC(IntPtr hWnd);

		[DllImport("user32.dll")]
		public static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);

		[DllImport("gdi32.dll")]
		public static extern IntPtr CreateCompatibleDC(IntPtr hDC);

		[DllImport("gdi32.dll")]
		public static extern int DeleteDC(IntPtr hDC);

		[DllImport("gdi32.dll")]
		public static extern IntPtr SelectObject(IntPtr hDC, IntPtr hObject);

		[DllImport("gdi32.dll")]
		public static extern int DeleteObject(IntPtr hObject);
	}
}

namespace ZalreNo.Application.Controls.Windows.Constants
{
	/// <summary>
	/// Internal so that this namespace does not hide System.Windows from code that imports
	/// ZalreNo.Application.Controls.
	/// </summary>
	internal enum Messages
	{
		LVM_SETEXTENDEDLISTVIEWSTYLE = 0x1036,
		LVM_GETEXTENDEDLISTVIEWSTYLE = 0x1037
	}
}
