using System;
using System.Drawing;

namespace C1.Win.C1FlexGrid
{
	internal partial class GridModel
	{
		//------------------------------------------------------------------------------
		/// <summary>
		/// Creates the parts of the model other than the rows and columns (which the constructor
		/// creates next, using _defCellSize).
		/// </summary>
		internal void InitGrid()
		{
			_redraw = true;
			_clipSeparators = "\t\r";
			_defCellSize = new Size(75, 17);
			_subtotPos = SubtotalPositionEnum.AboveData;

			_styles = new CellStyleCollection(this);
			_selHandler = new GridSelHandler(this);
			_dataSource = new GridDataSource(this);

			_tree = new GridTree();
			_tree._grid = this;
			_tree._column = -1;
			_tree._indent = 13;
			_tree._style = TreeStyleFlags.Simple;
			_tree._lineColor = Color.DarkGray;
			_tree.Update(false);
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Tells the views (through OnGridChanged) that the model changed. Layout changes (row and
		/// column counts, fixed counts) first bring the selection back inside the grid.
		/// </summary>
		internal virtual void NotifyViews(GridChangedTypeEnum action, int r1, int c1, int r2, int c2)
		{
			if (action == GridChangedTypeEnum.LayoutChanged)
				_selHandler.Validate();
			if (OnGridChanged != null)
				OnGridChanged(this, new GridChangedEventArgs(action, r1, c1, r2, c2));
		}
	}
}
