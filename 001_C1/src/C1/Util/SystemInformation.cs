/*
 * Lazily reads the scroll bar sizes and a default font by creating short-lived controls. The
 * values -1 and null mark a value that has not been read yet.
 */
using System.Drawing;
using System.Windows.Forms;

namespace C1.Util
{
	using C1.Util;

	internal class SystemInformation
	{
		private static int			_vsbw = -1;
		private static int			_hsbh = -1;
		private static Font			_font;

		private static void	GetInfo()
		{
			// One call fills all three cached values, so whichever property is read first pays the
			// cost for the other two.
			VScrollBar		vsb = new VScrollBar();
			_vsbw = vsb.Width;
			vsb.Dispose();
			HScrollBar		hsb = new HScrollBar();
			_hsbh = hsb.Height;
			hsb.Dispose();
			TextBox			txt = new TextBox();
			_font = txt.Font;
			txt.Dispose();

		}

		//
		// Return Vertical Scroll Bar Width;
		//
		internal static int	VerticalScrollBarWidth
		{
			get
			{
				if(_vsbw < 0)
					GetInfo();
				return _vsbw;
			}
		}

		//
		// Return Horizontal Scroll Bar Height;
		//
		internal static int	HorizontalScrollBarHeight
		{
			get
			{
				if(_hsbh < 0)
					GetInfo();
				return _hsbh;
			}
		}

		//
		// Return default font
		//
		internal static Font DefaultFont
		{
			get
			{
				if(_font == null)
					GetInfo();
				return _font;
			}
		}

		//
		// return double click time (20-000 msec)
		//
		internal static int DoubleClickTime
		{
			// A fixed constant, not read from the system.
			get {return 500;}
		}

	}
}
