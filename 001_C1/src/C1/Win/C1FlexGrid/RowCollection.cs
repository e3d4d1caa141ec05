using System;
using System.Collections;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Represents the collection of <see cref="Row"/> objects in a grid.
	/// </summary>
	public class RowCollection : RowColCollection
	{
		/// <summary>
		/// Highest node level, set by Update; below 0 when there are no nodes.
		/// </summary>
		internal int _maxNodeLevel = -1;

		//------------------------------------------------------------------------------
		internal RowCollection(GridModel grid, int count, int fixedCount, int defaultSize)
		{
			_grid = grid;
			_items = new ArrayList(count);
			for (int i = 0; i < count; i++)
				_items.Add(new Row(this));
			_fixed = fixedCount;
			_defaultSize = defaultSize;
			SetDirty();
		}

		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the <see cref="Row"/> at a given index.
		/// </summary>
		public new Row this[int index]
		{
			get { return (Row)_items[index]; }
		}

		/// <summary>
		/// Gets or sets the number of rows; new rows are added at the end, extra rows are removed
		/// from the end.
		/// </summary>
		public override int Count
		{
			get { return _items.Count; }
			set
			{
				if (value == _items.Count)
					return;
				while (_items.Count < value)
					_items.Add(new Row(this));
				for (int i = _items.Count - 1; i >= value; i--)
					RemoveItem(i);
				SetDirty();
				NotifyViews(GridChangedTypeEnum.LayoutChanged);
			}
		}

		/// <summary>
		/// Inserts a new row at a given position.
		/// </summary>
		public Row Insert(int index)
		{
			return InsertInternal(index, true, false);
		}

		/// <summary>
		/// Removes the row at a given position.
		/// </summary>
		public void Remove(int index)
		{
			RemoveInternal(index, true);
		}

		/// <summary>
		/// Moves a row to a new position and repaints the grid.
		/// </summary>
		public override void Move(int indexOld, int indexNew)
		{
			base.Move(indexOld, indexNew);
			NotifyViews(GridChangedTypeEnum.RowMoved);
		}

		/// <summary>
		/// Moves one or more rows to a new position and repaints the grid.
		/// </summary>
		public override void MoveRange(int index, int count, int indexNew)
		{
			base.MoveRange(index, count, indexNew);
			NotifyViews(GridChangedTypeEnum.RowMoved);
		}

		//------------------------------------------------------------------------------
		// node = true makes the new row a node (subtotal row)
		internal Row InsertInternal(int index, bool notify, bool node)
		{
			Row row = new Row(this);
			if (node)
				row.SetFlags(RowColFlags.IsNode, true);
			_items.Insert(index, row);
			SetDirty();
			if (notify)
				NotifyViews(GridChangedTypeEnum.RowAdded, index, -1);
			return row;
		}
		internal void RemoveInternal(int index, bool notify)
		{
			RemoveItem(index);
			SetDirty();
			_grid._selHandler.Validate();
			if (notify)
				NotifyViews(GridChangedTypeEnum.RowRemoved, index, -1);
		}
		void RemoveItem(int index)
		{
			this[index].Detach();
			_items.RemoveAt(index);
		}

		/// <summary>
		/// Assigns each row its index, data index and offset, and finds the last visible row and
		/// the highest node level. Row.Index calls this, so it must not read Row.Index itself.
		/// </summary>
		internal override void Update()
		{
			if (!_dirty)
				return;
			_dirty = false;

			int offset = 0, dataIndex = 0;
			_lastVisible = -1;
			_maxNodeLevel = -1;
			for (int i = 0; i < _items.Count; i++)
			{
				Row row = (Row)_items[i];
				row._index = i;
				row._offset = offset;
				if (row.IsNode)
				{
					// nodes have no row in the data source
					row._dataIndex = -1;
					if (row._nodeLevel > _maxNodeLevel)
						_maxNodeLevel = row._nodeLevel;
				}
				else
				{
					row._dataIndex = (i < _fixed) ? -1 : dataIndex++;
				}
				if ((row._flags & RowColFlags.Hidden) == 0)
				{
					offset += row.SizeDisplay;
					_lastVisible = i;
				}
			}
		}
	}
}
