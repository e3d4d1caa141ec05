/*
 * Holds the grid's row and column lists, styles, selection and data source, and routes each cell
 * read and write either to the bound data source or to per-row ArrayLists indexed by the column's
 * data index. Per-cell extras such as style, check, image and user data live in CellInfo objects
 * that are created only when a non-null value is stored. Display text, sorting, searching,
 * clipboard text, aggregates and subtotal rows are all built on GetData and SetData. Most methods
 * that change something call a NotifyViews overload with a change kind, and every overload passes
 * its arguments on to a five-argument form.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Data;
using C1.Win.C1FlexGrid.Util.Styles;
using C1.Win.C1FlexGrid.Util;

namespace C1.Win.C1FlexGrid
{
	#region -- GridModel and -- internal classes
	//------------------------------------------------------------------------------
	//------------------------------------------------------------------------------
	//------------------------------------------------------------------------------
	/// <summary>
	/// Represents the internal data object model of the grid.
	/// </summary>
	internal partial class GridModel
	{
		internal RowCollection		_rows;
		internal ColumnCollection	_cols;
		/// <summary>
		/// Selection state: Redraw validates it when drawing is turned back on, and Sort restores
		/// it afterward when the sorted range was the selection.
		/// </summary>
		internal GridSelHandler		_selHandler;
		internal GridTree			_tree;
		internal CellStyleCollection _styles;
		/// <summary>
		/// When this reports the grid as bound, cells that are not fixed and not on node rows are
		/// read and written through it instead of the row lists.
		/// </summary>
		internal GridDataSource		_dataSource;
		
		/// <summary>
		/// Supplies the initial column width and row height in the sizing constructor.
		/// </summary>
		internal Size				_defCellSize;
		internal Image				_buttonImage;
		internal SubtotalPositionEnum	_subtotPos;
		/// <summary>
		/// Column whose sort was last shown by ShowSortAt; it is null when that call got a column
		/// index out of range.
		/// </summary>
		internal Column				_mouseSortCol;

		/// <summary>
		/// Turned off by Subtotal while it inserts rows and restored afterward; see the Redraw
		/// property.
		/// </summary>
		internal bool				_redraw;
		/// <summary>
		/// Recomputed by OnStyleChanged: true when any style's back color is not fully opaque.
		/// </summary>
		internal bool				_transparent;
		/// <summary>
		/// When system separators are not used, character 0 separates columns and character 1
		/// separates rows, so this string needs at least two characters.
		/// </summary>
		internal string				_clipSeparators;
		/// <summary>
		/// Grid-wide fallback, used only when neither the column nor the row sets a combo list.
		/// </summary>
		internal string				_comboList;
		/// <summary>
		/// Grid-wide fallback, used only when neither the column nor the row sets an edit mask.
		/// </summary>
		internal string				_editMask;
		
		#region events
		internal event GridChangedEventHandler OnGridChanged;  
		#endregion

		#region constructors
		//------------------------------------------------------------------------------
		internal GridModel()
		{
			InitGrid();
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Initializes a new instance of the GridModel class with a defined number of rows and columns.
		/// </summary>
		/// <param name="rows">Number of rows</param>
		/// <param name="cols">Number of columns</param>
		/// <param name="fixedRows">Number of rows in the fixed section of the grid</param>
		/// <param name="fixedCols">Number of columns in the fixed section of the grid</param>
		internal GridModel(int rows, int cols, int fixedRows, int fixedCols)
		{
			InitGrid();
			// Columns are built before rows, each from the default cell size, and a single
			// LayoutChanged notification follows once both exist.
			_cols = new ColumnCollection(this, cols, fixedCols, _defCellSize.Width);
			_rows = new RowCollection(this, rows, fixedRows, _defCellSize.Height);
			NotifyViews(GridChangedTypeEnum.LayoutChanged);
		}
		#endregion

		#region style
		//------------------------------------------------------------------------------
		internal void OnStyleChanged(object sender, StyleEventArgs e)
		{
			// The flag is cleared first and set again only if some style's back color alpha is
			// below 255. For example, a single style with alpha 128 makes the grid transparent,
			// and the loop stops at the first such style.
			_transparent = false;
			foreach (CellStyle cs in _styles)
			{
				if (cs.BackColor.A != 255)
				{
					_transparent = true;
					break;
				}
			}
			NotifyViews(GridChangedTypeEnum.RepaintGrid);
		}
		#endregion

		#region misc properties
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal bool IsBadRow(int row)					{return (row < 0 || row >= _rows.Count);}
		/// <summary>
		/// Valid indexes run from 0 to Count-1 and include the fixed rows and columns.
		/// </summary>
		internal bool IsBadCol(int col)					{return (col < 0 || col >= _cols.Count);}
		internal bool IsBadRowCol(int row, int col)		{return IsBadRow(row) || IsBadCol(col);}
		//------------------------------------------------------------------------------
		internal virtual Rectangle GetCellRect(int row, int col)
		{
			// Position comes from the column's Left and the row's Top, and size from the display
			// width and height. Indexes are not checked here, so callers should check them first
			// with IsBadRowCol.
			Rectangle r = new Rectangle();
			r.X = _cols[col].Left;
			r.Y = _rows[row].Top;
			r.Width = _cols[col].WidthDisplay;
			r.Height = _rows[row].HeightDisplay;
			return r;
		}
		#endregion

		#region Views
		//------------------------------------------------------------------------------
		internal virtual void NotifyViews(GridChangedTypeEnum action, CellRange rg)
		{
			// A range passes its corners on; the overloads below fill any missing coordinates with
			// -1.
			NotifyViews(action, rg.r1, rg.c1, rg.r2, rg.c2);
		}
		internal virtual void NotifyViews(GridChangedTypeEnum action, int row, int col)
		{
			NotifyViews(action, row, col, -1, -1);
		}
		internal virtual void NotifyViews(GridChangedTypeEnum action)
		{
			NotifyViews(action, -1, -1, -1, -1);
		}
		//------------------------------------------------------------------------------
		internal bool Redraw
		{
			get {return _redraw;}
			set
			{
				// Assigning the current value does nothing, so nested callers that save and
				// restore Redraw send no extra notifications.
				if(_redraw == value)
					return;

				_redraw = value;

				// Only the change back to true does any work: the selection is validated, then a
				// full GridChanged is raised. Turning drawing off sends nothing.
				if (_redraw)
				{
					_selHandler.Validate();
					NotifyViews(GridChangedTypeEnum.GridChanged);
				}
			}
		}

		#endregion

		#region Sorting and search
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual int FindRow(string strFind, int rowStart, int col, bool caseSensitive, bool fullMatch, bool wrap)
		{
			// A null or empty search string returns rowStart without looking at any cell.
			if (strFind == null || strFind.Length == 0)
				return rowStart;
			
			string data;
			int match, i;
			int len = strFind.Length;
			bool ignoreCase = !caseSensitive;

			// The first pass starts at rowStart even if that is a fixed row, and it compares the
			// display text, not the raw data.
			for (i = rowStart; i < _rows.Count; i++)
			{
				data = GetDataDisplay(i, col);
				if (data != null)
				{
					if (!fullMatch || data.Length == len)
					{
						// Only the first len characters are compared, so this is a prefix match
						// unless fullMatch forced equal lengths. For example, "ab" matches "abc"
						// when fullMatch is false; "abc" never matches "ab" because the shorter
						// text runs out.
						match = string.Compare(strFind, 0, data, 0, len, ignoreCase);
						if (match == 0)
							return i;
					}
				}
			}
			// The wrapped pass searches from the first scrollable row up to just before rowStart.
			// A result of -1 means no row matched.
			if (wrap)
			{
				for (i = _rows.Fixed; i < rowStart; i++)
				{
					data = GetDataDisplay(i, col);
					if (data != null)
					{
						if (!fullMatch || data.Length == len)
						{
							match = string.Compare(strFind, 0, data, 0, len, ignoreCase);
							if (match == 0)
								return i;
						}
					}
				}
			}
			return -1;
		}
		//------------------------------------------------------------------------------
		internal virtual int FindRow(object objFind, int rowStart, int col, bool wrap)
		{
			int i;
			// Unlike the string overload, this compares raw cell values with Types.Compare, not
			// the displayed text.
			for (i = rowStart; i < _rows.Count; i++)
			{
				if (Types.Compare(objFind, GetData(i, col)) == 0)
					return i;
			}
			if (wrap)
			{
				for (i = _rows.Fixed; i < rowStart; i++)
				{
					if (Types.Compare(objFind, GetData(i, col)) == 0)
						return i;
				}
			}
			return -1;
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual void Sort(int index, int count, IComparer compare)
		{
			// sanity
			ArrayList al = (ArrayList)_rows._items.Clone();

			// do sort
			al.Sort(index, count, compare);

			// re-assign
			_rows._items = al;
			// The row list is sorted as a copy and then swapped in, so _rows keeps its old order
			// until the sort is done.
			_rows.SetDirty();

			// repaint
			NotifyViews(GridChangedTypeEnum.RowMoved);
		}
		//------------------------------------------------------------------------------
		internal virtual void Sort(SortFlags order, CellRange rg)
		{
			// defer to data source
			if (IsDataBound())
			{
				// A bound grid delegates sorting to the data source and passes only the column
				// span; the range's rows are ignored.
				_dataSource.Sort(order, rg.c1, rg.c2);
				return;
			}

			// get current selection
			CellRange rgSel = _selHandler._range;
			// The selection is restored after the sort only when the sort range equals the current
			// selection.
			bool keepSelection = rg.Equals(_selHandler._range);
			
			// fix sort range
			rg.Normalize();

			// assign current index
			int r, i, j;
			// Each row in the range is stamped with its position before sorting. The comparer is
			// given this model and the column span to compare.
			for (r = rg.r1; r <= rg.r2; r++)
				_rows[r]._index = r;
			
			// instantiate comparer object
			GridRowComparer comparer = new GridRowComparer(this, order, rg.c1, rg.c2);

			// copy row array
			ArrayList al = (ArrayList)_rows._items.Clone();

			// do the sort
			for (i = rg.r1; i <= rg.r2 && _rows[i].IsNode; i++);
			// Node rows act as fences, so data rows are only reordered within runs of consecutive
			// non-node rows. For example, with range rows 1..6 and a node at row 3, rows 1..2 are
			// sorted, row 3 is skipped, and rows 4..6 are sorted.
			for (; i <= rg.r2; )
			{
				// find next space without nodes
				for (j = i; j <= rg.r2-1; j++)
					if (_rows[j+1].IsNode) break;

				// sort non-node block
				if (i <= rg.r2)
				{
					// A run of a single row is left as it is.
					if (j > i)
						al.Sort(i, j-i+1, comparer);
				}

				// skip node block
				for (i = j+1; i <= rg.r2 && _rows[i].IsNode; i++);
			}
			
			// re-assign row array
			_rows._items = al;

			// restore selection
			if (keepSelection)
				_selHandler.SaveRange(rgSel);

			// repaint
			_rows.SetDirty();
			NotifyViews(GridChangedTypeEnum.RowMoved);
		}
		//------------------------------------------------------------------------------
		internal virtual void ShowSortAt(SortFlags order, int col)
		{
			// get column
			_mouseSortCol = null;
			// An invalid column leaves _mouseSortCol null. UseColSort keeps the column's existing
			// Sort value instead of overwriting it.
			if (!IsBadCol(col))
			{
				_mouseSortCol = _cols[col];
				if (order != SortFlags.UseColSort) _mouseSortCol.Sort = order;
			}

			// fix row range
			NotifyViews(GridChangedTypeEnum.RepaintRange, 0, -1, 0, -1);
		}
		#endregion

		#region cells: state
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal bool IsCellFixed(int row, int col)
		{
			// A cell is fixed if either its row or its column is fixed.
			return _rows.IsFixed(row) || _cols.IsFixed(col);
		}
		internal bool IsCellFrozen(int row, int col)
		{
			// Likewise, a cell is frozen if either its row or its column is frozen.
			return _rows.IsFrozen(row) || _cols.IsFrozen(col);
		}
		internal bool IsCellSelected(int row, int col)
		{
			return _selHandler.IsCellSelected(row, col);
		}
		internal bool IsCellCursor(int row, int col)
		{
			return _selHandler.IsCellCursor(row, col);
		}
		#endregion

		#region cells: look
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal C1.Win.C1FlexGrid.Util.Styles.Style GetStyle(CellStyleEnum s)
		{
			// Returns the underlying Style of the named CellStyle entry.
			return _styles[s]._style;
		}

		internal virtual C1.Win.C1FlexGrid.Util.Styles.Style GetStyleDisplay(int row, int col)
		{
			// The order of precedence is fixed, then frozen, then the alternating pattern. Parity
			// is counted from the first scrollable row: with one fixed row, row 1 gives 0 and gets
			// Alternate, and row 2 gets Normal.
			Util.Styles.Style sBase = IsCellFixed(row, col)
				? GetStyle(CellStyleEnum.Fixed)
				: (IsCellFrozen(row, col)
					? GetStyle(CellStyleEnum.Frozen)
					: ( ((row - _rows.Fixed) & 1) == 0 ? GetStyle(CellStyleEnum.Alternate) : GetStyle(CellStyleEnum.Normal) )
				);

			return ComposeCustomStyle(sBase, row, col);
		}
		
		internal virtual C1.Win.C1FlexGrid.Util.Styles.Style ComposeCustomStyle(
			C1.Win.C1FlexGrid.Util.Styles.Style sBase, 
			int row, int col)
		{
			// Fixed variants are chosen across the axis: a column uses its fixed style on fixed
			// rows, and a row uses its fixed style on fixed columns.
			C1.Win.C1FlexGrid.Util.Styles.Style sofRC = GetCellStyle(row, col);
			C1.Win.C1FlexGrid.Util.Styles.Style sofC = row < _rows.Fixed ? _cols[col]._styleFixed : _cols[col]._style;
			C1.Win.C1FlexGrid.Util.Styles.Style sofR = col < _cols.Fixed ? _rows[row]._styleFixed : _rows[row]._style;
			// The chain is built from the base upward as row, then column, then cell, and each
			// result becomes the parent of the next level. The most specific non-null style is
			// returned, so a cell style inherits column, row and base settings.
			if (sofR != null) sBase = sofR.SetParent(sBase, false);
			if (sofC != null) sBase = sofC.SetParent(sBase, false);
			if (sofRC != null) sBase = sofRC.SetParent(sBase, false);
			return sofRC != null ? sofRC : (sofC != null ? sofC : (sofR != null ? sofR : sBase));
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual CellInfo GetCellInfo(int row, int col, bool create)
		{
			// Cell info is indexed by the column's _dataIndex, not by the col argument, just as
			// the cell data is.
			int index = _cols[col]._dataIndex;
			
			// get cell info array from row (may be null)
			ArrayList cellInfo = _rows[row]._cellInfo;
			if (cellInfo != null && index < cellInfo.Count && cellInfo[index] != null)
				return (CellInfo)cellInfo[index];

			// With create false, nothing is allocated, and a cell without info yields null.
			if (!create)
				return null;

			// if cell info object doesn't exist, may need to create a few
			if (cellInfo == null)
			{
				cellInfo = new ArrayList(_cols.Count);
				_rows[row]._cellInfo = cellInfo;
			}
			// The list is padded with nulls up to index. For example, index 4 with Count 2 adds
			// three nulls, giving Count 5, before slot 4 is filled.
			if (cellInfo.Capacity < _cols.Count)
				cellInfo.Capacity = _cols.Count;
			while (cellInfo.Count <= index)
				cellInfo.Add(null);

			// create new object
			CellInfo co = new CellInfo();
			cellInfo[index] = co;
			return co;
		}
		//------------------------------------------------------------------------------
		internal virtual C1.Win.C1FlexGrid.Util.Styles.Style GetCellStyle(int row, int col)
		{
			CellInfo ci = GetCellInfo(row, col, false);
			return ci == null ? null : ci._style;
		}
		//------------------------------------------------------------------------------
		internal virtual void SetCellStyle(int row, int col, Util.Styles.Style style)
		{
			// Info is created only for a non-null style. Clearing the style of a cell that has no
			// info does nothing and sends no repaint.
			CellInfo ci = GetCellInfo(row, col, style != null);
			if (ci == null) return;
			ci._style = style;
			NotifyViews(GridChangedTypeEnum.RepaintRange, row, col);
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual CheckEnum GetCellCheck(int row, int col)
		{
			// For cells that show their value as a check, the state comes from the data coerced to
			// bool: null or false gives Unchecked, and anything else gives Checked. Other cells
			// use the stored _check, or None if they have no info.
			if (ShowValueAsCheck(row, col))
			{
				object v = Types.Coerce(GetData(row, col), typeof(bool));
				if (v != null && !v.Equals(false))
					return CheckEnum.Checked;
				return CheckEnum.Unchecked;
			}
			CellInfo ci = GetCellInfo(row, col, false);
			return ci == null ? CheckEnum.None : ci._check ;
		}



		//------------------------------------------------------------------------------
		internal virtual void SetCellCheck(int row, int col, CheckEnum check)
		{
			if (ShowValueAsCheck(row, col))
			{

				// Only Checked and TSChecked write true; any other value writes false into the
				// cell's data.
				bool val = (check == CheckEnum.Checked || check == CheckEnum.TSChecked);
				SetData(row, col, val);
				return;
			}
			// None never creates info, so clearing the check of a cell without info is a no-op.
			CellInfo ci = GetCellInfo(row, col, check != CheckEnum.None);
			if (ci == null) return;
			ci._check = check;
			NotifyViews(GridChangedTypeEnum.RepaintRange, row, col);
		}
		//------------------------------------------------------------------------------
		internal bool ShowValueAsCheck(int row, int col)
		{
			// A cell shows its value as a check only if it is not fixed, its type is bool, and it
			// has no data map and no format. A bool format such as a two-part ";" string makes it
			// show text instead.
			if (IsCellFixed(row, col)) return false;
			if (GetCellDataType(row, col) != typeof(bool)) return false;
			if (GetCellDataMap(row, col) != null) return false;
			if (GetCellFormat(row, col, false) != null) return false;
			return true;
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual Image GetCellImage(int row, int col)
		{
			CellInfo ci = GetCellInfo(row, col, false);
			return ci == null ? null : ci._image;
		}
		//------------------------------------------------------------------------------
		internal virtual void SetCellImage(int row, int col, Image img)
		{
			// Same pattern as styles: info is created only for a non-null image.
			CellInfo ci = GetCellInfo(row, col, img != null);
			if (ci == null) return;
			ci._image = img;
			NotifyViews(GridChangedTypeEnum.RepaintRange, row, col);
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual object GetCellUserData(int row, int col)
		{
			CellInfo ci = GetCellInfo(row, col, false);
			return ci == null ? null : ci._userData;
		}
		//------------------------------------------------------------------------------
		internal virtual void SetCellUserData(int row, int col, object o)
		{
			// User data is not drawn, so unlike the other setters this one sends no repaint.
			CellInfo ci = GetCellInfo(row, col, o != null);
			if (ci == null) return;
			ci._userData = o;
		}
		//------------------------------------------------------------------------------
		internal Image ButtonImage
		{
			get {return _buttonImage;}
			set
			{
				// Repaints the whole grid on every assignment, even if the value is unchanged.
				_buttonImage = value;
				NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}
		#endregion

		#region cells: data
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual object GetData(int row, int col)
		{
			// Even in a bound grid, fixed cells and node rows read from the row's own list. A
			// missing or short list yields null.
			if (IsDataBound() && !IsCellFixed(row, col) && !_rows[row].IsNode)
				return _dataSource.GetData(row,col);

			int index = _cols[col]._dataIndex;
			
			// get user data array from row
			ArrayList userData = _rows[row]._cellData;
			return (userData != null && index < userData.Count) ? userData[index] : null;
		}
		//------------------------------------------------------------------------------
		internal virtual bool SetData(int row, int col, object data, bool coerce)
		{
			bool fixed_ = IsCellFixed(row, col);
			// In the bound path no local coercion happens; a value the source rejects returns
			// false and the cell is not repainted.
			if (IsDataBound() && !fixed_ && !_rows[row].IsNode)
			{
				if (!_dataSource.SetData(row ,col, data))
					return false;
				NotifyViews(GridChangedTypeEnum.RepaintCell, row, col);
				return true;
			}

			// type check
			if (coerce && !fixed_ && data != null)
			{
				// verify that this is a legal assignment
				data = Util.Types.Coerce(data, GetCellDataType(row, col));
				// A failed coercion returns false and leaves the cell unchanged. Fixed cells and
				// null values skip coercion, and callers passing coerce false store the value
				// exactly as given.
				if (data == null)
					return false;
			}

			// Same lazy allocation and null padding as the cell info list, keyed by the column's
			// data index.
			int index = _cols[col]._dataIndex;
			
			// if user data array doesn't exist, create it
			ArrayList userData = _rows[row]._cellData;
			if (userData == null)
			{
				userData = new ArrayList(_cols.Count);
				_rows[row]._cellData = userData;
			}
			if (userData.Capacity < _cols.Count)
				userData.Capacity = _cols.Count;
			while (userData.Count <= index)
				userData.Add(null);

			// assign value and repaint cell
			userData[index] = data;
			NotifyViews(GridChangedTypeEnum.RepaintCell, row, col);

			return true;
		}
		//------------------------------------------------------------------------------
		internal virtual bool SetData(int row, int col, object data)
		{
			// The default path coerces the value to the cell's data type.
			return SetData(row, col, data, true);
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal virtual string GetDataDisplay(int row, int col, out Image img, out CheckEnum chk)
		{
			// get check and image
			chk = GetCellCheck(row, col);
			// The order is: the cell's own image, then image-typed data, then the image map. Image
			// data returns null text, while a map image without ImageAndText returns "", which is
			// not the same.
			img = GetCellImage(row, col);
			if (img == null && GetCellDataType(row, col) == typeof(Image) && GetData(row, col) is Image)
			{
				img = (Image)GetData(row, col);
				return null;
			}
			if (img == null)
			{
				img = GetCellImageFromMap(row, col);
				if (img != null && !GetCellImageWithText(row, col))
					return "";
			}

			// return a string
			return GetDataDisplay(row, col);
		}
		//------------------------------------------------------------------------------
		internal virtual string GetDataDisplay(int row, int col)
		{
			// get data as an object
			object ov = GetData(row, col);
			// Null data always displays as an empty string.
			if (ov == null) return "";

			bool fixed_ = IsCellFixed(row, col);

			// handle enums
			if (IsDataBound() && !fixed_ && !_rows[row].IsNode &&
				ov.GetType() != _cols[col].DataType && _cols[col].DataType != null && _cols[col].DataType.IsEnum)
					return _dataSource.ConvertToString(ov, col);

			// check data map first
			IDictionary map = GetCellDataMap(row, col);
			// The data map is looked up with the raw value, and it takes priority over any format.
			if (map != null && map.Contains(ov))
				return map[ov].ToString();
			
			// get format string
			string fmt = fixed_ ? null : GetCellFormat(row, col, false);
			if (fmt == null || fmt.Length == 0)
				return ov.ToString();

			// apply formatting
			string s;
			try
			{
				if (ov is bool)
				{
					// Bools use the raw format split on ';': the first part for true and the
					// second for false. For example, "Yes;No" shows "Yes" for true. A one-part
					// format throws for false, which the catch turns into "False".
					string[] f = GetCellFormat(row, col, true).Split(';');
					s = f[(bool)ov ? 0 : 1];
				}
				else
				{
					// The processed format is used as a composite format string. A bad format is
					// caught and falls back to ToString.
					s = string.Format(fmt, ov);
				}
			}
			catch
			{
				s = ov.ToString();
			}

			// done
			return s;
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal Type GetCellDataType(int row, int col)
		{
			// The column's type wins over the row's, and null means neither sets one.
			Type t = _cols[col]._dataType;
			if (t == null) t = _rows[row]._dataType;
			return t;
		}
		//------------------------------------------------------------------------------
		internal string GetCellFormat(int row, int col, bool raw)
		{
			// raw returns the format as set, which bools split; otherwise it returns the processed
			// string used with string.Format. In both cases the column wins over the row.
			if (raw)
			{
				string f = _cols[col]._format;
				if (f == null) f = _rows[row]._format;
				return f;
			}
			else
			{
				string fs = _cols[col]._formatStr;
				if (fs == null) fs = _rows[row]._formatStr;
				return fs;
			}
		}
		//------------------------------------------------------------------------------
		internal string GetCellComboList(int row, int col)
		{
			// Precedence is column, then row, then the grid-wide _comboList.
			if (_cols[col]._comboList != null) return _cols[col]._comboList;
			if (_rows[row]._comboList != null) return _rows[row]._comboList;
			return _comboList;
		}
		//------------------------------------------------------------------------------
		internal string GetCellEditMask(int row, int col)
		{
			if (_cols[col]._editMask != null) return _cols[col]._editMask;
			if (_rows[row]._editMask != null) return _rows[row]._editMask;
			return _editMask;
		}
		//------------------------------------------------------------------------------
		internal IDictionary GetCellDataMap(int row, int col)
		{
			// The column's map wins over the row's; no map returns null.
			if (_cols[col]._dataMap != null) return _cols[col]._dataMap;
			if (_rows[row]._dataMap != null) return _rows[row]._dataMap;
			return null;
		}
		//------------------------------------------------------------------------------
		internal IDictionary GetCellImageMap(int row, int col)
		{
			if (_cols[col]._imageMap != null) return _cols[col]._imageMap;
			if (_rows[row]._imageMap != null) return _rows[row]._imageMap;
			return null;
		}
		internal Image GetCellImageFromMap(int row, int col)
		{
			// Image maps are never applied to fixed rows or fixed columns.
			if (row < _rows.Fixed || col < _cols.Fixed) return null;
			IDictionary imageMap = GetCellImageMap(row, col);
			if (imageMap == null) return null; 
			object data = GetData(row, col);
			if (data != null && imageMap.Contains(data))
				return (Image)imageMap[data];
			// Null data, or a value not in the map, falls back to whatever the map holds under the
			// empty-string key.
			return (Image)imageMap[""];
		}
		internal bool GetCellImageWithText(int row, int col)
		{
			// ImageAndText is read from whichever side supplied the image map, with the column
			// checked first.
			if (_cols[col]._imageMap != null) return _cols[col].ImageAndText;
			return _rows[row]._imageMap != null && _rows[row].ImageAndText;
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal void ClearCell(int row, int col, ClearFlags clear)
		{
			// Data is cleared without coercion, then the image and check. For a bool cell shown as
			// a check, SetCellCheck with None goes on to write false, so the cell ends up false
			// rather than null.
			if ((clear & ClearFlags.Content) != 0)
			{
				SetData(row, col, null, false);
				SetCellImage(row, col, null);
				SetCellCheck(row, col, CheckEnum.None);
			}
			if ((clear & ClearFlags.UserData) != 0)
			{
				SetCellUserData(row, col, null);
			}
			if ((clear & ClearFlags.Style) != 0)
			{
				SetCellStyle(row, col, null);
			}
		}
		//------------------------------------------------------------------------------
		internal void Clear(ClearFlags flags, CellRange rg)
		{
			// Each cell sends its own repaint, and a single GridChanged follows once the loop
			// ends.
			rg.Normalize();
			for (int r = rg.r1; r <= rg.r2; r++)
			{
				for (int c = rg.c1; c <= rg.c2; c++)
				{
					ClearCell(r, c, flags);
				}
			}
			NotifyViews(GridChangedTypeEnum.GridChanged);
		}
		#endregion

		#region clipboard and printing
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal char GetClipSeparator(bool row, bool sysSep)
		{
			// Custom separators come from _clipSeparators; system separators are tab between
			// columns and carriage return between rows.
			if (!sysSep)
			{
				return _clipSeparators[row ? 1 : 0];
			}
			else
			{
				return row ? '\r' : '\t';
			}
		}

		internal string GetClipSelRows(bool sysSep)
		{
			// Copying with system separators joins rows with "\r\n", while pasting splits on '\r'
			// alone and strips the leading '\n'.
			string sr = sysSep ? "\r\n" : GetClipSeparator(true, sysSep).ToString();
			char sc = GetClipSeparator(false, sysSep);
			string s = "";
			// Every selected row is included, fixed rows too, but fixed columns are skipped.
			// Separators go only between rows, never after the last.
			for (int r = 0; r < _rows.Count; r++)
			{
				if (!_rows[r].Selected)
					continue;
				if (s.Length > 0) s += sr;
				for (int c = _cols.Fixed; c < _cols.Count; c++)
				{
					if (c > _cols.Fixed) s += sc;
					s += GetDataDisplay(r, c);
				}
			}
			return s;
		}
		//------------------------------------------------------------------------------
		internal string GetClipRange(CellRange rg, bool sysSep)
		{
			// The whole normalized range is copied, fixed cells included. For example, a 2x2 range
			// with system separators gives "a\tb\r\nc\td".
			string sr = sysSep ? "\r\n" : GetClipSeparator(true, sysSep).ToString();
			char sc = GetClipSeparator(false, sysSep);
			rg.Normalize();
			string s = "";
			for (int r = rg.r1; r <= rg.r2; r++)
			{
				if (r > rg.r1) s += sr;
				for (int c = rg.c1; c <= rg.c2; c++)
				{
					if (c > rg.c1) s += sc;
					s += GetDataDisplay(r, c);
				}
			}
			return s;
		}
		//------------------------------------------------------------------------------
		internal Size SetClipRange(CellRange rg, string s, bool sysSep)
		{
			// fix range, do initial checks
			rg.Normalize();
			char sr = GetClipSeparator(true, sysSep);
			char sc = GetClipSeparator(false, sysSep);
			Size rc = new Size(0, 0); // number range assigned

			// break into rows
			string[] rows = s.Split(sr);
			// Rows past the bottom of the range are dropped, and so are columns past its right
			// edge further down.
			for (int r = 0; r < rows.Length && rg.r1+r <= rg.r2; r++)
			{
				string row = rows[r];
				// fix for potential leftover \r\r and \r\n from copy-paste
				if (sr == '\r' && row.Length > 0 && row[0] == '\n')
					row = row.Substring(1);

				// A trailing empty line after the final line break is ignored. For example,
				// "1\t2\r\n3\t4\r\n" splits into three pieces, the last becomes "" and stops the
				// loop, and the result is Size(2,2).
				if (sysSep && row.Length == 0 && r == rows.Length - 1) break;

				rc.Height++;
				// break into cell data
				string[] cols = row.Split(sc);
				for (int c = 0; c < cols.Length && rg.c1+c <= rg.c2; c++)
				{
					// Each value is coerced by SetData. A value that fails coercion is not stored,
					// but it still counts toward the returned size.
					SetData(rg.r1+r, rg.c1+c, cols[c]);
					if (c + 1 > rc.Width) rc.Width = c + 1;
				}
			}

			// done
			return rc;
		}
		#endregion

		#region data sources and bound grids
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal void SetDataBinding(C1FlexGridBase view, object dataSource, string dataMember)
		{
			_dataSource.SetDataBinding(view, dataSource, dataMember);
		}
		internal object GetDataSource()
		{
			return _dataSource.GetDataSource();
		}
		internal void  SetDataSource(C1FlexGridBase view, object newVal)
		{
			_dataSource.SetDataSource(view, newVal);
		}
		//------------------------------------------------------------------------------
		internal string GetDataMember()
		{
			// Returns the BindingMember part of the data source's member.
			return _dataSource.GetDataMember().BindingMember;
		}
		internal void SetDataMember(C1FlexGridBase view, string newVal)
		{
			_dataSource.SetDataMember(view, newVal);
		}
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		internal void RefreshData(C1FlexGridBase view, bool force)
		{
			_dataSource.RefreshData(view, force);
		}
		internal bool IsDataBound()
		{
			return _dataSource.IsDataBound();
		}
		internal void AssertNotBound()
		{
			// Does nothing when unbound; when bound, it defers to the data source's
			// ThrowInvalidAction.
			if (IsDataBound())
				_dataSource.ThrowInvalidAction();
		}
		#endregion

		#region subtotals
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		//------------------------------------------------------------------------------
		
		// retrieves/changes position of subtotals in relation to data
		internal SubtotalPositionEnum SubtotalPosition
		{
			get {return _subtotPos;}
			set
			{
				if (_subtotPos == value)
					return;
				// Existing subtotal rows are all removed first, while the old position is still
				// set; only then is the new position stored.
				Subtotal(AggregateEnum.Clear, 0, 0, 0, 0, null);
				_subtotPos = value;
			}
		}
		//------------------------------------------------------------------------------
		// subtotal calculation
		internal double Aggregate(AggregateEnum function, CellRange rg,	AggregateFlags flags)
		{
			// check
			if (function == AggregateEnum.None || 
				function == AggregateEnum.Clear ||
				function == AggregateEnum.Percent)
					throw new ArgumentException("Invalid function for Aggregate.");

			// arrange/filter
			int r1 = rg.TopRow;
			// TopRow and BottomRow are used so the range is walked from top to bottom.
			int r2 = rg.BottomRow;
			int c1 = rg.LeftCol;
			int c2 = rg.RightCol;
			// A negative column means an empty range, which returns 0 without tallying anything.
			if (c1 < 0 || c2 < 0) // empty ranges return 0
				return 0;
			
			// calculate value using a tally
			GridTally tally = new GridTally();
			bool checkSel = false;
			// A negative row widens the range to all scrollable rows, but only the selected ones
			// are counted.
			if (r1 < 0 || r2 < 0)
			{
				r1 = _rows.Fixed;
				r2 = _rows.Count - 1;
				checkSel = true;
			}
			bool excludeNodes = (flags & AggregateFlags.ExcludeNodes) != 0;
			bool dates = (flags & AggregateFlags.AggregateDates) != 0;
			for (int r = r1; r <= r2; r++)
			{
				if (checkSel && !_rows[r].Selected) continue;
				if (excludeNodes && _rows[r].IsNode) continue;
				for (int c = c1; c <= c2; c++)
				{
					// In date mode only DateTime values are counted, as their ticks; other values
					// are ignored. Otherwise every value goes to the tally.
					if (dates)
					{
						object v = GetData(r, c);
						if (v is DateTime)
							tally.Tally((double)((DateTime)v).Ticks);
					}
					else
					{
						tally.Tally(GetData(r, c));
					}
				}
			}

			// done
			return tally.Value(function);
		}
		//------------------------------------------------------------------------------
		internal void Subtotal(AggregateEnum function, int level, 
			int groupFrom, int groupTo, int totalOn, string caption)
		{
			// Drawing is turned off for the whole operation. The finally block restores it even if
			// an exception is thrown, and restoring true triggers validation and a full repaint.
			bool redraw = Redraw;
			Redraw = false;

			try
			{
				SubtotalInternal(function, level, groupFrom, groupTo, totalOn, caption);
			}
			finally
			{
				Redraw = redraw;
			}
		}
		//------------------------------------------------------------------------------
		internal void SubtotalInternal(AggregateEnum function, int level, 
			int groupFrom, int groupTo, int totalOn, string caption)
		{
			// first clear
			int r;
			if (function == AggregateEnum.Clear)
			{
				// Clear removes every node row below the fixed rows and ignores the other
				// arguments. The r-- is needed because a removal shifts the next row into slot r.
				for (r = _rows.Fixed; r < _rows.Count; r++)
				{
					if (_rows[r].IsNode)
					{
						_rows.RemoveInternal(r, false);
						r--;
					}
				}
				return;
			}

			// check group columns
			if (IsBadCol(groupFrom) || IsBadCol(groupTo) || groupFrom > groupTo)
			{
				// groupFrom and groupTo both -1 means one group over all rows; any other invalid
				// pair throws.
				if (groupFrom != -1 || groupTo != -1)
					throw new ArgumentException("Invalid parameters 'groupFrom', 'groupTo' in call to Subtotal method.");
			}

			// check total column
			if (function != AggregateEnum.None && IsBadCol(totalOn))
				throw new ArgumentException("Invalid parameter 'totalOn' in call to Subtotal method.");

			// get grand total as sum of selected area
			double grandTotal = 0;
			// For Percent, the grand total is the sum of the whole totalOn column over the
			// scrollable non-node rows.
			if (function == AggregateEnum.Percent && totalOn >= 0 && totalOn < _cols.Count)
			{
				CellRange rg = new CellRange(this, _rows.Fixed, totalOn, _rows.Count-1, totalOn);
				grandTotal = Aggregate(AggregateEnum.Sum, rg, AggregateFlags.ExcludeNodes);
			}
			
			// do subtotals
			int top = -1;
			int bot = -1;
			for (r = _rows.Fixed; r < _rows.Count; r++)
			{
				// only on non-nodes
				if (_rows[r].IsNode)
					continue;

				// include row in group?
				bool changed = false;
				if (groupFrom == -1 && groupTo == -1)
				{
					if (r == _rows.Fixed)
					{
						top = _rows.Fixed;
						bot = _rows.Count - 1;
						changed = true;
					}
				}
				else
				{
					// A row starts a new group when any group column differs from the previous
					// data row in the current group.
					if (bot > -1 && bot != r)
					{
						for (int c = groupFrom; c <= groupTo; c++)
						{
							object current = GetData(r, c);
							object previous = GetData(bot, c);
							if (Types.Compare(current, previous) != 0)
							{
								changed = true;
								break;
							}
						}
					}
				}
				
				// create new subtotal row
				if (changed)
				{
					// Resuming from the returned row lets the loop's increment land on the row
					// that triggered the change. For example, below data, with a group of rows
					// 2..4 and row 5 differing, a node is inserted at 5, 5 is returned, and the
					// loop resumes at 6, the former row 5.
					r = InsertSubtotalRow(function, level, 
						groupFrom, groupTo, totalOn, caption, 
						top, bot, grandTotal);
					top = -1;
					bot = -1;
					continue;
				}

				// accumulate rows in group
				if (top < 0) top = r;
				bot = r;
			}

			// done
			if (bot >= 0)
				InsertSubtotalRow(function, level, groupFrom, groupTo, totalOn, caption, top, bot, grandTotal);
		}
		//------------------------------------------------------------------------------
		private int InsertSubtotalRow(AggregateEnum function, int level, 
			int groupFrom, int groupTo, int totalOn, string caption, 
			int top, int bot, double grandTotal)
		{
			// apply aggregate to top:bot
			object s = null;
			if (function != AggregateEnum.None)
			{
				CellRange rg = new CellRange(this, top, totalOn, bot, totalOn);
				// A DateTime column is aggregated as ticks.
				bool dates = _cols[totalOn].DataType == typeof(DateTime);
				AggregateFlags flags = AggregateFlags.ExcludeNodes;
				if (dates) flags |= AggregateFlags.AggregateDates;
				if (function == AggregateEnum.Percent)
					s = grandTotal != 0 ? Aggregate(AggregateEnum.Sum, rg, flags) / grandTotal * 100 : 0;
				else
				{
					s = Aggregate(function, rg, flags);
					if (dates)
					{
						// Average, Max and Min convert the ticks back to a DateTime; other
						// functions keep the double.
						switch(function)
						{
							case AggregateEnum.Average:
							case AggregateEnum.Max:
							case AggregateEnum.Min:
								s = new DateTime((long)(double)s);
								break;
						}
					}
				}
			}

			// find position to insert subtotal row
			bool insertAbove = _subtotPos == SubtotalPositionEnum.AboveData;
			int nrow = 0;
			if (insertAbove)
			{
			    nrow = top;
				// Above data, the row moves up past existing nodes of the same or deeper level, so
				// the new node sits above them.
				for (; nrow > _rows.Fixed && _rows[nrow-1].IsNode && _rows[nrow-1]._nodeLevel >= level; nrow--);
			}
			else
			{
				nrow = bot + 1;
				// Below data, the row moves down past deeper nodes only.
				for (; nrow < _rows.Count && _rows[nrow].IsNode && _rows[nrow]._nodeLevel > level; nrow++);
			}
			// An existing node at the same level in that spot is reused: only its total is
			// rewritten, and no row is inserted.
			bool replace = nrow < _rows.Count && _rows[nrow].IsNode && _rows[nrow]._nodeLevel == level;

			

			// insert row at this position
			if (!replace)
			{
				Row rs = _rows.InsertInternal(nrow, false, true);
				rs._nodeLevel = (short)level;
				int iStyle = level;
				if (iStyle < -1) iStyle = -1;
				// The level is clamped to -1..5 before being added to the Subtotal0 offset. For
				// example, level 7 uses Subtotal0 + 5.
				if (iStyle > 5) iStyle = 5;
				rs.Style = _styles[(int)CellStyleEnum.Subtotal0 + iStyle];
			}
			if (s != null)
				SetData(nrow, totalOn, s, false);

			// copy group from below group, if new row was inserted 
			if (!replace)
			{
				// expand group
				int r = nrow;
				// r walks from the new node to the nearest data row of its group, downward when
				// totals are above and upward when below.
				if (insertAbove)
				{
					// expand group downwards
					while (r < _rows.Count-1 && _rows[r].IsNode) r++;
				}
				else
				{
					// expand group upwards
					while (r > _rows.Fixed && _rows[r].IsNode) r--;
				}
				if (caption == null)
				{
					// copy group from below group, if new row was inserted 
					if (groupFrom > -1)
					{
						for (int c = groupFrom; c <= groupTo; c++)
							SetData(nrow, c, GetData(r, c), false);
					}
				}
				else
				{
					// formatted caption and put in tree column
					if (!IsBadCol(_tree.Column))
					{
						// The caption is formatted only if it contains {0} and grouping is active,
						// using the groupTo value. For example, "Total {0}" with East gives "Total
						// East". With no valid tree column, no caption is written.
						bool formatItem = caption.IndexOf("{0}") > -1 || caption.IndexOf("{0:") > -1;
						if (formatItem && groupFrom > -1)
							caption = string.Format(caption, GetData(r, groupTo));
						SetData(nrow, _tree.Column, caption, false);
					}
				}
			}

			// done
			return replace ? bot : bot + 1;
		}

		internal int CheckNodeChildren(int row, int level)
		{
			// Returns bit 1 when the neighbouring row on the data side is not a node, and bit 2
			// when this row is a node with a first child. For example, a node that has a child and
			// a data row next to it gives 3.
			int a = 0;
			bool above = _subtotPos == SubtotalPositionEnum.AboveData;
			if (above)
			{
				// When totals are above the data, the last row has no row below it and returns 0.
				if (row >= _rows.Count - 1)
					return 0;
				if (!_rows[row+1].IsNode)
					a |= 1;
			}
			else
			{
				// When totals are below the data, the first scrollable row or any row before it
				// returns 0.
				if (row <= _rows.Fixed)
					return 0;
				if (!_rows[row-1].IsNode)
					a |= 1;
			}
			if (_rows[row].IsNode)
			{
				Node node = _rows[row].Node;
				if (node.GetNode(NodeTypeEnum.FirstChild) != null)
					a |= 2;
			}
			return a;
		}
		#endregion
	}
	#endregion
}
