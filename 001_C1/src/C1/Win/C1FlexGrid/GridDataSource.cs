using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Text;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Connects a grid model to a bound data source: a DataTable, DataView, DataSet (with a
	/// DataMember) or an IList of objects whose properties become the columns.
	/// </summary>
	internal class GridDataSource
	{
		internal GridModel _grid;
		internal C1FlexGridBase _view;						// view that set the binding (gets the refresh events)
		internal object _dataSource;						// object given as DataSource
		internal string _dataMember = "";					// member of the source holding the list
		internal IList _list;								// bound list, null when not bound
		internal PropertyDescriptorCollection _props;		// item properties, one per bound column
		internal IEditableObject _editItem;					// item with a pending edit

		//------------------------------------------------------------------------------
		internal GridDataSource(GridModel grid)
		{
			_grid = grid;
		}

		#region binding
		//------------------------------------------------------------------------------
		internal bool IsDataBound()
		{
			return _list != null;
		}
		//------------------------------------------------------------------------------
		internal object GetDataSource()
		{
			return _dataSource;
		}
		internal void SetDataSource(C1FlexGridBase view, object dataSource)
		{
			SetDataBinding(view, dataSource, _dataMember);
		}
		//------------------------------------------------------------------------------
		internal BindingMemberInfo GetDataMember()
		{
			return new BindingMemberInfo(_dataMember);
		}
		internal void SetDataMember(C1FlexGridBase view, string dataMember)
		{
			SetDataBinding(view, _dataSource, dataMember);
		}
		//------------------------------------------------------------------------------
		internal void SetDataBinding(C1FlexGridBase view, object dataSource, string dataMember)
		{
			// detach from the old list
			OnLostFocus();
			if (_list is IBindingList)
				((IBindingList)_list).ListChanged -= new ListChangedEventHandler(OnListChanged);
			_view = view;
			_dataSource = dataSource;
			_dataMember = (dataMember == null) ? "" : dataMember;

			// a list source (DataTable, DataSet) gives its list; a member picks a list inside it
			_list = (dataSource is IListSource) ? ((IListSource)dataSource).GetList() : dataSource as IList;
			if (_list is ITypedList && _dataMember.Length > 0 && _list.Count > 0)
			{
				PropertyDescriptor pd = ((ITypedList)_list).GetItemProperties(null).Find(_dataMember, true);
				_list = (pd == null) ? null : pd.GetValue(_list[0]) as IList;
			}
			if (_list is IBindingList)
				((IBindingList)_list).ListChanged += new ListChangedEventHandler(OnListChanged);

			// unbinding keeps the layout; binding builds columns and rows from the list
			_props = null;
			if (_list != null)
			{
				Refresh(true, new ListChangedEventArgs(ListChangedType.Reset, -1));
				// a new binding puts the cursor on the first data cell, raising the selection events
				if (_grid._rows.Count > _grid._rows.Fixed && _grid._cols.Count > _grid._cols.Fixed)
					_grid._selHandler.Select(view, new CellRange(_grid, _grid._rows.Fixed, _grid._cols.Fixed), false);
			}
			else
				_grid.NotifyViews(GridChangedTypeEnum.GridChanged);
		}
		//------------------------------------------------------------------------------
		internal void RefreshData(C1FlexGridBase view, bool force)
		{
			if (view != null) _view = view;
			if (_list != null)
				Refresh(force, new ListChangedEventArgs(ListChangedType.Reset, -1));
		}
		// list changes: a changed item repaints, anything else reloads rows (and columns when
		// the item properties changed)
		void OnListChanged(object sender, ListChangedEventArgs e)
		{
			if (e.ListChangedType == ListChangedType.ItemChanged)
			{
				_grid.NotifyViews(GridChangedTypeEnum.RepaintGrid);
				return;
			}
			bool schema = e.ListChangedType == ListChangedType.PropertyDescriptorAdded ||
				e.ListChangedType == ListChangedType.PropertyDescriptorDeleted ||
				e.ListChangedType == ListChangedType.PropertyDescriptorChanged;
			Refresh(schema, e);
		}
		// builds the bound columns after the fixed ones (when forced or the properties changed),
		// sets the row count to the fixed rows plus the list items
		void Refresh(bool force, ListChangedEventArgs e)
		{
			PropertyDescriptorCollection props = (_list is ITypedList)
				? ((ITypedList)_list).GetItemProperties(null)
				: (_list.Count > 0 ? TypeDescriptor.GetProperties(_list[0]) : PropertyDescriptorCollection.Empty);
			bool cols = force || _props == null || !SameProperties(props, _props);
			_props = props;
			if (cols)
			{
				ColumnCollection cc = _grid._cols;
				int fixedCols = cc.Fixed;
				cc.Count = fixedCols + props.Count;
				for (int i = 0; i < props.Count; i++)
				{
					Column col = cc[fixedCols + i];
					col.Name = props[i].Name;
					col.DataType = props[i].PropertyType;
					col.Caption = props[i].Name;
				}
			}
			_grid._rows.Count = _grid._rows.Fixed + _list.Count;
			_grid.NotifyViews(GridChangedTypeEnum.GridChanged);
			UpdateSortGlyph();

			if (_view != null)
			{
				if (cols && _view._autoResize)
					_view.AutoSizeCols();
				_view.OnDataRefresh(e);
			}
		}
		static bool SameProperties(PropertyDescriptorCollection a, PropertyDescriptorCollection b)
		{
			if (a.Count != b.Count) return false;
			for (int i = 0; i < a.Count; i++)
			{
				if (a[i].Name != b[i].Name || a[i].PropertyType != b[i].PropertyType)
					return false;
			}
			return true;
		}
		//------------------------------------------------------------------------------
		internal void ThrowInvalidAction()
		{
			throw new InvalidOperationException("Operation not supported while the grid is bound to a data source.");
		}
		#endregion

		#region data
		//------------------------------------------------------------------------------
		// bound column's property (by column name), null for a column with none
		PropertyDescriptor GetProperty(int col)
		{
			return _props.Find(_grid._cols[col].Name, false);
		}
		internal int ColumnIndex(string name)
		{
			PropertyDescriptor pd = (_props == null) ? null : _props.Find(name, false);
			return (pd == null) ? -1 : _props.IndexOf(pd);
		}
		//------------------------------------------------------------------------------
		internal object GetData(int row, int col)
		{
			PropertyDescriptor pd = GetProperty(col);
			int index = row - _grid._rows.Fixed;
			if (pd == null || index >= _list.Count)
				return null;
			object value = pd.GetValue(_list[index]);
			return (value is DBNull) ? null : value;
		}
		//------------------------------------------------------------------------------
		internal bool SetData(int row, int col, object data)
		{
			PropertyDescriptor pd = GetProperty(col);
			int index = row - _grid._rows.Fixed;
			if (pd == null || pd.IsReadOnly || index >= _list.Count)
				return false;

			// coerce to the property's type; null clears the value
			object value = data;
			if (data != null)
			{
				value = Util.Types.Coerce(data, pd.PropertyType);
				if (value == null)
					return false;
			}
			else if (_list is DataView)
			{
				value = DBNull.Value;
			}
			object item = _list[index];
			try
			{
				pd.SetValue(item, value);
			}
			catch
			{
				// the source refused the value (constraint, type): reported as a failed set
				return false;
			}

			// a pending row edit is committed when another item is edited or focus leaves
			if (_editItem != null && _editItem != item)
				_editItem.EndEdit();
			_editItem = item as IEditableObject;
			return true;
		}
		//------------------------------------------------------------------------------
		internal string ConvertToString(object value, int col)
		{
			// values of enum columns kept as numbers show the enum member's name
			try
			{
				return Enum.ToObject(_grid._cols[col].DataType, value).ToString();
			}
			catch
			{
				return value.ToString();
			}
		}
		//------------------------------------------------------------------------------
		internal void OnLostFocus()
		{
			if (_editItem != null)
			{
				_editItem.EndEdit();
				_editItem = null;
			}
		}
		#endregion

		#region sorting
		//------------------------------------------------------------------------------
		// sorts the bound view: a DataView by all the columns from col1 to col2, another
		// sortable IBindingList by col2 only
		internal void Sort(SortFlags order, int col1, int col2)
		{
			OnLostFocus();
			if (col1 > col2)
			{
				int c = col1;
				col1 = col2;
				col2 = c;
			}
			StringBuilder sb = new StringBuilder();
			for (int c = col1; c <= col2; c++)
			{
				SortFlags flags = ((order & SortFlags.UseColSort) != 0) ? _grid._cols[c].Sort : order;
				PropertyDescriptor pd = GetProperty(c);
				if (pd == null || (flags & (SortFlags.Ascending | SortFlags.Descending)) == 0)
					continue;
				bool desc = (flags & SortFlags.Descending) != 0;
				if (_list is DataView)
				{
					if (sb.Length > 0) sb.Append(", ");
					sb.Append("[").Append(pd.Name).Append(desc ? "] DESC" : "] ASC");
				}
				else if (c == col2 && _list is IBindingList && ((IBindingList)_list).SupportsSorting)
				{
					((IBindingList)_list).ApplySort(pd, desc ? ListSortDirection.Descending : ListSortDirection.Ascending);
				}
			}
			if (_list is DataView)
				((DataView)_list).Sort = sb.ToString();
			UpdateSortGlyph();
		}
		//------------------------------------------------------------------------------
		// shows the sort glyph on the first column the bound view is sorted by
		internal void UpdateSortGlyph()
		{
			string name = null;
			SortFlags order = SortFlags.None;
			if (_list is DataView)
			{
				string sort = ((DataView)_list).Sort;
				if (sort != null && sort.Length > 0)
				{
					string first = sort.Split(',')[0].Trim();
					order = first.ToUpper().EndsWith(" DESC") ? SortFlags.Descending : SortFlags.Ascending;
					int space = first.LastIndexOf(' ');
					if (space > 0 && (first.ToUpper().EndsWith(" DESC") || first.ToUpper().EndsWith(" ASC")))
						first = first.Substring(0, space).Trim();
					name = first.Trim('[', ']');
				}
			}
			else if (_list is IBindingList && ((IBindingList)_list).SupportsSorting && ((IBindingList)_list).IsSorted)
			{
				IBindingList bl = (IBindingList)_list;
				name = bl.SortProperty.Name;
				order = (bl.SortDirection == ListSortDirection.Descending) ? SortFlags.Descending : SortFlags.Ascending;
			}

			// find the column showing that property
			int col = -1;
			for (int c = _grid._cols.Fixed; name != null && c < _grid._cols.Count; c++)
			{
				if (string.Compare(_grid._cols[c].Name, name, true) == 0)
				{
					col = c;
					break;
				}
			}
			_grid.ShowSortAt(order, col);
		}
		#endregion
	}
}
