using System;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid.Util
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Drawing helpers, done with managed drawing.
	/// </summary>
	internal class Win32
	{
		//------------------------------------------------------------------------------
		/// <summary>
		/// Draws a one-pixel 3D frame: raised styles are light at the top and left and dark at
		/// the bottom and right, the other styles the other way round.
		/// </summary>
		internal static void DrawBorder3D(Graphics g, Rectangle rc, Border3DStyle style)
		{
			bool raised = style == Border3DStyle.Raised || style == Border3DStyle.RaisedInner ||
				style == Border3DStyle.RaisedOuter || style == Border3DStyle.Bump;
			Pen light = SystemPens.ControlLightLight;
			Pen dark = (style == Border3DStyle.RaisedOuter || style == Border3DStyle.SunkenOuter)
				? SystemPens.ControlDarkDark
				: SystemPens.ControlDark;
			Pen topLeft = raised ? light : dark;
			Pen bottomRight = raised ? dark : light;
			int r = rc.Right - 1, b = rc.Bottom - 1;
			g.DrawLine(topLeft, rc.X, rc.Y, r, rc.Y);
			g.DrawLine(topLeft, rc.X, rc.Y, rc.X, b);
			g.DrawLine(bottomRight, rc.X, b, r, b);
			g.DrawLine(bottomRight, r, rc.Y, r, b);
		}
	}
}
