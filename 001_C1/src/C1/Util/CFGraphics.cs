/*
 * Helpers that place text and images inside a target rectangle before passing them to Graphics.
 * DrawString applies the format's horizontal and vertical alignment itself. It measures the text,
 * shrinks the rectangle to the text's size at the requested edge or centre, and then draws without
 * the format. The DrawImage overloads either build ImageAttributes whose colour key makes one
 * colour transparent, or centre an image inside a larger rectangle.
 */
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace C1.Util
{
	/// <summary>
	/// graphic functions for C1FlexGrid
	/// </summary>
	internal class CFGraphics
	{
		internal static ImageAttributes _attrEmpty = new ImageAttributes();

		internal static void	DrawString(Graphics g, string s, Font f, Brush b, Rectangle r, StringFormat fmt)
		{
			int	x;
			switch(fmt.Alignment)
			{
				case StringAlignment.Far:
				// Far example: for a rectangle at X=10 that is 100 wide, with text measuring 40, X
				// becomes 70 and Width becomes 40, so the text ends at the right edge. Text at
				// least as wide as the rectangle leaves it unchanged.
				x = (int)g.MeasureString(s, f).Width;
				if(x < r.Width)
				{
					r.X = r.Right - x;
					r.Width = x;
				}
				break;
				case StringAlignment.Center:
				x = (int)g.MeasureString(s, f).Width;
				if(x < r.Width)
				{
					// Centre example: with the same numbers, (100 - 40)/2 = 30 is added to X.
					r.X += (r.Width - x)/2;
					r.Width = x;
				}
				break;
			}
			int	y;
			switch(fmt.LineAlignment)
			{
				case StringAlignment.Far:
				y = (int)g.MeasureString(s, f).Height;
				if(y < r.Height)
				{
					r.Y = r.Bottom - y;
					r.Height = y;
				}
				break;
				case StringAlignment.Center:
				y = (int)g.MeasureString(s, f).Height;
				if(y < r.Height)
				{
					r.Y += (r.Height - y)/2;
					r.Height = y;
				}
				break;
			}
			g.DrawString(s, f, b, r);
		}

		internal static SizeF	MeasureString(Graphics g,
			string s, Font f, int wid, StringFormat sf)
		{
			return g.MeasureString(s, f);
		}


		internal static void	DrawImage(Graphics g, Image img, 
									Rectangle rc, Color transparent)
		{
			ImageAttributes attr = new ImageAttributes();
			attr.SetColorKey(transparent, transparent);
			DrawImage(g, img, rc, attr);
		}

		internal static void	DrawImage(Graphics g, Image img,
										Rectangle rimg, Rectangle rsrc, Color transparent)
		{
			ImageAttributes attr = new ImageAttributes();
			attr.SetColorKey(transparent, transparent);
			g.DrawImage(img, rimg, rsrc.X, rsrc.Y, rsrc.Width, rsrc.Height,
				GraphicsUnit.Pixel, attr);
		}

		internal static void	DrawImage(Graphics g, Image img, Rectangle rc)
		{
			DrawImage(g, img, rc, null);
		}

		internal static void	DrawImage(Graphics g, Image img, Rectangle rc, ImageAttributes attr)
		{
			// Each offset is half the spare space, applied only when the rectangle is larger than
			// the image. A 20-wide rectangle holding a 16-wide image moves right by 2.
			int	x = (rc.Width - img.Width)/2;
			if( x > 0 )
				rc.X += x;
			x = (rc.Height - img.Height)/2;
			if( x > 0 )
				rc.Y += x;
			g.DrawImage(img, rc, 0,0, rc.Width, rc.Height, GraphicsUnit.Pixel, attr);
		}
	}
}
