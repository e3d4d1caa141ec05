/*
 * Holds the outline-tree settings of a grid model and uses them to lay out and draw the tree
 * column and to handle tree navigation keys. Every look-changing setter calls Update. Update picks
 * the user image or the built-in expand/collapse image, widens the indent to fit it, rebuilds the
 * line brush and asks the views to repaint. The drawing helpers turn a node level into a
 * horizontal slot Indent pixels wide. DrawNode combines those slots with the rows' node flags and
 * levels, read in the direction set by the subtotal position, to draw the connecting lines and the
 * symbols.
 */
namespace C1.Win.C1FlexGrid
{
	using System;
	using System.ComponentModel;
	using System.Drawing;
	using C1.Win.C1FlexGrid.Util;
	using C1.Win.C1FlexGrid.Util.Styles;

	//================================================================
	// tree structure
    [TypeConverter(typeof(ExpandableObjectConverter))]
	public class GridTree
	{
		/// <summary>
		/// Grid model whose row collection every method here scans and whose views are told to
		/// repaint.
		/// </summary>
		internal GridModel _grid;
		internal bool _cancel;

		/// <summary>
		/// Width of one outline level in pixels. Update raises it to at least the symbol width, so
		/// a level slot always fits its image.
		/// </summary>
		internal int			_indent;
		internal int			_column;
		internal Size			_imgSize;
		/// <summary>
		/// These are the images actually drawn: the user image when one is set, otherwise the
		/// built-in glyph, as resolved in Update.
		/// </summary>
		internal Image			_imgCollapsed;
		internal Image			_imgExpanded;
		internal Image			_imgCollapsedUser;
		internal Image			_imgExpandedUser;
		/// <summary>
		/// Brush used for all tree lines. Update disposes the old brush and creates a new one from
		/// _lineColor.
		/// </summary>
		internal Brush			_brush;
		internal Color			_lineColor;
		internal TreeStyleFlags _style;

		//================================================================================
		// properties
		public Color LineColor
		{
			get { return _lineColor; }
			set 
			{ 
				if (_lineColor != value)
				{
					_lineColor = value;
					Update(true);
				}
			}
		}
		[DefaultValue(TreeStyleFlags.Simple)]
		public TreeStyleFlags Style
		{
			get { return _style; }
			set 
			{ 
				if (_style != value)
				{
					_style = value;
					Update(true);
				}
			}
		}
		[DefaultValue(-1)]
		public int Column
		{
			get { return _column; }
			set 
			{ 
				if (_column != value)
				{
					_column = value;
					Update(true);
				}
			}
		}
		[DefaultValue(13)]
		public int Indent
		{
			get { return _indent; }
			set 
			{ 
				// Unlike the other setters, this one always calls Update, and Update may raise the
				// value: setting 5 with 9-pixel images leaves 9.
				_indent = value; 
				Update(true); 
			}
		}
		[DefaultValue(null)]
		public Image NodeImageCollapsed
		{
			get { return _imgCollapsedUser; }
			set { _imgCollapsedUser = value; Update(true); }
		}
		[DefaultValue(null)]
		public Image NodeImageExpanded
		{
			get { return _imgExpandedUser; }
			set { _imgExpandedUser = value; Update(true); }
		}

        public void Show(int Level)
        {
            // A negative level becomes int.MaxValue, so every node at level 0 or deeper is
            // expanded and none is collapsed.
            if (Level < 0) Level = int.MaxValue;

            bool redraw = _grid.Redraw;
            // Redraw is turned off during the loop and restored in finally, even if a node change
            // throws.
            _grid.Redraw = false;
            try
            {
                RowCollection rows = _grid._rows;
                for (int i = rows.Fixed; i < rows.Count; i++)
                {
                    if (rows[i].IsNode)
                    {
                        int level = rows[i]._nodeLevel;
                        if (level >= 0 && level <= Level)
                        {
                            Node nd = rows[i].Node;
                            // Nodes shallower than Level are expanded and nodes at Level are
                            // collapsed; deeper nodes keep their state. For example, Show(1) opens
                            // level 0, closes level 1 and leaves level 2 alone.
                            nd.Collapsed = (level == Level) ? true : false;
                        }
                    }
                }
            }
            finally
            {
                _grid.Redraw = redraw;
            }
        }

