using System;
using System.Collections;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Represents a node (outline row) in the grid's tree. A node owns the rows that follow it
	/// (subtotals above the data) or precede it (subtotals below the data) up to the next node
	/// of the same or a lower level.
	/// </summary>
	public class Node
	{
		internal Row _row;

		//------------------------------------------------------------------------------
		internal Node(Row row)
		{
			_row = row;
		}

		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the <see cref="Row"/> of the node.
		/// </summary>
		public Row Row
		{
			get { return _row; }
		}

		/// <summary>
		/// Gets the outline level of the node (-1 for a grand total).
		/// </summary>
		public int Level
		{
			get { return _row._nodeLevel; }
		}

		/// <summary>
		/// Gets or sets whether the node is collapsed (its child rows hidden). Raises
		/// BeforeCollapse, which can cancel the change, and AfterCollapse.
		/// </summary>
		public bool Collapsed
		{
			get { return (_row._flags & RowColFlags.Collapsed) != 0; }
			set
			{
				if (Collapsed == value || _row._coll == null)
					return;

				GridModel grid = _row._coll._grid;
				int row = _row.Index;
				grid._tree._cancel = false;
				grid.NotifyViews(GridChangedTypeEnum.BeforeCollapse, row, -1);
				if (grid._tree._cancel)
					return;

				_row.SetFlags(RowColFlags.Collapsed, value);

				// hide the children, or show them except those under collapsed child nodes
				int top, bot;
				GetBlock(out top, out bot);
				SetHidden(top, bot, value);
				if (!value)
				{
					RowCollection rows = grid._rows;
					for (int r = top; r <= bot; r++)
					{
						if (r != row && rows[r].IsNode && rows[r].Node.Collapsed)
						{
							int t, b;
							rows[r].Node.GetBlock(out t, out b);
							rows[r].Node.SetHidden(t, b, true);
						}
					}
				}
				_row.SetDirty();

				grid.NotifyViews(GridChangedTypeEnum.AfterCollapse, row, -1);
			}
		}

		/// <summary>
		/// Gets a node related to this one, or null if there is none.
		/// </summary>
		public Node GetNode(NodeTypeEnum type)
		{
			Node nd;
			switch (type)
			{
				case NodeTypeEnum.Root:
					nd = this;
					for (Node p = nd.GetNode(NodeTypeEnum.Parent); p != null; p = p.GetNode(NodeTypeEnum.Parent))
						nd = p;
					return nd;

				case NodeTypeEnum.Parent:
				{
					RowCollection rows = _row._coll._grid._rows;
					int step = AboveData ? -1 : 1;
					for (int r = _row.Index + step; r >= rows.Fixed && r < rows.Count; r += step)
					{
						if (rows[r].IsNode && rows[r]._nodeLevel < Level)
							return new Node(rows[r]);
					}
					return null;
				}

				case NodeTypeEnum.FirstChild:
				case NodeTypeEnum.LastChild:
				{
					ArrayList list = GetChildren();
					if (list.Count == 0) return null;
					return new Node((Row)list[type == NodeTypeEnum.FirstChild ? 0 : list.Count - 1]);
				}
			}

			// siblings
			ArrayList sib = GetSiblings();
			int i = sib.IndexOf(_row);
			switch (type)
			{
				case NodeTypeEnum.FirstSibling:		i = 0; break;
				case NodeTypeEnum.LastSibling:		i = sib.Count - 1; break;
				case NodeTypeEnum.NextSibling:		i++; break;
				case NodeTypeEnum.PreviousSibling:	i--; break;
			}
			return (i < 0 || i >= sib.Count) ? null : new Node((Row)sib[i]);
		}

		/// <summary>
		/// Gets the range of rows that make up the node: the node row and its children.
		/// </summary>
		public CellRange GetCellRange()
		{
			int top, bot;
			GetBlock(out top, out bot);
			GridModel grid = _row._coll._grid;
			return new CellRange(grid, top, 0, bot, grid._cols.Count - 1);
		}

		/// <summary>
		/// Sorts a node and its siblings (each with its child rows) by the values of the node
		/// rows in columns col1 to col2.
		/// </summary>
		public static void SortSiblings(Node node, SortFlags order, int col1, int col2)
		{
			GridModel grid = node._row._coll._grid;
			RowCollection rows = grid._rows;
			ArrayList sib = node.GetSiblings();
			if (sib.Count < 2) return;

			// cut the siblings' blocks out of the row list
			ArrayList blocks = new ArrayList();
			int start = int.MaxValue, end = -1;
			foreach (Row r in sib)
			{
				int t, b;
				r.Node.GetBlock(out t, out b);
				start = Math.Min(start, t);
				end = Math.Max(end, b);
				blocks.Add(new ArrayList(rows._items.GetRange(t, b - t + 1)));
			}

			// sort the node rows, then put each block back in the new order
			ArrayList sorted = new ArrayList(sib);
			sorted.Sort(new GridRowComparer(grid, order, col1, col2));
			ArrayList items = new ArrayList();
			foreach (Row r in sorted)
				items.AddRange((ArrayList)blocks[sib.IndexOf(r)]);
			for (int i = 0; i < items.Count; i++)
				rows._items[start + i] = items[i];
			rows.SetDirty();
			grid.NotifyViews(GridChangedTypeEnum.RowMoved);
		}

		//------------------------------------------------------------------------------
		bool AboveData
		{
			get { return _row._coll._grid._subtotPos == SubtotalPositionEnum.AboveData; }
		}
		// first and last row of the node's block
		internal void GetBlock(out int top, out int bot)
		{
			RowCollection rows = _row._coll._grid._rows;
			int row = _row.Index;
			int step = AboveData ? 1 : -1;
			int r = row + step;
			while (r >= rows.Fixed && r < rows.Count && !(rows[r].IsNode && rows[r]._nodeLevel <= Level))
				r += step;
			top = AboveData ? row : r + 1;
			bot = AboveData ? r - 1 : row;
		}
		// hides or shows the rows of the block other than the node row
		void SetHidden(int top, int bot, bool hidden)
		{
			RowCollection rows = _row._coll._grid._rows;
			for (int r = top; r <= bot; r++)
			{
				if (rows[r] != _row)
					rows[r].SetFlags(RowColFlags.Hidden, hidden);
			}
		}
		// child node rows: the nodes of the lowest level found inside the block
		ArrayList GetChildren()
		{
			RowCollection rows = _row._coll._grid._rows;
			int top, bot, level = int.MaxValue;
			GetBlock(out top, out bot);
			for (int r = top; r <= bot; r++)
			{
				if (rows[r] != _row && rows[r].IsNode)
					level = Math.Min(level, rows[r]._nodeLevel);
			}
			return NodesOfLevel(top, bot, level);
		}
		// sibling node rows (this one included): the nodes of this level inside the parent's
		// block, or inside the grid for top-level nodes
		ArrayList GetSiblings()
		{
			RowCollection rows = _row._coll._grid._rows;
			int top = rows.Fixed, bot = rows.Count - 1;
			Node parent = GetNode(NodeTypeEnum.Parent);
			if (parent != null)
				parent.GetBlock(out top, out bot);
			return NodesOfLevel(top, bot, Level);
		}
		ArrayList NodesOfLevel(int top, int bot, int level)
		{
			RowCollection rows = _row._coll._grid._rows;
			ArrayList list = new ArrayList();
			for (int r = top; r <= bot; r++)
			{
				if (rows[r].IsNode && rows[r]._nodeLevel == level)
					list.Add(rows[r]);
			}
			return list;
		}
	}
}
