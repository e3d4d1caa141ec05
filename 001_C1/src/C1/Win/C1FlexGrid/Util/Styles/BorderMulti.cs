using System;
using System.Drawing;

namespace C1.Win.C1FlexGrid.Util.Styles
{
	// a multi-level border border object
	internal class BorderMulti : BorderCompound
	{
		#region BorderMulti object model and constructors
		// constructors
		protected BorderMulti() // protect so the BorderDouble constructor can call BuildMultiBorder
		{
		}

		// general-purpose constructor
		// levels = number of levels of borders
		// thickness = a border's thickness in pixels
		// BorderMulti(Color.Blue, 3, 2) returns a 3-level deep, 2 pixel thick blue-lined border
		// BorderMulti(Color.Red, 5, 3) returns a 5-level deep, 3 pixel thick red-lined border
		public BorderMulti(Color color, int levels, int thickness)
		{
			BuildMultiBorder(color, levels, thickness, thickness);
		}

		// general-purpose constructor
		// levels = number of levels of borders
		// thickness = a border's thickness in pixels
		// spacing = the amount of space between each border in pixels
		// BorderMulti(Color.Blue, 3, 1, 2) returns a triple-deep,
		//     1 pixel thick blue-lined border with 2 pixels spacing between each border
		// BorderMulti(Color.Red, 5, 1, 5) returns a 5-level deep, 1 pixel thick red-lined,
		//     border with 5 pixel spacing between looks impressive.
		public BorderMulti(Color color, int levels, int thickness, int spacing)
		{
			BuildMultiBorder(color, levels, thickness, spacing);
		}

		// takes an array of integers that gives both the thickness of the
		// border and the thickness of any internal spacers
		public BorderMulti(Color color, int[] thickness)
		{
			// Layout is border, spacer, border, so fewer than three values leaves no inner pair;
			// an even-length array drops its last value.
			if (thickness.Length < 3)
				throw new ArgumentException("BorderMulti needs an array with at least three values.");

			_outer = new Border(color, thickness[0]);
			// Steps by two so each pass consumes one spacer width and one border width.
			for (int i = 1; i < thickness.Length - 1; i += 2)
			{
				AddInner(new BorderEmpty(thickness[i]));
				AddInner(new Border(color, thickness[i + 1]));
			}
		}
		#endregion

		// build the internal form.
		protected void BuildMultiBorder(Color color, int levels, int thickness, int spacing)
		{
			// One level would be just the outer border with nothing inside, so at least two are
			// required.
			if (levels < 2)
				throw new ArgumentException("BorderMulti needs at least two levels");

			// build in the outer border...
			_outer = new Border(color, thickness);

			// and now all the others, alternating the inner world
			// between a hole and a real border
			while (levels > 1)
			{
				AddInner(new BorderEmpty(spacing));
				AddInner(new Border(color, thickness));
				levels--;
			}
		}
	}

	// and a double border border type derived from the multi-border
	internal class BorderDouble : BorderMulti
	{
		// constructors
		public BorderDouble(Color color, int thickness) : base()
		{
			// A double border is a two-level multi border: outer line, one spacer, inner line.
			BuildMultiBorder(color, 2, thickness, thickness);
		}
		public BorderDouble(Color color, int thickness, int spacing) : base()
		{
			BuildMultiBorder(color, 2, thickness, spacing);
		}
	}
}