        public void Sort(int level, SortFlags order, int col1, int col2)
        {
            bool redraw = _grid.Redraw;
            _grid.Redraw = false;
            try
            {
                RowCollection rows = _grid._rows;
                for (int i = rows.Fixed; i < rows.Count; i++)
                {
                    if (rows[i].IsNode)
                    {
                        if (rows[i]._nodeLevel != level)
                            continue;

                        Node nd = rows[i].Node;
                        // One call sorts the whole sibling group. Then i jumps to the last row
                        // under the last sibling, so the loop resumes after the group and never
                        // sorts it twice.
                        Node.SortSiblings(nd, order, col1, col2);
                        nd = nd.GetNode(NodeTypeEnum.LastSibling);
                        i = nd.GetCellRange().r2;
                    }
                }
            }
            finally
            {
                _grid.Redraw = redraw;
            }
        }


	/// <summary>
	/// Returns true when any bit of f is set, so a combined value such as Simple matches either
	/// Lines or Symbols.
	/// </summary>
	internal bool IsFlagSet(TreeStyleFlags f)
	{
		return (_style & f) != 0;
	}

	internal void Update(bool notify)
	{
		// update default images
		_imgCollapsed = _imgCollapsedUser ?? (Image)C1FlexGridBase._glyphs[(int)GlyphEnum.Collapsed];
		_imgExpanded  = _imgExpandedUser  ?? (Image)C1FlexGridBase._glyphs[(int)GlyphEnum.Expanded];

		// adjust symbol width
		_imgSize.Width  = Math.Max(_imgCollapsed.Width,  _imgExpanded.Width);
		_imgSize.Height = Math.Max(_imgCollapsed.Height, _imgExpanded.Height);
		// Keeps each level slot at least as wide as the symbol. GetSymbolRect centers the image
		// inside that slot.
		if (_indent  < _imgSize.Width)
			_indent = _imgSize.Width;

		// create solid brush
		if (_brush != null)
			_brush.Dispose();
		_brush = new SolidBrush(_lineColor);

		// notify object
		if (notify)
			_grid.NotifyViews(GridChangedTypeEnum.RepaintGrid);
	}

    internal void SetIsNode(Row row, bool newVal)
	{
        if (row.IsNode == newVal) return;
        row.SetFlags(RowColFlags.IsNode, newVal);
        // The row collection is marked dirty and updated before the repaint, so it reflects the
        // changed node flag.
        row._coll.SetDirty();
        row._coll.Update();
		_grid.NotifyViews(GridChangedTypeEnum.RepaintGrid);
	}

    internal Node GetNode(Row row)
    {
        if (row.IsNode)
            return new Node(row);

        var rows = _grid._rows;

        // A data row belongs to the nearest node on the subtotal side: above it when subtotals sit
        // above the data, below it otherwise. The result is null if there is no node in that
        // direction.
        if (_grid.SubtotalPosition == SubtotalPositionEnum.AboveData)
        {
            for (int i = row.Index; i >= 0; i--)
            {
                if (rows[i].IsNode) return new Node(rows[i]);
            }
        }
        else
        {
            for (int i = row.Index; i < rows.Count; i++)
            {
                if (rows[i].IsNode) return new Node(rows[i]);
            }
        }

        return null;
    }

	internal Image GetButtonImage(int row)
	{	
		Row r	 = _grid._rows[row];
		if (!r.IsNode) return null;

		// get previous/next row
		Row rowSibling = null;
		// Checks the row next to the node on its data side: the following row when subtotals are
		// above, the preceding row when below. The node gets a symbol only if that row exists and
		// is a data row or a deeper node, so a level-1 node next to another level-1 node gets
		// none.
		bool above = _grid._subtotPos == SubtotalPositionEnum.AboveData;
		if (above && row < _grid._rows.Count-1)
			rowSibling = _grid._rows[row+1];
		if (!above && row > _grid._rows.Fixed)
			rowSibling = _grid._rows[row-1];

		// no sibling, no symbol
		if (rowSibling == null) return null;

		// lower level sibling, no symbol
        if (rowSibling.IsNode && rowSibling._nodeLevel <= r._nodeLevel) return null;

		// collapsed or expanded
        if ((_grid._rows[row]._flags & RowColFlags.Collapsed) == 0)
			return _imgExpanded;
		// When the Collapsed flag is set, the collapsed image is shown; when it is clear, the
		// expanded image is shown.
		return _imgCollapsed;
	}

