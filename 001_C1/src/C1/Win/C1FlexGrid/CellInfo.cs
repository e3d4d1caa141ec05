using System;
using System.Drawing;
using C1.Win.C1FlexGrid.Util.Styles;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Holds the per-cell attributes other than the value: style, check box, image and user data.
	/// </summary>
	internal class CellInfo
	{
		internal Style		_style;
		internal CheckEnum	_check;
		internal Image		_image;
		internal object		_userData;
	}
}
