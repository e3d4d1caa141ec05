/*
 * Plain drawing of buttons, combo buttons and focus frames, using the cached system brushes and
 * pens.
 */
using System.Drawing;

namespace System.Windows.Forms
{
	internal class ControlPaint
	{
		internal static void DrawButton(Graphics g, Rectangle rc, ButtonState state)
		{
			g.FillRectangle(SystemBrushes.Control, rc);
			rc.Width -= 1;
			rc.Height -= 2;
			g.DrawRectangle(SystemPens.WindowFrame, rc);
		}

		internal static void DrawComboButton(Graphics g, Rectangle rc, ButtonState state)
		{
			DrawButton(g, rc, state);
            
			int cx = rc.X + rc.Width / 2;
			int cy = rc.Y + rc.Height / 2;

			// The three points form a downward triangle six pixels wide and three tall, centred on
			// rc.
			Point[] points = new Point[] {
				new Point(cx - 3, cy - 2),
				new Point(cx + 3, cy - 2),
				new Point(cx, cy + 1)
			};
			g.FillPolygon(SystemBrushes.WindowText, points);
		}

		internal static void DrawFocusRectangle(Graphics g, Rectangle rc)
		{
			// Width and height are reduced by one so that the outline's right and bottom edges
			// fall inside rc.
			g.DrawRectangle(SystemPens.ControlDarkDark, rc.X, rc.Y, rc.Width - 1, rc.Height - 1);
		}

		internal static void FillReversibleRectangle(Rectangle rc, Color color)
		{
		}
	}
}
