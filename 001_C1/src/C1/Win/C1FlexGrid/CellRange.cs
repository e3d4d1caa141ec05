using System;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Represents a range of cells in a grid: (r1, c1) is the cursor cell (Row, Col) and
	/// (r2, c2) the end of the selection (RowSel, ColSel). A range is copied by value.
	/// </summary>
	public struct CellRange
	{
		internal GridModel	_grid;
		internal int		r1, c1, r2, c2;

		//------------------------------------------------------------------------------
		internal CellRange(GridModel grid, int row, int col) : this(grid, row, col, row, col)
		{
		}
		internal CellRange(GridModel grid, int r1, int c1, int r2, int c2)
		{
			_grid = grid;
			this.r1 = r1;
			this.c1 = c1;
			this.r2 = r2;
			this.c2 = c2;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the index of the top row in the range.
		/// </summary>
		public int TopRow		{ get { return Math.Min(r1, r2); } }
		/// <summary>
		/// Gets the index of the bottom row in the range.
		/// </summary>
		public int BottomRow	{ get { return Math.Max(r1, r2); } }
		/// <summary>
		/// Gets the index of the left column in the range.
		/// </summary>
		public int LeftCol		{ get { return Math.Min(c1, c2); } }
		/// <summary>
		/// Gets the index of the right column in the range.
		/// </summary>
		public int RightCol		{ get { return Math.Max(c1, c2); } }
		/// <summary>
		/// Gets whether the range holds a single cell.
		/// </summary>
		public bool IsSingleCell
		{
			get { return r1 == r2 && c1 == c2; }
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Swaps the corners so r1 &lt;= r2 and c1 &lt;= c2.
		/// </summary>
		public void Normalize()
		{
			int r = TopRow, c = LeftCol;
			r2 = BottomRow;
			c2 = RightCol;
			r1 = r;
			c1 = c;
		}
		/// <summary>
		/// Gets whether the range contains a given cell.
		/// </summary>
		public bool Contains(int row, int col)
		{
			return row >= TopRow && row <= BottomRow && col >= LeftCol && col <= RightCol;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Two ranges are equal when their coordinates are equal.
		/// </summary>
		public override bool Equals(object o)
		{
			if (!(o is CellRange)) return false;
			CellRange rg = (CellRange)o;
			return rg.r1 == r1 && rg.c1 == c1 && rg.r2 == r2 && rg.c2 == c2;
		}
		public override int GetHashCode()
		{
			return r1 ^ (c1 << 8) ^ (r2 << 16) ^ (c2 << 24);
		}
	}
}