	internal Rectangle GetButtonRect(Rectangle rc, int level)
	{
		Rectangle rcRes = new Rectangle(0, 0, 0, 0);
		if (level < 0) return rcRes;

		rcRes = rc;
		// Level n occupies the strip from n*_indent to (n+1)*_indent. With indent 13, level 2
		// starts 26 pixels in and is 13 wide. A negative level gives an empty rectangle.
		rcRes.X += level * _indent;
		rcRes.Width = _indent;
		return rcRes;
	}
	internal Rectangle GetSymbolRect(Rectangle rc, int level)
	{
		Rectangle rcRes = new Rectangle(0, 0, 0, 0);
		if (level < 0) return rcRes;

		// Centers the symbol in its level slot. With indent 13, a 9-pixel image and level 1, X is
		// rc.X+13+2; vertical centering works the same way.
		rcRes.X = rc.X + level * _indent + (_indent - _imgSize.Width)/2;
		rcRes.Y = rc.Y + (rc.Height - _imgSize.Height)/2;
		rcRes.Width = _imgSize.Width;
		rcRes.Height = _imgSize.Height;
		return rcRes;
	}

	// get the expanded/collapsed symbols and lines width for the given column
	// columns are zero-based
	internal int TreeWidth(int col)
	{
		if (this.Column != col) return 0;
		if (this.Style == TreeStyleFlags.None) return 0;
        int l = _grid._rows._maxNodeLevel;
        if (l < 0) return 0;
		// Allots one slot per level from 0 to the deepest. A maximum level of 2 with indent 13
		// gives 39 pixels; with no nodes the width is 0.
		return this.Indent * (l + 1);
	}
	// get indentation for a particular cell
	internal int GetCellIndent(int row, int col)
	{
		// fixed cells have no indent
		if (this.Column != col || row < _grid._rows.Fixed)
			return 0;
        Node nd = _grid._rows[row].Node;
		if (nd == null || nd.Level < 0) return 0;
        // Allots one slot more than the level, so the text starts after the node's own symbol
        // slot. Level 0 with indent 13 indents 13.
        return (nd.Level + 1) * this.Indent;
	}

	// draws the "button bar" with the number of levels
	internal void DrawButtonBar(Graphics g, Style s, Rectangle rc, string str, Image img)
	{
		Rectangle rcT;

		// draw level buttons
        int mxLevel = _grid._rows._maxNodeLevel;
		int i;
		// Buttons labelled 1 to maxLevel+1 fill slots 0 to maxLevel, and the "*" button takes the
		// next slot.
		for (i = 0; i <= mxLevel; i++)
		{
			rcT = GetButtonRect(rc, i);
			s.Render(g, rcT, string.Format("{0}", i+1));
		}

		// draw all button
		rcT = GetButtonRect(rc, mxLevel + 1);
		s.Render(g, rcT, "*");

		// adjust rc to draw caption
		int offset = rcT.Right - rc.X;
		// Clamping to Width-1 keeps the caption rectangle at least one pixel wide when the buttons
		// fill the cell.
		if (offset >= rc.Width) offset = rc.Width - 1;
		rc.X += offset;
		rc.Width -= offset;

		s.Render(g, rc, str, img);
		
	}

