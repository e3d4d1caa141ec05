using System;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Keeps the grid's selection: _range holds Row/Col (r1, c1) and RowSel/ColSel (r2, c2).
	/// </summary>
	internal class GridSelHandler
	{
		internal GridModel			_grid;
		internal CellRange			_range;		// live selection
		internal CellRange			_oldRange;	// selection before the change being made
		internal CellRange			_newRange;	// selection after the change being made
		internal bool				_selCancel;	// set by the views' BeforeSelChange handlers
		internal SelectionModeEnum	_selMode;

		//------------------------------------------------------------------------------
		internal GridSelHandler(GridModel grid)
		{
			_grid = grid;
			_range = new CellRange(grid, -1, -1);
		}
		//------------------------------------------------------------------------------
		internal SelectionModeEnum SelectionMode
		{
			get { return _selMode; }
			set
			{
				_selMode = value;
				_grid.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Changes the selection. BeforeSelChange runs while Row/Col/RowSel/ColSel still give the
		/// old range and can cancel the change; then the range changes, AfterSelChange runs and
		/// finally the range is scrolled into view if asked.
		/// </summary>
		internal void Select(C1FlexGridBase view, CellRange rg, bool show)
		{
			rg._grid = _grid;

			// single-cell, single-row and single-column modes
			SelectionModeEnum mode = _selMode;
			if (mode == SelectionModeEnum.Default)
				mode = view.AllowEditing ? SelectionModeEnum.Cell : SelectionModeEnum.CellRange;
			if (mode == SelectionModeEnum.Cell || mode == SelectionModeEnum.Row)
				rg.r2 = rg.r1;
			if (mode == SelectionModeEnum.Cell || mode == SelectionModeEnum.Column)
				rg.c2 = rg.c1;

			_oldRange = _range;
			_newRange = rg;
			_selCancel = false;
			_grid.NotifyViews(GridChangedTypeEnum.BeforeSelChange);
			if (_selCancel)
				return;

			_range = _newRange;
			if (view.Redraw)
				view.Invalidate();
			_grid.NotifyViews(GridChangedTypeEnum.AfterSelChange);

			if (show)
				view.ShowCell(rg.r2, rg.c2);
		}
		/// <summary>
		/// ListBox mode: sets the Selected state of the rows from the cursor row to a given row,
		/// puts the other rows back to their state in selRows (when given) and moves the
		/// selection end to the given cell.
		/// </summary>
		internal void SelectList(C1FlexGridBase view, int row, int col, bool select, RowCollection selRows)
		{
			RowCollection rows = _grid._rows;
			int r1 = Math.Min(_range.r1, row), r2 = Math.Max(_range.r1, row);
			for (int r = rows.Fixed; r < rows.Count; r++)
			{
				if (r >= r1 && r <= r2)
					rows[r].Selected = select;
				else if (selRows != null && r < selRows.Count)
					rows[r].Selected = selRows[r].Selected;
			}
			Select(view, new CellRange(_grid, _range.r1, _range.c1, row, col), true);
		}
		//------------------------------------------------------------------------------
		internal bool HasCursor()
		{
			return _range.r1 >= 0 && _range.c1 >= 0;
		}
		internal CellRange GetRange()
		{
			return _range;
		}
		internal CellRange GetCursor()
		{
			return new CellRange(_grid, _range.r1, _range.c1);
		}
		internal bool IsCellCursor(int row, int col)
		{
			return row == _range.r1 && col == _range.c1;
		}
		internal bool IsCellSelected(int row, int col)
		{
			switch (_selMode)
			{
				case SelectionModeEnum.ListBox:
					return _grid._rows[row].Selected;
				case SelectionModeEnum.Row:
				case SelectionModeEnum.RowRange:
					return row >= _range.TopRow && row <= _range.BottomRow;
				case SelectionModeEnum.Column:
				case SelectionModeEnum.ColumnRange:
					return col >= _range.LeftCol && col <= _range.RightCol;
			}
			return _range.Contains(row, col);
		}
		/// <summary>
		/// Sets the selection without events.
		/// </summary>
		internal void SaveRange(CellRange rg)
		{
			_range = rg;
		}
		/// <summary>
		/// Keeps the selection inside the rows and columns: coordinates off the grid move to the
		/// nearest scrollable row or column, or to -1 when there is none.
		/// </summary>
		internal void Validate()
		{
			_range.r1 = Fix(_range.r1, _grid._rows);
			_range.r2 = Fix(_range.r2, _grid._rows);
			_range.c1 = Fix(_range.c1, _grid._cols);
			_range.c2 = Fix(_range.c2, _grid._cols);
		}
		int Fix(int index, RowColCollection coll)
		{
			if (coll.Count <= coll.Fixed) return -1;
			if (index < 0) return coll.Fixed;
			if (index >= coll.Count) return coll.Count - 1;
			return index;
		}
	}
}
