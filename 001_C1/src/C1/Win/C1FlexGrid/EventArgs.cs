using System;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the GridChanged event: what changed and the cells involved (-1 for none).
	/// </summary>
	public class GridChangedEventArgs : EventArgs
	{
		/// <summary>The kind of change.</summary>
		public readonly GridChangedTypeEnum GridChangedType;
		/// <summary>The rows and columns involved.</summary>
		public readonly int r1, c1, r2, c2;

		internal GridChangedEventArgs(GridChangedTypeEnum type, int r1, int c1, int r2, int c2)
		{
			GridChangedType = type;
			this.r1 = r1;
			this.c1 = c1;
			this.r2 = r2;
			this.c2 = c2;
		}
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for events about a row or a column (-1 for the other one); can be cancelled.
	/// </summary>
	public class RowColEventArgs : EventArgs
	{
		int		_row, _col;
		bool	_cancel;

		/// <summary>Initializes a new instance for a row and a column.</summary>
		public RowColEventArgs(int row, int col)
		{
			_row = row;
			_col = col;
		}
		/// <summary>Gets the row index.</summary>
		public int Row			{ get { return _row; } }
		/// <summary>Gets the column index.</summary>
		public int Col			{ get { return _col; } }
		/// <summary>Gets or sets whether the action should be cancelled.</summary>
		public bool Cancel		{ get { return _cancel; } set { _cancel = value; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for selection and scrolling events: the range before and after; can be cancelled.
	/// </summary>
	public class RangeEventArgs : EventArgs
	{
		CellRange	_old, _new;
		bool		_cancel;

		/// <summary>Initializes a new instance with the old and new ranges.</summary>
		public RangeEventArgs(CellRange rgOld, CellRange rgNew)
		{
			_old = rgOld;
			_new = rgNew;
		}
		/// <summary>Gets the range before the change.</summary>
		public CellRange OldRange	{ get { return _old; } }
		/// <summary>Gets the range after the change.</summary>
		public CellRange NewRange	{ get { return _new; } }
		/// <summary>Gets or sets whether the change should be cancelled.</summary>
		public bool Cancel			{ get { return _cancel; } set { _cancel = value; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the row and column dragging events.
	/// </summary>
	public class DragRowColEventArgs : EventArgs
	{
		int		_row, _col;
		bool	_cancel;

		/// <summary>Initializes a new instance for a row or a column (-1 for the other).</summary>
		public DragRowColEventArgs(int row, int col)
		{
			_row = row;
			_col = col;
		}
		/// <summary>Gets the row being dragged (-1 for columns).</summary>
		public int Row			{ get { return _row; } }
		/// <summary>Gets the column being dragged (-1 for rows).</summary>
		public int Col			{ get { return _col; } }
		/// <summary>Gets or sets whether the drag should be cancelled.</summary>
		public bool Cancel		{ get { return _cancel; } set { _cancel = value; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the BeforeSort and AfterSort events.
	/// </summary>
	public class SortColEventArgs : EventArgs
	{
		int			_col;
		SortFlags	_order;
		bool		_cancel, _handled;

		/// <summary>Initializes a new instance for a column and a sort order.</summary>
		public SortColEventArgs(int col, SortFlags order)
		{
			_col = col;
			_order = order;
		}
		/// <summary>Gets the column being sorted.</summary>
		public int Col				{ get { return _col; } }
		/// <summary>Gets or sets the sort order.</summary>
		public SortFlags Order		{ get { return _order; } set { _order = value; } }
		/// <summary>Gets or sets whether the sort should be cancelled.</summary>
		public bool Cancel			{ get { return _cancel; } set { _cancel = value; } }
		/// <summary>Gets or sets whether the handler sorted the data itself.</summary>
		public bool Handled			{ get { return _handled; } set { _handled = value; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the GridError event.
	/// </summary>
	public class GridErrorEventArgs : EventArgs
	{
		int			_row, _col;
		Exception	_exception;
		bool		_handled;

		/// <summary>Initializes a new instance for a cell and an exception.</summary>
		public GridErrorEventArgs(int row, int col, Exception exception, bool handled)
		{
			_row = row;
			_col = col;
			_exception = exception;
			_handled = handled;
		}
		/// <summary>Gets the row of the error.</summary>
		public int Row					{ get { return _row; } }
		/// <summary>Gets the column of the error.</summary>
		public int Col					{ get { return _col; } }
		/// <summary>Gets the exception.</summary>
		public Exception Exception		{ get { return _exception; } }
		/// <summary>Gets or sets whether the error is handled (not thrown).</summary>
		public bool Handled				{ get { return _handled; } set { _handled = value; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the KeyDownEdit and KeyUpEdit events.
	/// </summary>
	public class KeyEditEventArgs : KeyEventArgs
	{
		int _row, _col;

		/// <summary>Initializes a new instance for a cell and a key.</summary>
		public KeyEditEventArgs(int row, int col, KeyEventArgs e) : base(e.KeyData)
		{
			_row = row;
			_col = col;
		}
		/// <summary>Gets the row being edited.</summary>
		public int Row	{ get { return _row; } }
		/// <summary>Gets the column being edited.</summary>
		public int Col	{ get { return _col; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the KeyPressEdit event.
	/// </summary>
	public class KeyPressEditEventArgs : KeyPressEventArgs
	{
		int _row, _col;

		/// <summary>Initializes a new instance for a cell and a key.</summary>
		public KeyPressEditEventArgs(int row, int col, KeyPressEventArgs e) : base(e.KeyChar)
		{
			_row = row;
			_col = col;
		}
		/// <summary>Gets the row being edited.</summary>
		public int Row	{ get { return _row; } }
		/// <summary>Gets the column being edited.</summary>
		public int Col	{ get { return _col; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the ValidateEdit event.
	/// </summary>
	public class ValidateEditEventArgs : RowColEventArgs
	{
		CheckEnum _checkbox;

		/// <summary>Initializes a new instance for a cell and its new check box state.</summary>
		public ValidateEditEventArgs(int row, int col, CheckEnum checkbox) : base(row, col)
		{
			_checkbox = checkbox;
		}
		/// <summary>Gets the new check box state of the cell.</summary>
		public CheckEnum Checkbox	{ get { return _checkbox; } }
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the OwnerDrawCell event. Changing Style, Text or Image makes the grid draw the
	/// cell with the new values unless Handled is set.
	/// </summary>
	public class OwnerDrawCellEventArgs : EventArgs
	{
		C1FlexGridBase	_view;
		Graphics		_graphics;
		int				_row, _col;
		CellStyle		_style;
		Rectangle		_bounds;
		string			_text;
		Image			_image;
		bool			_handled;
		internal bool	_dirty;

		/// <summary>Initializes a new instance for a cell being drawn.</summary>
		public OwnerDrawCellEventArgs(C1FlexGridBase view, Graphics g, int row, int col, CellStyle style, Rectangle rc, string text, Image img)
		{
			_view = view;
			_graphics = g;
			_row = row;
			_col = col;
			_style = style;
			_bounds = rc;
			_text = text;
			_image = img;
		}
		/// <summary>Gets the graphics to draw on.</summary>
		public Graphics Graphics	{ get { return _graphics; } }
		/// <summary>Gets the row of the cell.</summary>
		public int Row				{ get { return _row; } }
		/// <summary>Gets the column of the cell.</summary>
		public int Col				{ get { return _col; } }
		/// <summary>Gets the bounds of the cell.</summary>
		public Rectangle Bounds		{ get { return _bounds; } }
		/// <summary>Gets or sets the style used to draw the cell.</summary>
		public CellStyle Style		{ get { return _style; } set { _style = value; _dirty = true; } }
		/// <summary>Gets or sets the text to draw.</summary>
		public string Text			{ get { return _text; } set { _text = value; _dirty = true; } }
		/// <summary>Gets or sets the image to draw.</summary>
		public Image Image			{ get { return _image; } set { _image = value; _dirty = true; } }
		/// <summary>Gets or sets whether the handler drew the cell.</summary>
		public bool Handled			{ get { return _handled; } set { _handled = value; } }

		/// <summary>
		/// Draws the cell with the current Style, Text and Image.
		/// </summary>
		public void DrawCell()
		{
			_view.DrawCellBase(_graphics, _row, _col, _style._style, _bounds, _text, _image, DrawCellFlags.All);
			_handled = true;
		}
	}

	//------------------------------------------------------------------------------
	/// <summary>
	/// Data for the BeforeMouseDown event; setting Cancel stops the grid handling the press.
	/// </summary>
	public class BeforeMouseDownEventArgs : MouseEventArgs
	{
		bool _cancel;

		/// <summary>Initializes a new instance from a mouse event.</summary>
		public BeforeMouseDownEventArgs(MouseEventArgs e) : base(e.Button, e.Clicks, e.X, e.Y, e.Delta)
		{
		}
		/// <summary>Gets or sets whether the grid should ignore the press.</summary>
		public bool Cancel	{ get { return _cancel; } set { _cancel = value; } }
	}
}