	// draws symbols and lines within the row area
	internal void DrawNode(C1FlexGridBase view, Graphics g, Rectangle rc, Node nd, int row)	
	{
		// get location for symbol
		int level = nd != null ? nd.Level : -1;
		Rectangle rcSym = GetSymbolRect(rc, level);

		// get mid-point rectangle to determine where the lines should end
		// (needed even when hiding symbols)
		if (this.IsFlagSet(TreeStyleFlags.Lines))
		{
            var rows = _grid._rows;
            bool isNodeRow = rows[row].IsNode;
            bool collapsed = isNodeRow && rows[row].Node.Collapsed;
            bool level0 = level <= 0;
			bool leaf = IsFlagSet(TreeStyleFlags.Leaf);
			bool aboveData = _grid.SubtotalPosition == SubtotalPositionEnum.AboveData;
			// hasChild uses bit 2 of the result, and also bit 1 when leaf lines are shown.
			int cc = view.CheckNodeChildren(row, Column, level);
			bool hasChild	= (cc & 2) != 0 || (leaf && (cc & 1) != 0);

			// pt is the symbol center, and pt2 lies half an indent to its right, where a leaf line
			// ends.
			Point 
				pt  = new Point(rcSym.X + rcSym.Width/2, rcSym.Y + rcSym.Height/2),
				pt1 = pt,
				pt2 = new Point(pt.X + _indent/2, pt.Y);

			// is this a subtotal node?
			if (isNodeRow && !level0)
			{
				pt1.X -= _indent;
				g.FillRectangle(_brush, pt1.X, pt1.Y, pt.X-pt1.X, 1);

				if (aboveData)
					g.FillRectangle(_brush, pt1.X, rc.Y, 1, pt1.Y - rc.Y);
				else
					g.FillRectangle(_brush, pt1.X, pt1.Y, 1, rc.Bottom - pt1.Y);
			}
			else if (!isNodeRow)
			{
				// data row, draw line to the cell
				if (leaf)
				{
					g.FillRectangle(_brush, pt1.X, pt1.Y, pt2.X - pt1.X, 1);
				}
			}
			// Draws the vertical line through the symbol center. For a leaf data row it runs to
			// the parent-side edge, and for an expanded row with children it runs to the
			// child-side edge. A collapsed or childless node row gets a zero-height line.
			if (isNodeRow || leaf)
			{
				// vertical line behind symbol
				pt1 = pt2 = pt;
				if (aboveData)
				{
					if (!isNodeRow) pt1.Y = rc.Y;
					if (!collapsed && hasChild)
						pt2.Y = rc.Bottom;
				}
				else
				{
					if (!isNodeRow)	pt2.Y = rc.Bottom;
					if (!collapsed && hasChild)
						pt1.Y = rc.Y;
				}

				g.FillRectangle(_brush, pt1.X, pt1.Y, 1, pt2.Y - pt1.Y);
			}

			// vertical lines in parent rows
			int mxNextChild = 10000;
			if (aboveData)
			{
				for (int r = row+1; r < rows.Count; r++)
				{
					if (!rows[r].IsNode) continue;
					int l = rows[r]._nodeLevel;
					if (l <= 0) break;
					if (l >= mxNextChild || l > level + 1) continue;
					// A node row draws only levels up to its own, while a data row also draws
					// level+1.
					if (!isNodeRow || l <= level)
					{
						// With indent 13 and 9-pixel images, l = 2 gives rc.X+19, the same x as
						// the symbol center of a level-1 node.
						int x = rc.X + l * _indent - _indent/2 - 1;
						g.FillRectangle(_brush, x, rc.Y, 1, rc.Height);
						mxNextChild = l;
					}
				}
			}
			else
			{
				for (int r = row - 1; r >= rows.Fixed; r--)
				{
					if (!rows[r].IsNode) continue;
					int l = rows[r]._nodeLevel;
					if (l <= 0) break;
					if (l >= mxNextChild || l > level + 1) continue;
					if (!isNodeRow || l <= level)
					{
						int x = rc.X + l * _indent - _indent/2 - 1;
						g.FillRectangle(_brush, x, rc.Y, 1, rc.Height);
						mxNextChild = l;
					}
				}
			}
		}

		// draw node expansion indicators
		if (this.IsFlagSet(TreeStyleFlags.Symbols))
		{
            // Symbols are drawn after the lines, so they cover the line ends.
            Image img = GetButtonImage(row);
			if (img != null)
                C1FlexGridBase._glyphStyle.Render(g, rcSym, img);
		}
	}

	// handle ctrl+keyleft/right when a cell has focus AND the TreeStyle contains Button
	internal int HandleKey(int row, MoveCursorEnum key)
	{
		// check if the key notification should go here:
		// valid column, buttons shown, row is a node, row has Node
		if (_grid.IsBadCol(this.Column) || !this.IsFlagSet(TreeStyleFlags.Symbols))
			return row;
		// Returns the row to move to. A non-node row, a negative level, a bad tree column or
		// hidden symbols leave the row unchanged.
		var r = _grid._rows[row];
		if (!r.IsNode) return row;
		Node nd = r.Node;
		if (nd.Level < 0) return row;

		// handle key
		if (key == MoveCursorEnum.CellLeft)
		{
			// collapse current node
			if (!nd.Collapsed)
			{
				// If the node actually collapses, the cursor stays on it. If it was already
				// collapsed or the change did not hold, the cursor moves to the parent node, when
				// there is one.
				nd.Collapsed = true;
				if (nd.Collapsed)
					return row;
			}

			// then go to parent node
			nd = nd.GetNode(NodeTypeEnum.Parent);
			if (nd != null)
				row = nd.Row.Index;

			// and return result
			return row;
		}
		if (key == MoveCursorEnum.CellRight)
		{
			// expand current node
			if (nd.Collapsed)
			{
				// If the node actually expands, the cursor stays on it. Otherwise the cursor moves
				// to the first child node, when there is one.
				nd.Collapsed = false;
				if (!nd.Collapsed)
					return row;
			}

			// then go to child node
			nd = nd.GetNode(NodeTypeEnum.FirstChild);
			if (nd != null)
				row = nd.Row.Index;

			// and return result
			return row;
		}

		// not handled, just return passed-in value
		return row;
	}
}
}
