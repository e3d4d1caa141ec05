using System;
using System.Collections;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Represents the collection of <see cref="Column"/> objects in a grid.
	/// </summary>
	public class ColumnCollection : RowColCollection
	{
		/// <summary>
		/// Next unused data index: cell data is stored by data index, so a new column never
		/// reuses the index of a removed one.
		/// </summary>
		internal int _nextDataIndex;

		//------------------------------------------------------------------------------
		internal ColumnCollection(GridModel grid, int count, int fixedCount, int defaultSize)
		{
			_grid = grid;
			_items = new ArrayList(count);
			for (int i = 0; i < count; i++)
				_items.Add(new Column(this, _nextDataIndex++));
			_fixed = fixedCount;
			_defaultSize = defaultSize;
			SetDirty();
		}

		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the <see cref="Column"/> at a given index.
		/// </summary>
		public new Column this[int index]
		{
			get { return (Column)_items[index]; }
		}

		/// <summary>
		/// Gets the column with a given <see cref="Column.Name"/>, or null if there is none.
		/// </summary>
		public Column this[string name]
		{
			get
			{
				foreach (Column col in _items)
				{
					if (col.Name == name)
						return col;
				}
				return null;
			}
		}

		/// <summary>
		/// Gets or sets the number of columns; new columns are added at the end, extra columns
		/// are removed from the end.
		/// </summary>
		public override int Count
		{
			get { return _items.Count; }
			set
			{
				if (value == _items.Count)
					return;
				while (_items.Count < value)
					_items.Add(new Column(this, _nextDataIndex++));
				for (int i = _items.Count - 1; i >= value; i--)
					RemoveItem(i);
				SetDirty();
				NotifyViews(GridChangedTypeEnum.LayoutChanged);
			}
		}

		/// <summary>
		/// Removes the column at a given position.
		/// </summary>
		public void Remove(int index)
		{
			RemoveItem(index);
			SetDirty();
			_grid._selHandler.Validate();
			NotifyViews(GridChangedTypeEnum.ColRemoved, -1, index);
		}

		/// <summary>
		/// Moves a column to a new position and repaints the grid.
		/// </summary>
		public override void Move(int indexOld, int indexNew)
		{
			base.Move(indexOld, indexNew);
			NotifyViews(GridChangedTypeEnum.ColMoved);
		}

		/// <summary>
		/// Moves one or more columns to a new position and repaints the grid.
		/// </summary>
		public override void MoveRange(int index, int count, int indexNew)
		{
			base.MoveRange(index, count, indexNew);
			NotifyViews(GridChangedTypeEnum.ColMoved);
		}

		//------------------------------------------------------------------------------
		void RemoveItem(int index)
		{
			this[index].Detach();
			_items.RemoveAt(index);
		}
	}
}
