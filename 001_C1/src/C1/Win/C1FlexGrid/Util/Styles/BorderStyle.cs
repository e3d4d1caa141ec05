/*
 * Builds borders that are painted inside a target rectangle. A Border fills up to four edge strips
 * with its brush, one strip per non-zero inset. BorderEmpty reserves the same space but has no
 * brush, so it paints nothing. BorderCompound nests two borders: the outer one paints first, the
 * inner one paints in the rectangle left inside the outer insets, and the reported insets are the
 * sums of both. BorderRaised, BorderInset and BorderGroove are preset compounds of light and dark
 * system-colour edges.
 */
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid.Util.Styles
{
	/// <summary>
	/// Summary description for Border.
	/// </summary>
	internal class Border
	{
		internal Brush	_brush;
		internal Margins _insets = new Margins(0, 0, 0, 0);

		public Border()
		{
		}

		public Border(Brush brush, int thickness)
		{
			_brush = brush; 
			_insets = new Margins(thickness, thickness, thickness, thickness);
		}

		public Border(Brush brush, int left, int right, int top, int bottom)
		{
			_brush = brush;
			_insets = new Margins(left, right, top, bottom);
		}

		public Border(Color color, int thickness)
		{
			_brush = new SolidBrush(color); 
			_insets = new Margins(thickness, thickness, thickness, thickness);
		}

		public Border(Color color, int left, int right, int top, int bottom)
		{
			_brush = new SolidBrush(color);
			_insets = new Margins(left, right, top, bottom);
		}

		public Rectangle InnerRect(Rectangle r)
		{
			 Margins m = GetInsets();
			return StyleContext.InnerRect(r, m);
		}

		public virtual Margins GetInsets() 
		{ 
			// Returns a copy, so callers such as Render can clamp the margins without changing
			// this border's stored insets.
			return (Margins)_insets.Clone(); 		
		}

		public virtual void Render(Graphics g, Rectangle r)
		{
			int rWidth = r.Width;
			int rHeight = r.Height;

			if (_brush == null || rWidth <= 0 || rHeight <= 0)
				return;
				
			Margins m = GetInsets();

			// Each inset is clamped to the rectangle's size. For a 10x4 rectangle, a top inset of
			// 6 becomes 4, so no strip extends outside r. Strips overlap at the corners.
			if (m.Left > rWidth)
				m.Left = rWidth;
			if (m.Right > rWidth)
				m.Right = rWidth;
			if (m.Top > rHeight)
				m.Top = rHeight;
			if (m.Bottom > rHeight)
				m.Bottom = rHeight;

			// left
			if (m.Left > 0)
				g.FillRectangle(_brush, r.X, r.Y, m.Left, r.Height);

			// top
			if (m.Top > 0)
				g.FillRectangle(_brush, r.X, r.Y, r.Width, m.Top);

			// right
			if (m.Right > 0)
				g.FillRectangle(_brush, r.X + r.Width - m.Right, r.Y, m.Right, r.Height);

			// bottom
			if (m.Bottom > 0)
				g.FillRectangle(_brush, r.X, r.Y + r.Height - m.Bottom, r.Width, m.Bottom);
		}
	}
	
	/// <summary>
	/// Summary description for BorderEmpty.
	/// </summary>
	internal class BorderEmpty : Border
	{
		public BorderEmpty() : base()
		{
		}

		public BorderEmpty(int thickness) : base()
		{
			_insets = new Margins(thickness, thickness, thickness, thickness);
		}

		public BorderEmpty(int left, int right, int top, int bottom) : base()
		{
			_insets = new Margins(left, right, top, bottom);
		}
	}

	/// <summary>
	/// Summary description for BorderCompound.
	/// </summary>
	internal class BorderCompound : Border
	{
		internal Border	_outer;
		internal Border	_inner;
		protected BorderCompound() {}

		public BorderCompound(Border outer, Border inner)
		{
			_outer = outer;
			_inner = inner;
		}

		public void AddOuter(Border b)
		{
			// The first call just stores b. Later calls wrap b and the existing outer border in a
			// new compound, with b outermost.
			_outer = (_outer == null) ? b : new BorderCompound(b, _outer);
		}

		public void AddInner(Border b)
		{
			// Mirrors AddOuter: b becomes the innermost layer.
			_inner = (_inner == null) ? b : new BorderCompound(_inner, b);
		}

		public override Margins GetInsets() 
		{ 
			// Example: BorderRaised's default layers, (0,1,0,1) and (1,0,1,0), sum to
			// Margins(1,1,1,1).
			Margins outer = _outer.GetInsets();
			Margins inner = _inner.GetInsets();

			return new Margins(outer.Left + inner.Left, outer.Right + inner.Right,
				outer.Top + inner.Top, outer.Bottom + inner.Bottom); 
		}

		public override void Render(Graphics g, Rectangle r)
		{
			_outer.Render(g, r);
			r = _outer.InnerRect(r);
			_inner.Render(g, r);
		}
	}

	/// <summary>
	/// Summary description for BorderRaised.
	/// </summary>
	internal class BorderRaised : BorderCompound
	{
		public BorderRaised() : base()
		{
			// Dark right and bottom edges around a light left and top edge give the raised look;
			// BorderInset swaps the two colours.
			_outer = new Border(SystemColors.ControlDark, 0, 1, 0, 1);
			_inner = new Border(SystemColors.ControlLightLight, 1, 0, 1, 0);
		}

		public BorderRaised(int horz, int vert) : base()
		{
			// Border takes left, right, top, bottom, so vert sets the left and right widths and
			// horz sets the top and bottom widths.
			_outer = new Border(SystemColors.ControlDark, 0, vert, 0, horz);
			_inner = new Border(SystemColors.ControlLightLight, vert, 0, horz, 0);
		}
	}

	/// <summary>
	/// Summary description for BorderInset.
	/// </summary>
	internal class BorderInset : BorderCompound
	{
		public BorderInset() : base()
		{
			_outer = new Border(SystemColors.ControlLightLight, 0, 1, 0, 1);
			_inner = new Border(SystemColors.ControlDark, 1, 0, 1, 0);
		}

		public BorderInset(int horz, int vert) : base()
		{
			_outer = new Border(SystemColors.ControlLightLight, 0, vert, 0, horz);
			_inner = new Border(SystemColors.ControlDark, vert, 0, horz, 0);
		}
	}

	/// <summary>
	/// Summary description for BorderGroove.
	/// </summary>
	internal class BorderGroove : BorderCompound
	{
		public BorderGroove() : base()
		{
			// Inset layers outside raised layers form a groove two pixels wide on each side by
			// default.
			_outer = new BorderInset();
			_inner = new BorderRaised();
		}

		public BorderGroove(int horz, int vert) : base()
		{
			_outer = new BorderInset(horz, vert);
			_inner = new BorderRaised(horz, vert);
		}
	}
}
