using System;
using System.Drawing;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// The grid control: a <see cref="C1FlexGridBase"/> that forms can create.
	/// </summary>
	public class C1FlexGrid : C1FlexGridBase
	{
		/// <summary>
		/// Initializes a new instance of the C1FlexGrid control.
		/// </summary>
		public C1FlexGrid()
		{
		}

		/// <summary>
		/// Gets the bounds of a cell in the grid's client coordinates, without scrolling.
		/// </summary>
		public Rectangle GetCellRect(int row, int col)
		{
			return GetCellRect(row, col, false);
		}
	}
}
