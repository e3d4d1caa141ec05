using System;
using System.Collections;
using C1.Win.C1FlexGrid.Util;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Compares two rows by their values in columns col1 to col2. Rows are compared through the
	/// _index set just before the sort, which also breaks ties so the sort is stable.
	/// </summary>
	internal class GridRowComparer : IComparer
	{
		GridModel	_grid;
		SortFlags	_order;
		int			_col1, _col2;

		//------------------------------------------------------------------------------
		internal GridRowComparer(GridModel grid, SortFlags order, int col1, int col2)
		{
			_grid = grid;
			_order = order;
			_col1 = Math.Min(col1, col2);
			_col2 = Math.Max(col1, col2);
		}
		//------------------------------------------------------------------------------
		public int Compare(object x, object y)
		{
			Row r1 = (Row)x, r2 = (Row)y;
			for (int c = _col1; c <= _col2; c++)
			{
				// UseColSort takes each column's own Sort; columns without one are skipped
				SortFlags order = ((_order & SortFlags.UseColSort) != 0) ? _grid._cols[c].Sort : _order;
				if ((order & (SortFlags.Ascending | SortFlags.Descending)) == 0)
					continue;

				object v1, v2;
				if ((order & SortFlags.AsDisplayed) != 0)
				{
					v1 = _grid.GetDataDisplay(r1._index, c);
					v2 = _grid.GetDataDisplay(r2._index, c);
				}
				else
				{
					v1 = _grid.GetData(r1._index, c);
					v2 = _grid.GetData(r2._index, c);
				}
				int cmp = (v1 is string && v2 is string)
					? string.Compare((string)v1, (string)v2, (order & SortFlags.IgnoreCase) != 0)
					: Types.Compare(v1, v2);
				if (cmp != 0)
					return ((order & SortFlags.Descending) != 0) ? -cmp : cmp;
			}
			return r1._index.CompareTo(r2._index);
		}
	}
}
