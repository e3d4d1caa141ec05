using System;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Handles the mouse for a grid: hit testing, click and drag selection, resizing,
	/// dragging and freezing rows and columns, header sorting and the outline tree.
	/// </summary>
	internal class GridMouseHandler
	{
		// what a pressed mouse button is doing
		enum MouseMode { None, Select, Header, Resize, Drag, Freeze }

		const int Tolerance = 3;				// pixels around an edge that count as the edge
		const int DragStart = 4;				// pixels the mouse moves before a header drag starts

		internal C1FlexGridBase _view;
		MouseMode _mode;
		HitTestInfo _hit;						// what the mouse went down on
		bool _isCol;							// resize/drag/freeze acts on a column (else a row)
		int _index;								// row or column being resized, dragged or frozen
		Point _ptDown;							// where the mouse went down (client coordinates)
		Point _ptLast;							// last mouse position
		Rectangle _rcTrack;						// reversible rectangle on screen, empty when none
		RowCollection _listRows;				// ListBox mode: row selection to keep outside the drag
		bool _listSelect;						// ListBox mode: the drag selects (or deselects) rows

		//------------------------------------------------------------------------------
		internal GridMouseHandler(C1FlexGridBase view)
		{
			_view = view;
		}

		#region hit testing
		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the part of the grid at a point in client coordinates.
		/// </summary>
		internal HitTestInfo HitTest(int x, int y)
		{
			RowCollection rows = _view.Rows;
			ColumnCollection cols = _view.Cols;
			Point cell = _view.GetCellAt(x, y, true);
			int row = cell.Y, col = cell.X;
			if (!_view.ClientRectangle.Contains(x, y) || row < 0 || col < 0)
				return new HitTestInfo(HitTestTypeEnum.None, -1, -1);

			Rectangle rc = _view.GetCellRectDisplay(row, col);
			GridTree tree = _view._grid._tree;

			// freezing: the edge of the fixed and frozen part, in the scrollable area
			int frz = cols.Fixed + cols.Frozen - 1;
			if (row >= rows.Fixed && frz >= 0 && AllowCols(_view.AllowFreezing) &&
				Math.Abs(x - cols[frz].Right) <= Tolerance)
				return new HitTestInfo(HitTestTypeEnum.ColumnFreeze, row, frz);
			frz = rows.Fixed + rows.Frozen - 1;
			if (col >= cols.Fixed && frz >= 0 && AllowRows(_view.AllowFreezing) &&
				Math.Abs(y - rows[frz].Bottom) <= Tolerance)
				return new HitTestInfo(HitTestTypeEnum.RowFreeze, frz, col);

			// headers: resizing at their edges, the outline bar
			if (row < rows.Fixed)
			{
				if (AllowCols(_view.AllowResizing))
				{
					int c = (x >= rc.Right - Tolerance) ? col : (x < rc.Left + Tolerance) ? col - 1 : -1;
					if (c > -1 && cols[c].AllowResizing)
						return new HitTestInfo(HitTestTypeEnum.ColumnResize, row, c);
				}
				if (col >= cols.Fixed || !AllowRows(_view.AllowResizing))
				{
					if (row == 0 && tree.TreeWidth(col) > 0 && tree.IsFlagSet(TreeStyleFlags.ButtonBar))
						return new HitTestInfo(HitTestTypeEnum.OutlineBar, row, col);
					return new HitTestInfo(HitTestTypeEnum.ColumnHeader, row, col);
				}
			}
			if (col < cols.Fixed)
			{
				if (AllowRows(_view.AllowResizing))
				{
					int r = (y >= rc.Bottom - Tolerance) ? row : (y < rc.Top + Tolerance) ? row - 1 : -1;
					if (r > -1 && rows[r].AllowResizing)
						return new HitTestInfo(HitTestTypeEnum.RowResize, r, col);
				}
				return new HitTestInfo(row < rows.Fixed ? HitTestTypeEnum.ColumnHeader : HitTestTypeEnum.RowHeader, row, col);
			}

			// scrollable cells: tree symbols, check boxes, cell buttons
			if (col == tree.Column && tree.IsFlagSet(TreeStyleFlags.Symbols) && rows[row].IsNode &&
				tree.GetButtonImage(row) != null &&
				tree.GetSymbolRect(rc, rows[row].Node.Level).Contains(x, y))
				return new HitTestInfo(HitTestTypeEnum.OutlineTree, row, col);
			if (_view.GetCellCheck(row, col) != CheckEnum.None &&
				_view.GetCheckRect(row, col, _view.GetStyleDisplay(row, col), rc).Contains(x, y))
				return new HitTestInfo(HitTestTypeEnum.Checkbox, row, col);
			if (_view.CellHasButton(row, col) && _view.EditHandler.GetButtonRect(rc).Contains(x, y))
			{
				EditorTypeEnum type = _view.EditHandler.GetEditorType(row, col);
				if (type == EditorTypeEnum.DropDown || type == EditorTypeEnum.PopUp || type == EditorTypeEnum.PopEdit)
					return new HitTestInfo(HitTestTypeEnum.EditButton, row, col);
			}
			return new HitTestInfo(HitTestTypeEnum.Cell, row, col);
		}
		static bool AllowCols(AllowResizingEnum a)
		{
			return a == AllowResizingEnum.Columns || a == AllowResizingEnum.Both || a == AllowResizingEnum.BothUniform;
		}
		static bool AllowRows(AllowResizingEnum a)
		{
			return a == AllowResizingEnum.Rows || a == AllowResizingEnum.Both ||
				a == AllowResizingEnum.RowsUniform || a == AllowResizingEnum.BothUniform;
		}
		static bool AllowCols(AllowFreezingEnum a)
		{
			return (a & AllowFreezingEnum.Columns) != 0;
		}
		static bool AllowRows(AllowFreezingEnum a)
		{
			return (a & AllowFreezingEnum.Rows) != 0;
		}
		#endregion

		#region mouse events
		//------------------------------------------------------------------------------
		internal void HandleDown(MouseEventArgs e)
		{
			ResetMouse();
			_ptDown = _ptLast = new Point(e.X, e.Y);
			_hit = HitTest(e.X, e.Y);
			int row = _hit.Row, col = _hit.Column;
			RowColEventArgs re;
			switch (_hit.Type)
			{
				// resizing and freezing start here, after the Before event allows them
				case HitTestTypeEnum.ColumnResize:
				case HitTestTypeEnum.RowResize:
					_isCol = _hit.Type == HitTestTypeEnum.ColumnResize;
					re = _isCol ? new RowColEventArgs(-1, col) : new RowColEventArgs(row, -1);
					_view.OnBeforeResizeRowCol(re);
					if (!re.Cancel)
						StartTracking(MouseMode.Resize, _isCol ? col : row);
					break;

				case HitTestTypeEnum.ColumnFreeze:
				case HitTestTypeEnum.RowFreeze:
					_isCol = _hit.Type == HitTestTypeEnum.ColumnFreeze;
					re = _isCol ? new RowColEventArgs(-1, col) : new RowColEventArgs(row, -1);
					_view.OnBeforeFreezeRowCol(re);
					if (!re.Cancel)
						StartTracking(MouseMode.Freeze, _isCol ? col : row);
					break;

				// headers sort or start a drag in HandleMove/HandleUp
				case HitTestTypeEnum.ColumnHeader:
				case HitTestTypeEnum.RowHeader:
					_isCol = _hit.Type == HitTestTypeEnum.ColumnHeader;
					_mode = MouseMode.Header;
					break;

				// the level buttons show the outline down to a level
				case HitTestTypeEnum.OutlineBar:
					GridTree tree = _view._grid._tree;
					int level = (e.X - _view.GetCellRectDisplay(row, col).X) / tree.Indent;
					if (level <= _view.Rows._maxNodeLevel + 1)
						tree.Show(level);
					break;

				case HitTestTypeEnum.OutlineTree:
					Node nd = _view.Rows[row].Node;
					nd.Collapsed = !nd.Collapsed;
					break;

				// cells: select (or extend with shift), then let the editor handle the click
				case HitTestTypeEnum.Cell:
				case HitTestTypeEnum.Checkbox:
				case HitTestTypeEnum.EditButton:
					_mode = MouseMode.Select;
					if (_view.SelectionMode == SelectionModeEnum.ListBox)
						StartSelectList(row, col);
					else if (_view._shift)
						_view.ExtendSelection(new Point(col, row), true);
					else
						_view.Select(new Point(col, row));
					_view.StartEditing(row, col, _ptDown, false);
					break;
			}
		}
		//------------------------------------------------------------------------------
		internal void HandleDoubleClick()
		{
			if (_hit == null)
				return;
			int row = _hit.Row, col = _hit.Column;
			switch (_hit.Type)
			{
				// double-click on an edge fits the row or column to its content
				case HitTestTypeEnum.ColumnResize:
				case HitTestTypeEnum.RowResize:
					ResetMouse();
					RowColEventArgs e = _isCol ? new RowColEventArgs(-1, col) : new RowColEventArgs(row, -1);
					_view.OnBeforeAutosizeRowCol(e);
					if (e.Cancel)
						break;
					if (_isCol)
						_view.AutoSizeCol(col);
					else
						_view.AutoSizeRow(row);
					_view.OnAfterResizeRowCol(e);
					break;

				case HitTestTypeEnum.Cell:
				case HitTestTypeEnum.Checkbox:
				case HitTestTypeEnum.EditButton:
					ResetMouse();
					_view.StartEditing(row, col, _ptDown, true);
					break;
			}
		}
		//------------------------------------------------------------------------------
		internal void HandleMove(MouseEventArgs e)
		{
			if (_mode == MouseMode.None || (e.Button & MouseButtons.Left) == 0)
				return;
			_ptLast = new Point(e.X, e.Y);
			switch (_mode)
			{
				// drag selection
				case MouseMode.Select:
					Point cell = _view.GetCellAt(e.X, e.Y, true);
					if (cell.X < _view.Cols.Fixed || cell.Y < _view.Rows.Fixed)
						break;
					if (_view.SelectionMode == SelectionModeEnum.ListBox)
						_view.SelectList(cell.Y, cell.X, _listSelect, _listRows);
					else
						_view.ExtendSelection(cell, true);
					break;

				// a header drag starts once the mouse has moved far enough
				case MouseMode.Header:
					if (Math.Abs(e.X - _ptDown.X) + Math.Abs(e.Y - _ptDown.Y) < DragStart)
						break;
					int index = _isCol ? _hit.Column : _hit.Row;
					RowColCollection coll = _isCol ? (RowColCollection)_view.Cols : _view.Rows;
					AllowDraggingEnum need = _isCol ? AllowDraggingEnum.Columns : AllowDraggingEnum.Rows;
					if ((_view.AllowDragging & need) == 0 || index < coll.Fixed || !coll[index].AllowDragging)
					{
						_mode = MouseMode.None;
						break;
					}
					DragRowColEventArgs de = _isCol ? new DragRowColEventArgs(-1, index) : new DragRowColEventArgs(index, -1);
					_view.OnBeforeDragRowCol(de);
					if (de.Cancel)
						_mode = MouseMode.None;
					else
						StartTracking(MouseMode.Drag, index);
					break;

				default:
					Track();
					break;
			}
		}
		//------------------------------------------------------------------------------
		internal void HandleUp()
		{
			MouseMode mode = _mode;
			EraseTrack();
			_mode = MouseMode.None;
			RowCollection rows = _view.Rows;
			ColumnCollection cols = _view.Cols;
			switch (mode)
			{
				// a click on a column header sorts the column
				case MouseMode.Header:
					int col = _hit.Column;
					if (_isCol && col >= cols.Fixed && _view.AllowSorting != AllowSortingEnum.None && cols[col].AllowSorting)
						_view.MouseSort(col);
					break;

				case MouseMode.Resize:
					if (_ptLast == _ptDown)
						break;
					RowColCollection sized = _isCol ? (RowColCollection)cols : rows;
					int size = Math.Max(0, sized[_index].SizeDisplay + TrackPosition() - (_isCol ? _ptDown.X : _ptDown.Y));
					AllowResizingEnum ar = _view.AllowResizing;
					if (_isCol && ar == AllowResizingEnum.BothUniform)
						cols.DefaultSize = size;
					else if (_isCol)
						cols[_index].Width = size;
					else if (ar == AllowResizingEnum.RowsUniform || ar == AllowResizingEnum.BothUniform)
						rows.DefaultSize = size;
					else
						rows[_index].Height = size;
					_view.OnAfterResizeRowCol(_isCol ? new RowColEventArgs(-1, _index) : new RowColEventArgs(_index, -1));
					break;

				case MouseMode.Drag:
					int target = DropTarget();
					if (target < 0 || target == _index)
						break;
					if (_isCol)
					{
						cols.Move(_index, target);
						_view.OnAfterDragRowCol(new DragRowColEventArgs(-1, target));
					}
					else
					{
						rows.Move(_index, target);
						_view.OnAfterDragRowCol(new DragRowColEventArgs(target, -1));
					}
					break;

				// the frozen edge moves to the row or column edge nearest the mouse
				case MouseMode.Freeze:
					RowColCollection coll = _isCol ? (RowColCollection)cols : rows;
					int last = FreezeTarget();
					int frozen = Math.Max(0, last - coll.Fixed + 1);
					if (frozen == coll.Frozen)
						break;
					coll.Frozen = frozen;
					_view.OnAfterFreezeRowCol(_isCol ? new RowColEventArgs(-1, last) : new RowColEventArgs(last, -1));
					break;
			}
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Ends whatever the mouse is doing (the grid lost the focus).
		/// </summary>
		internal void ResetMouse()
		{
			EraseTrack();
			_mode = MouseMode.None;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Cancels a resize, drag or freeze in progress (a key was pressed).
		/// </summary>
		internal void CancelDragResize()
		{
			if (_mode == MouseMode.Resize || _mode == MouseMode.Drag || _mode == MouseMode.Freeze)
				ResetMouse();
		}
		//------------------------------------------------------------------------------
		// ListBox mode: a click selects its row only, Ctrl toggles it and keeps the others,
		// Shift selects from the cursor row; dragging then extends that from the cursor row
		void StartSelectList(int row, int col)
		{
			RowCollection rows = _view.Rows;
			_listRows = new RowCollection(_view._grid, rows.Count, rows.Fixed, 0);
			if (_view._control)
			{
				for (int r = 0; r < rows.Count; r++)
					_listRows[r].SetFlags(RowColFlags.Selected, rows[r].Selected);
			}
			_listSelect = !_view._control || !rows[row].Selected;
			if (!_view._shift)
				_view.Select(new Point(col, row));
			_view.SelectList(row, col, _listSelect, _listRows);
		}
		#endregion

		#region tracking
		//------------------------------------------------------------------------------
		void StartTracking(MouseMode mode, int index)
		{
			_mode = mode;
			_index = index;
			Track();
		}
		// the mouse position along the tracked direction
		int TrackPosition()
		{
			return _isCol ? _ptLast.X : _ptLast.Y;
		}
		// the row or column the dragged one would be dropped on, -1 if none
		int DropTarget()
		{
			Point cell = _view.GetCellAt(_ptLast.X, _ptLast.Y, true);
			int target = _isCol ? cell.X : cell.Y;
			RowColCollection coll = _isCol ? (RowColCollection)_view.Cols : _view.Rows;
			return (target < coll.Fixed) ? -1 : target;
		}
		// the last row or column to freeze: the one whose far edge is nearest the mouse
		int FreezeTarget()
		{
			RowColCollection coll = _isCol ? (RowColCollection)_view.Cols : _view.Rows;
			Point cell = _view.GetCellAt(_ptLast.X, _ptLast.Y, true);
			int index = _isCol ? cell.X : cell.Y;
			if (index < 0)
				return (index == -100) ? coll.Count - 1 : coll.Fixed - 1;
			Rectangle rc = _isCol ? _view.GetCellRectDisplay(-1, index) : _view.GetCellRectDisplay(index, -1);
			int mid = _isCol ? rc.X + rc.Width / 2 : rc.Y + rc.Height / 2;
			return (TrackPosition() < mid) ? index - 1 : index;
		}
		// draws the line that shows the new edge or the drop position
		void Track()
		{
			EraseTrack();
			int pos = TrackPosition();
			if (_mode == MouseMode.Drag)
			{
				int target = DropTarget();
				if (target < 0)
					return;
				Rectangle rcT = _isCol ? _view.GetCellRectDisplay(-1, target) : _view.GetCellRectDisplay(target, -1);
				pos = _isCol ? (target > _index ? rcT.Right : rcT.Left) : (target > _index ? rcT.Bottom : rcT.Top);
			}
			Rectangle rc = _view.ClientRectangle;
			rc = _isCol ? new Rectangle(pos - 1, rc.Y, 2, rc.Height) : new Rectangle(rc.X, pos - 1, rc.Width, 2);
			_rcTrack = _view.RectangleToScreen(rc);
			ControlPaint.FillReversibleRectangle(_rcTrack, Color.Black);
		}
		void EraseTrack()
		{
			if (_rcTrack.IsEmpty)
				return;
			ControlPaint.FillReversibleRectangle(_rcTrack, Color.Black);
			_rcTrack = Rectangle.Empty;
		}
		#endregion
	}
}
