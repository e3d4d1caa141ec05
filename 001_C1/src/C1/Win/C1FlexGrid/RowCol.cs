using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using C1.Util.Localization;
using C1.Win.C1FlexGrid.Util;
using C1.Win.C1FlexGrid.Util.Styles;

namespace C1.Win.C1FlexGrid
{
	/// <summary>
	/// Represents a <see cref="Row"/> or <see cref="Column"/> in a <see cref="C1FlexGrid"/> object. 
	/// </summary> 
	public abstract class RowCol
	{
		/// <summary>
		/// QUOTE is a single '"'. DOUBLEQUOTE is the escaped form used inside quoted values.
		/// </summary>
		internal const string	QUOTE = @"""";
		internal const string	DOUBLEQUOTE = @"""""";

		// position
		internal int _size = -1;
		/// <summary>
		/// Pixel start of the item. It is set by the collection's Update and valid only while the
		/// collection is not dirty.
		/// </summary>
		internal int _offset;

		// contents
		internal int _dataIndex;			// column's index in underlying data source

		// flags/attributes
		internal RowColFlags _flags;		// flags like hidden, selected, locked

		// owner
		internal RowColCollection _coll;

		// other attributes
		internal System.Type _dataType;	// type of underlying data
		internal Style _style;				// style
		internal Style _styleFixed;		// fixed style
		internal string _format;				// entry = 'Format' string
		internal string _formatStr;			// internal = 'Format' string
		internal string _editMask;			// edit mask
		internal string _comboList;			// items for drop list editing
		internal IDictionary _imageMap;		// type= IDictionary		map of images for given values
		internal IDictionary _dataMap;		// type= IDictionary		map to show for given values
		internal object _userData;	// user data

		//--------------------------------------------------
		// ctor
		protected RowCol()
		{
		}

		//--------------------------------------------------
		// public

		/// <summary>
		/// Gets or sets a value indicating whether a <see cref="Row"/> or <see cref="Column"/> is visible.
		/// </summary>
		[
		C1Description("Visible", "Gets or sets whether a Row or Column is visible."), 
		C1Category("Layout"), 
		DefaultValue(true)
		]
		public virtual bool Visible
		{
			get			{	return (_flags & RowColFlags.Hidden) == 0;	}
			set
			{
				if (Visible == value)
					return;

				// Hiding changes the offsets of later items, which is why this sends GridChanged
				// while Selected only repaints.
				SetFlags(RowColFlags.Hidden, !value);
				SetDirty();

				// repaint
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.GridChanged);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the row or column 
		/// is selected.
		/// </summary>
		[Browsable(false)]
		public virtual bool Selected
		{
			get			{	return (_flags & RowColFlags.Selected) != 0;	}
			set
			{
				if (Selected == value)
					return;

				SetFlags(RowColFlags.Selected, value);

				// repaint
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets a user-defined value that is associated with this
		/// <see cref="Row"/> or <see cref="Column"/>.
		/// </summary>
		[Browsable(false)]
		public virtual object UserData
		{
			get			{ return _userData; }
			set			{ _userData = value; }
		}

		/// <summary>
		/// Gets or sets a value indicating whether a <see cref="Row"/>
		/// or <see cref="Column"/> can be dragged with the mouse to a new position.
		/// </summary>
		[
		C1Description("Col.AllowDragging", "Gets or sets whether a Row or Column can be dragged with the mouse to a new position."), 
		Category("Behavior"), 
		DefaultValue(true)
		]
		public virtual bool AllowDragging
		{
			get			{	return (_flags & RowColFlags.NoDrag) == 0;	}
			set
			{
				if (AllowDragging == value)
					return;
				SetFlags(RowColFlags.NoDrag, !value);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the size of a row or 
		/// column can be changed by the user.
		/// </summary>
		[
		C1Description("Col.AllowResizing", "Gets or sets whether a Row or Column can be resized with the mouse."), 
		Category("Behavior"), 
		DefaultValue(true)
		]
		public virtual bool AllowResizing
		{
			get			{	return (_flags & RowColFlags.NoResize) == 0;	}
			set
			{
				if (AllowResizing == value)
					return;
				SetFlags(RowColFlags.NoResize, !value);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether cells in a row or 
		/// column can be merged with those in adjacent rows or columns.
		/// </summary>
		[
		C1Description("Col.AllowMerging", "Gets or sets whether cells in a Row or Column can be merged with adjacent cells."), 
		Category("Behavior"), 
		DefaultValue(false)
		]
		public virtual bool AllowMerging
		{
			get			{	return (_flags & RowColFlags.Merge) != 0;	}
			set
			{
				if (AllowMerging == value)
					return;

				SetFlags(RowColFlags.Merge, value);

				// repaint
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates whether a row or column
		/// can be edited.
		/// </summary>
		[
		C1Description("Col.AllowEditing", "Gets or sets whether cells in a Row or Column can be edited."), 
		Category("Behavior"), 
		DefaultValue(true)
		]
		public virtual bool AllowEditing
		{
			get			{	return (_flags & RowColFlags.NoEdit) == 0;	}
			set
			{
				if (AllowEditing == value)
					return;
				SetFlags(RowColFlags.NoEdit, !value);
			}
		}

		/// <summary>
		/// Gets or sets the <see cref="Type"/> of the data in the column.
		/// </summary>
		public virtual System.Type DataType
		{
			get			{	return _dataType;		}
			set
			{
				// object is stored as null, so "untyped" has a single representation.
				if (value == typeof(object)) 	value = null;

				if (_dataType == value)
					return;

				// The type is stored before the alignments are set, so the notifications they
				// cause already see the new type.
				_dataType = value;

				if (value == typeof(bool) || value == typeof(Image)) 
				{
					ImageAlign = ImageAlignEnum.CenterCenter;
				} 
				else if (value == typeof(string)) 
				{
					TextAlign = TextAlignEnum.LeftCenter;
				} 
				else if (value == typeof(DateTime))
				{
					TextAlign = TextAlignEnum.LeftCenter;
					this.Format = "d"; // default DateTime format
				} 
				else if (value != null && value.IsAssignableFrom(typeof(int)))
				{
					TextAlign = TextAlignEnum.RightCenter;
				}

				// Only the exact "d" that DateTime sets is cleared. Any other format the user set
				// is kept when the type changes.
				if (Format == "d" && value != typeof(DateTime))
					Format = null;

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets a string that specifies how scrollable areas are 
		/// formatted when displayed.
		/// </summary>
		/// <remarks>
		/// If the format string does not include curly braces, it is assumed
		/// to contain format information only (not value replacement information)
		/// and C1FlexGrid will surround it with braces before calling the 
		/// <see cref="String.Format(String,Object)"/> method. 
		/// For example, the format string "c", 
		/// which will display a floating point number
		/// as currency, would be transformed to "{0:c}" 
		/// and then passed to <b>String.Format</b>. 
		/// If you need to display braces in 
		/// your formatted text, use two opening curly braces to display 
		/// one opening curly brace, and use two closing curly braces to 
		/// display one closing curly brace. For example, you could properly
		/// display the value 123.45 in a C1FlexGrid control using the statement
		/// <code>
		///         col.Format = "Growth {{ {0:P} }}"
		/// </code>
		/// </remarks>
		/// <example>
		/// The following example lets the user specify a date format, then
		/// uses that format to update all cells in the grid that contain
		/// dates.
		/// <code>
		/// Private Sub c1FlexGrid1_KeyPress(
		///      ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		/// Handles c1FlexGrid1.KeyPress
		///    If e.KeyChar = "d" Then
		///        Dim format As String = InputBox("New date format:")
		///        For c As Integer = 0 To c1FlexGrid1.Cols.Count - 1
		///            If c1FlexGrid1.Cols(c).DataType Is GetType(DateTime) Then
		///                c1FlexGrid1.Cols(c).Format = format
		///            End If
		///        Next
		///    End If
		/// End Sub
		/// </code>
		/// </example>
		[
		Category("Appearance"), 
		C1Description("Format", "Gets or sets the format used to display values in a Row or Column.")
		]
		public string Format
		{
			get			{ return _format;			}
			set
			{
				if (_format == value)
					return;

				_format = value;
				_formatStr = null;		// formatStr = just the format part
				if (_format != null && _format.Length > 0)
				{
                    // A format is kept as it is if it contains a '{'. Otherwise it is wrapped:
                    // "c" becomes "{0:c}".
                    bool standardformat = (_format.IndexOf('{') > -1);
					_formatStr = standardformat ? _format : "{0:" + _format + "}";
				}

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets the mask used when editing inside the column.
		/// </summary>
		[
		Category("Behavior"), 
		C1Description("Col.EditMask", "Gets or sets the edit mask to be used when editing entries in a Row or Column.")
		]
		public string EditMask
		{
			get	{ return _editMask;	}
			set
			{
				if (_editMask == value)
					return;

				_editMask = value;
			}
		}

		/// <summary>
		/// Gets the position of the row or column within its collection.
		/// </summary>
		[Browsable(false)]
		public virtual int Index
		{
			get			
			{
				return (_coll == null) ? -1 : _coll._items.IndexOf(this);
			}
		}

		/// <summary>
		/// Gets or sets the default style used to draw cells in the row or column.
		/// </summary>
		[Browsable(false)]
		public virtual CellStyle Style 
		{
			// Each call wraps the shared Style in a new CellStyle. The setter compares the
			// underlying Style references, not the wrappers.
			get { return (_style == null) ? null : new CellStyle(_style);  }
			set
			{
				Style newStyle = (value == null) ? null : value._style;
				if (newStyle == _style)
					return;
				_style = newStyle;

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets the default style used to draw cells in the row or column,
		/// allocating a new style if the row or column does not have one.
		/// </summary>
		[Browsable(false)]
		public virtual CellStyle StyleNew
		{
			get 
			{
				// This getter has a side effect: when the item has no style, it allocates one from
				// the grid's styles. A detached item gets null.
				if (_style == null && _coll != null)
					_style = _coll.AddStyle();
				return (_style == null) ? null : new CellStyle(_style);
			}
		}

		/// <summary>
		/// Gets or sets the default style used to draw cells in the row or column,
		/// returning the grid style if the row or column does not have one.
		/// </summary>
		[Browsable(false)]
		public virtual CellStyle StyleDisplay
		{
			get 
			{
				Style style = _style;	// use this
				if (style == null && _coll != null)
					style = _coll.GetStyle(CellStyleEnum.Normal); // (use grid)
				return (style == null) ? null : new CellStyle(style);
			}
		}

		/// <summary>
		/// Gets or sets the style used to draw fixed cells in the row or column.
		/// </summary>
		[Browsable(false)]
		public virtual CellStyle StyleFixed 
		{
			get { return (_styleFixed == null) ? null : new CellStyle(_styleFixed);  }
			set
			{
				Style newStyle = (value == null) ? null : value._style;
				if (newStyle == _styleFixed)
					return;
				_styleFixed = newStyle;

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets the style used to draw fixed cells in the row or 
		/// column, allocating a new style if the row or column does not 
		/// have one.
		/// </summary>
		[Browsable(false)]
		public virtual CellStyle StyleFixedNew
		{
			get 
			{
				if (_styleFixed == null && _coll != null)
					_styleFixed = _coll.AddStyle();
				return (_styleFixed == null) ? null : new CellStyle(_styleFixed);
			}
		}

		/// <summary>
		/// Gets or sets the style used to draw fixed cells in the row or 
		/// column, returning the fixed cell grid style if the row or column 
		/// does not have one.
		/// </summary>
		[Browsable(false)]
		public virtual CellStyle StyleFixedDisplay
		{
			get 
			{
				Style style = _styleFixed;	// use this
				if (style == null && _coll != null)
					style = _coll.GetStyle(CellStyleEnum.Fixed); // (use grid)
				return (style == null) ? null : new CellStyle(style);
			}
		}

		/// <summary>Gets or sets the alignment for text in scrollable cells
		/// in a row or column.
		/// </summary>
		/// <seealso cref="Row.TextAlign"/>
		/// <seealso cref="Column.TextAlign"/>
		[
		DefaultValue(TextAlignEnum.GeneralCenter), 
		Category("Appearance"), 
		C1Description("Col.TextAlign", "Gets or sets the alignment for text in a Row or Column.")
		]
		public TextAlignEnum TextAlign
		{
			// Reading falls back to the grid's Normal style when the item has no style of its own.
			get			{	return StyleDisplay.TextAlign;			}
			// Setting goes through StyleNew, so it creates an own style if needed. With no style
			// and no collection, StyleNew is null.
			set			{	StyleNew.TextAlign = value;				}
		}
 
		/// <summary>
		/// Gets or sets the alignment for text in fixed cells
		/// in a row or column.
		/// </summary>
		[
		C1Description("Col.TextAlignFixed", "Gets or sets the alignment for text in fixed cells in a Row or Column."), 
		Category("Appearance"), 
		DefaultValue(TextAlignEnum.GeneralCenter)
		]
		public TextAlignEnum TextAlignFixed
		{
			get			{	return StyleFixedDisplay.TextAlign;			}
			set			{	StyleFixedNew.TextAlign = value;				}
		}
 
		/// <summary>
		/// Gets or sets the alignment for images in a row or column.
		/// </summary>
		/// <seealso cref="Row.ImageAlign"/>
		/// <seealso cref="Column.ImageAlign"/>
		[
		DefaultValue(ImageAlignEnum.LeftCenter), 
		C1Description("Col.ImageAlign", "Gets or sets the alignment for images in a Row or Column."), 
		Category("Appearance")
		]
		public ImageAlignEnum ImageAlign 
		{
			get			{	return StyleDisplay.ImageAlign;			}
			set			{	StyleNew.ImageAlign = value;			}
		}

		/// <summary>
		/// Gets or sets a map of images to show for different values.
		/// </summary>
		/// <seealso cref="Row.ImageMap"/>
		/// <seealso cref="Column.ImageMap"/>
		/// <seealso cref="DataMap"/>
		[Browsable(false)]
		public IDictionary ImageMap 
		{
			get			{	return _imageMap;		}
			set			
			{	
				if (_imageMap == value)
					return;
				_imageMap = value;
			
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets a value that indicates whether 
		/// <see cref="C1FlexGrid.Images"/> and text are
		/// both shown in scrollable cells in the row or column.
		/// </summary>
		/// <seealso cref="Row.ImageAndText"/>
		/// <seealso cref="Column.ImageAndText"/>
		[Browsable(false)]
		public bool ImageAndText 
		{
			get			{	return (_flags & RowColFlags.ImageAndText) != 0;		}
			set			
			{	
				if (ImageAndText == value)
					return;

				SetFlags(RowColFlags.ImageAndText, value);

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets a map of values to show for cells in the row or column.
		/// </summary>
		/// <seealso cref="Row.DataMap"/>
		/// <seealso cref="Column.DataMap"/>
		[Browsable(false)]
		public IDictionary DataMap
		{
			get			{	return _dataMap;			}
			set			
			{	
				if (_dataMap == value)
					return;
				_dataMap = value;
				
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}
		
		/// <summary>
		/// Gets or sets a pipe-delimited string that's added to drop-down lists
		/// when a cell's value is being edited.
		/// </summary>
		/// <seealso cref="Row.ComboList"/>
		/// <seealso cref="Column.ComboList"/>
		/// <remarks>
		/// You can use the <see cref="DataMap"/> property to specify a different
		/// display string for each item in the list.
		/// <para>
		/// For example, the following code allows the user to edit a grid
		/// column that contains integers and select Yes or No instead:
		/// <code language="cs">
		///    	c1FlexGrid1.Cols[0].ComboList = "No|Yes";
		///    	System.Collections.Hashtable h = new System.Collections.Hashtable();
		///    	h["0"] = "No";
		///    	h["1"] = "Yes";
		///    	c1FlexGrid1.Cols[0].DataMap = h;
		/// </code>
		/// </para>
		/// </remarks>
		[
		Category("Behavior"), 
		C1Description("Col.ComboList", "Gets or sets a pipe-delimited list of items used in the list editor for a Row or Column.")
		]
		public string ComboList
		{
			get			{	return _comboList;		}
			set			
			{	
				if (_comboList == value)
					return;
				_comboList = value;

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Clears the contents, style, or user data from the row or column.
		/// </summary>
		/// <param name="clear">
		/// Flags that determine the items to clear.
		/// </param>
		[Browsable(false)]
		public virtual void Clear(ClearFlags clear)
		{
			if ((clear & ClearFlags.UserData) != 0)
				_userData = null;

			if ((clear & ClearFlags.Content) != 0)
			{
				_dataType = null;
				_comboList = _editMask = null;
				_imageMap = _dataMap = null;
			}

			if ((clear & ClearFlags.Style) != 0)
			{
				_format = _formatStr = null;
				_style =  _styleFixed = null;
			}

			// reset flags
			_flags = 0;

			// necessary for refreshing a row/column without a call to grid.Clear()
			_size = -1; 

			SetDirty();
		}

		//--------------------------------------------------
		// internal

		internal int Size
		{
			get			{ return _size;			}
			set
			{
				// A size change moves the offsets of all later items, so the collection is marked
				// dirty and a full GridChanged is sent, not just a repaint.
				if (_size == value)
					return;
				_size = value;
				SetDirty();

				// repaint
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.GridChanged);
			}
		}

		/// <summary>
		/// The display size is 0 when the item is hidden. A negative _size means the collection
		/// default is used. Minimum is applied before maximum, so a maximum below the minimum wins.
		/// A maximum of 0 means no maximum. With default 20 and minimum 25, the result is 25.
		/// </summary>
		internal int SizeDisplay
		{
			get
			{
				if (!Visible)
					return 0;
				// A detached item has no default, minimum or maximum, so a negative size shows as
				// 0.
				if (_coll == null)
					return Math.Max(0, _size);
				int size = (_size < 0) ? _coll._defaultSize : _size;
				if (size < _coll._minSize)
					size = _coll._minSize;
				if (_coll._maxSize > 0 && size > _coll._maxSize)
					size = _coll._maxSize;
				return size;
			}
			set
			{
				// changing size should always make the row/col visible
				this.Visible = true;
				// normal logic to set size 
				this.Size = value;
			}
		}

		internal int Beg
		{
			get 
			{	
				if (_coll == null)
					return 0;
				// Offsets are only valid after Update. A detached item reports 0.
				if (_coll._dirty)
					_coll.Update();
				return _offset;		
			}
		}

		internal int End
		{
			// For a hidden item, End equals Beg.
			get			{	return this.Beg + this.SizeDisplay;			}
		}

		internal void SetFlags(RowColFlags flags, bool flagsOn)
		{
			if (flagsOn) 
				_flags |= flags;
			else 
				_flags &= ~flags;
		}

		/// <summary>
		/// Same as SetFlags, but reports whether any bit actually changed.
		/// </summary>
		internal bool ChangeFlags(RowColFlags flags, bool flagsOn)
		{
			RowColFlags flags0= _flags;

			if (flagsOn) 
				_flags |= flags;
			else 
				_flags &= ~flags;

			return (_flags != flags0);
		}

		internal void SetDirty()
		{
			if (_coll != null)
				_coll.SetDirty();
		}

		/// <summary>
		/// With no owner, Index is -1 and changes no longer notify views or mark offsets dirty.
		/// </summary>
		internal RowCol Detach()
		{
			_coll = null;
			return this;
		}
	}

	/// <summary>
	/// Represents a row in a <see cref="C1FlexGrid"/> control.
	/// </summary>
	/// <seealso cref="Column"/>
	public class Row : RowCol
	{
		internal ArrayList	_cellData; 		// data within cell (type= Hashtable)
		internal ArrayList	_cellInfo; 		// misc flags and attributes (merge...)
		internal short			_nodeLevel;		// node level
		internal int			_index;			// up-to-date index

		// Constructs a Row object.
		internal Row(RowCollection coll)
		{	
			_coll = coll;
		}

		/// <summary>
		/// Gets the position of the top of the row, in pixels,
		/// relative to the inside top edge of the <see cref="C1FlexGrid"/> control.
		/// </summary>
		public int Top
		{
			get			{	return base.Beg;			}
		}

		/// <summary>
		/// Gets the position of the bottom of the row, in pixels,
		/// relative to the top edge of the <see cref="C1FlexGrid"/> control.
		/// </summary>
		public int Bottom
		{
			get			{	return base.End;			}
		}

		/// <summary>
		/// Gets or sets the height of the row.
		/// </summary>
		/// <remarks>
		/// If you set the height of a row to 0, the row becomes hidden.
		/// </remarks>
		public int Height
		{
			get			{	return base.Size;			}
			set			{	base.Size = value;			}
		}

		/// <summary>
		/// Gets or sets the display height of the row.
		/// </summary>
		public int HeightDisplay
		{
			get			{	return base.SizeDisplay;			}
			set			{	base.SizeDisplay = value;			}
		}

		/// <summary>
		/// Gets the position of the row within the <see cref="C1FlexGrid.Rows"/>
		/// collection.
		/// </summary>
		public override int Index
		{
			get
			{
				if (_coll == null)
					return -1;
				// _index is only current after Update. The base Index would do a linear IndexOf
				// instead.
				_coll.Update();
				return _index;
			}
		}

		/// <summary>
		/// Gets the position of the row within the <see cref="C1FlexGrid.Rows"/>
		/// collection, throwing if the row is not found.
		/// </summary>
		public virtual int SafeIndex
		{
			get
			{
				int idx = this.Index;
				// Caption and other cell accessors use this so a detached row fails with a clear
				// message instead of passing -1 on.
				if (idx < 0) throw new Exception("Row does not belong to grid.");
				return idx;
			}
		}

		/// <summary>
		/// Gets the index of the row in the underlying data source.
		/// </summary>
		public int DataIndex
		{
			get
			{
				if (_coll == null)
					return -1;
				_coll.Update();
                return _dataIndex;
			}
		}
		
		/// <summary>
		/// Gets or sets the value of a fixed cell in the first column of the row
		/// (usually shows the row's caption).
		/// </summary>
		[Browsable(false)]
		public string Caption
		{
			get	
			{
				if (_coll == null) return "";
				GridModel grid = _coll._grid;
				return (grid != null && grid._cols._fixed > 0)
					? grid.GetDataDisplay(this.SafeIndex, 0)
					: "";
			}
			set
			{
				if (_coll == null) return;
				GridModel grid = _coll._grid;
				if (grid != null && grid._cols._fixed > 0)
					grid.SetData(this.SafeIndex, 0, value, false);
			}
		}

		/// <summary>
		/// Clears the contents, style, or user data from the row or column.
		/// </summary>
		/// <param name="clear">
		/// Flags that determine the items to clear.
		/// </param>
		[Browsable(false)]
		public override void Clear(ClearFlags clear)
		{
			base.Clear(clear);
			if ((clear & ClearFlags.Content) != 0 && _coll != null)
			{
				GridModel grid = _coll._grid;
				int index = this.Index;
				// Row clearing also clears the content of every cell in the row, one column at a
				// time.
				for (int c = 0; c < grid._cols.Count; c++)
					grid.ClearCell(index, c, ClearFlags.Content);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the row is a tree node.
		/// </summary>
		public bool IsNode
		{
			get			{	return (_flags & RowColFlags.IsNode) != 0;	}
			set
			{
				if (IsNode == value || _coll == null)
					return;

				GridModel grid = _coll._grid;
				// Node status cannot change while the grid is bound.
				grid.AssertNotBound();
				if (!value)
				    this.Node.Collapsed = false;
				grid._tree.SetIsNode(this, value);
			}
		}

		/// <summary>
		/// Gets the tree node associated with the row.
		/// </summary>
		public Node Node
		{
			get			{	return (_coll == null) ? null : _coll._grid._tree.GetNode(this);			}
		}

		//--------------------------------------------------
		// public

		/// <summary>
		/// Gets or sets a value indicating whether a row is selected.
		/// </summary>
		[Browsable(false)]
		public override bool Selected
		{
			get			{	return (_flags & RowColFlags.Selected) != 0;	}
			set
			{
				if (Selected == value)
					return;

				SetFlags(RowColFlags.Selected, value);

				// repaint
				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RowSelected, Index, -1);
			}
		}
	}

	/// <summary>
	/// Represents a column in a <see cref="C1FlexGrid"/> control.
	/// </summary>
	/// <seealso cref="Row"/>
	public class Column : RowCol
	{
		internal string _name;			// column name
		internal SortFlags _sort;

		internal Column(ColumnCollection coll, int index)
		{	
			_coll = coll;
			_dataIndex = index;
		}

		//--------------------------------------------------
		// public

		/// <summary>
		/// Gets the horizontal position of the left edge of the column, 
		/// in pixels, relative to the inside left edge of the <see cref="C1FlexGrid"/> control.
		/// </summary>
		[Browsable(false)]
		public int Left
		{
			get			{	return base.Beg;			}
		}

		/// <summary>
		/// Gets the horizontal position of the right edge of the column, 
		/// in pixels, relative to the inside left edge of the <see cref="C1FlexGrid"/> control.
		/// </summary>
		[Browsable(false)]
		public int Right
		{
			get			{	return base.End;			}
		}

		/// <summary>
		/// Gets or sets the width of the column.
		/// </summary>
		/// <remarks>
		/// If you set the width of a column to 0, the column becomes hidden.
		/// </remarks>
		[
		C1Category("Layout"), 
        C1Description("Width", "Gets or sets the width for this column (-1 means use default width)."),
		DefaultValue(-1)
		]
		public int Width
		{
			get			{	return base.Size;			}
			set			{	base.Size = value;			}
		}

		/// <summary>
		/// Gets the display width of the column.
		/// </summary>
		[Browsable(false)]
		public int WidthDisplay
		{
			get			{	return base.SizeDisplay;			}
			set			{	base.SizeDisplay = value;			}
		}

		/// <summary>
		/// Gets the position of the column within the <see cref="C1FlexGrid.Cols"/>
		/// collection, throwing if the column is not found.
		/// </summary>
		[Browsable(false)]
		public virtual int SafeIndex
		{
			get
			{
				int idx = this.Index;
				if (idx < 0) throw new Exception("Column does not belong to grid.");
				return idx;
			}
		}

		/// <summary>
		/// Gets the index of the column in the underlying data source.
		/// </summary>
		[Browsable(false)]
		public int DataIndex
		{
			get
			{
				if (_coll == null)
					return -1;

				GridModel grid = _coll._grid;
				// A bound column is found in the data source by name. An unbound column is counted
				// after the fixed columns: with Fixed 1, the column at Index 3 gives 2, and a
				// fixed column gives -1.
				if (grid.IsDataBound())
					return grid._dataSource.ColumnIndex(_name);

				// non-bound grids: position after the fixed columns
				int index = this.Index - _coll._fixed;
				return (index >= 0) ? index : -1;
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the column and its child rows
		/// can be sorted by clicking on the column header.
		/// </summary>
		[
		C1Description("Col.AllowSorting", "Gets or sets whether this column can be sorted by clicking on the column header."), 
		Category("Behavior"), 
		DefaultValue(true)
		]
		public bool AllowSorting
		{
			get			{	return (_flags & RowColFlags.NoSort) == 0;	}
			set
			{
				if (AllowSorting == value)
					return;
				SetFlags(RowColFlags.NoSort, !value);
			}
		}

		/// <summary>
		/// Gets or sets the name of the column.
		/// </summary>
		[
		C1Category("Layout"), 
		C1Description("Col.Name", "Gets or sets the name for this column (can be used as an indexer)."),
		MergableProperty(false)
		]
		public string Name
		{
			get			{	return (_name == null) ? "" : _name;			}
			set			
			{	
				_name = value;

				if (_coll != null)
					_coll.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}

		/// <summary>
		/// Gets or sets sorting parameters for the column.
		/// </summary>
		[Browsable(false)]
		public SortFlags Sort
		{
			get			{	return _sort;			}
			set			{	_sort = value;			}
		}

		/// <summary>
		/// Gets the position of the column within the <see cref="C1FlexGrid.Cols"/> collection.
		/// </summary>
		[Browsable(false)]
		public override int Index
		{
			get
			{
				return (_coll == null) ? -1 : _coll._grid._cols._items.IndexOf(this);
			}
		}

		/// <summary>
		/// Gets or sets the value of a fixed cell in the first row of the column
		/// (usually shows the column's caption).
		/// </summary>
		[
		C1Category("Layout"), 
		C1Description("Caption", "Gets or sets the caption for a Row or Column (text at first fixed cell).")
		]
		public string Caption
		{
			get	
			{
				if (_coll == null) return "";
				GridModel grid = _coll._grid;
				return (grid != null && grid._rows._fixed > 0)
					? grid.GetDataDisplay(0, this.SafeIndex)
					: "";
			}
			set
			{
				if (_coll == null) return;
				GridModel grid = _coll._grid;
				if (grid != null && grid._rows._fixed > 0)
					grid.SetData(0, this.SafeIndex, value, false);
			}
		}

		/// <summary>
		/// Gets or sets a value indicating whether the column
		/// is selected.
		/// </summary>
		[Browsable(false)]
		public override bool Selected
		{
			get			{	return (_flags & RowColFlags.Selected) != 0;	}
			set
			{
				if (Selected == value)
					return;

				SetFlags(RowColFlags.Selected, value);

				// repaint
				if (_coll != null)
					 _coll.NotifyViews(GridChangedTypeEnum.ColSelected, -1, Index);
			}
		}

		/// <summary>
		/// Clears the contents, style, or user data from the row or column.
		/// </summary>
		/// <param name="clear">
		/// Flags that determine the items to clear.
		/// </param>
		[Browsable(false)]
		public override void Clear(ClearFlags clear)
		{
			base.Clear(clear);
			if ((clear & ClearFlags.Content) != 0 && _coll != null)
			{
				GridModel grid = _coll._grid;
				int indexCol = this.Index;
				// Column clearing also clears the content of every cell in the column, one row at
				// a time.
				for (int r = 0; r < grid._rows.Count; r++)
					grid.ClearCell(r, indexCol, ClearFlags.Content);
			}
		}

		/// <summary>
		/// Writes every browsable read/write property as "Name:value;". Null values and empty
		/// strings are left out. Values equal to their DefaultValue are left out unless
		/// includeDefault is set.
		/// </summary>
		internal string BuildString(bool includeDefault)
		{
			string str = "";

			System.Reflection.PropertyInfo[] prps = this.GetType().GetProperties();
			foreach(System.Reflection.PropertyInfo pi in prps)
			{
				if (!IsBrowsable(pi)) continue;
				object val = pi.GetValue(this, null);
				if (val == null) continue;
				if (includeDefault || !IsDefaultValue(pi, val))
				{
					if (val is string)
					{
						string s = (string) val;
						if (s.Length == 0) continue;
						// Tabs are turned into spaces before quoting, so a tab never appears in
						// the written value.
						s = s.Replace('\t', ' '); // tabs not allowed in string; replace with space
						// A value that already has surrounding quotes loses them first, so it is
						// not quoted twice.
						if (s.Length > 1 && s.StartsWith(QUOTE) && s.EndsWith(QUOTE))
							s = s.Substring(1, s.Length-2);
						// Embedded quotes are doubled, so a"b is written as "a""b".
						// IndexOfUnquoted and GetColumnProperty depend on this form.
						val = QUOTE + s.Replace(QUOTE, DOUBLEQUOTE) + QUOTE;
					}
					str += string.Format("{0}:{1};", pi.Name, Util.Types.ToString(val));
				}
			}
			return str;
		}

		/// <summary>
		/// Properties missing from the text keep their current values. A value that fails to
		/// convert or set is skipped on its own and does not stop the rest. The result is always
		/// true.
		/// </summary>
		internal bool ParseString(string strSrc)
		{
			string innerStr;

			// get a key/value pair for each browsable property
			System.Reflection.PropertyInfo[] prps = this.GetType().GetProperties();
			foreach (System.Reflection.PropertyInfo prp in prps)
			{
				if (!IsBrowsable(prp)) continue;

				// get inner string for this property
				innerStr = GetColumnProperty(strSrc, prp.Name);
				if (innerStr == null) continue;

				// convert inner string to proper type and set the property
				try
				{
					object val = Util.Types.FromString(innerStr, prp.PropertyType);
					prp.SetValue(this, val, null);
				}
				catch {}
			}
			return true;
		}

		/// <summary>
		/// A property counts only if it has both a getter and a setter. A property with no
		/// Browsable attribute counts as browsable.
		/// </summary>
		internal bool IsBrowsable(System.Reflection.PropertyInfo pi)
		{
			// needs getter and setter
			if (!pi.CanRead || !pi.CanWrite) return false;

			// needs to be browsable
			object[] attrs = pi.GetCustomAttributes(typeof(System.ComponentModel.BrowsableAttribute), true);
			if (attrs.Length == 0) return true;
			System.ComponentModel.BrowsableAttribute ba = (System.ComponentModel.BrowsableAttribute)attrs[0];
			return ba.Browsable;
		}

		internal bool IsDefaultValue(System.Reflection.PropertyInfo pi, object value)
		{
			// null value is always default
			if (value == null) return true;

			// has to have DefaultValueAttribute
			object[] attrs = pi.GetCustomAttributes(typeof(System.ComponentModel.DefaultValueAttribute), true);
			// A property without a DefaultValue attribute is never treated as default, so
			// BuildString always writes it.
			if (attrs.Length == 0) return false;

			// check default value
			System.ComponentModel.DefaultValueAttribute dva = (System.ComponentModel.DefaultValueAttribute) attrs[0];
			// Uses Equals, so the value must have the same type as the attribute's value. An int
			// default does not match a long value.
			return value.Equals(dva.Value);
		}

		internal string GetColumnProperty(string str, string name)
		{
			// Looks for "Name:" and then the next unquoted ';'. For "Width:80;" and "Width", start
			// is 0 and becomes 5 (the colon), end is 8, and the value is "80".
			int start = IndexOfUnquoted(str, name + ":");
			if (start < 0)
				return null;

			start += name.Length;

			int end = IndexOfUnquoted(str, ";", start);
			if (end < 0)
				return null;

			// start points at the colon, so start+1 skips it.
			str = str.Substring(start+1, end-start-1);
			// Reverses BuildString's quoting: the outer quotes are stripped and each doubled quote
			// becomes a single one again.
			if (str.Length > 1 && str.StartsWith(QUOTE) && str.EndsWith(QUOTE))
			{
				str = str.Substring(1, str.Length-2);
				str = str.Replace(DOUBLEQUOTE, QUOTE);
			}
			return str;
		}
		internal int IndexOfUnquoted(string str, string strFind)
		{
			return IndexOfUnquoted(str, strFind, 0);
		}
		internal int IndexOfUnquoted(string str, string strFind, int start)
		{
			// Returns the first match that sits outside a quoted value, so a name or ';' inside a
			// quoted string is not taken as a delimiter. A match is unquoted when an even number
			// of '"' characters come before it. Doubled quotes flip the state twice and so leave
			// it unchanged. Each candidate rescans from the start of the string.
			for (int pos = str.IndexOf(strFind, start); pos > -1; pos = str.IndexOf(strFind, pos+1))
			{
				bool unquoted = true;
				for (int i = 0; i < pos; i++)
				{
					if (str[i] == QUOTE[0])
						unquoted = !unquoted;
				}
				if (unquoted)
					return pos;
			}
			return -1;
		}
	}

	/// <summary>
	/// Base class for <see cref="ColumnCollection"/> and <see cref="RowCollection"/>.
	/// </summary>
	public abstract class RowColCollection : System.Collections.IEnumerable
	{
		//--------------------------------------------------
		// ctor
		protected RowColCollection()
		{
		}

		/// <summary>
		/// Exposes an enumerator that can iterate through the collection.
		/// </summary>
		/// <returns>
		/// The <see cref="IEnumerator"/>
		/// that represents the current <see cref="T:System.Collections.IEnumerable"/>.
		/// </returns>
		public IEnumerator GetEnumerator()
		{
			// This enumerates the live list. As with any ArrayList, adding, removing or moving
			// items during enumeration makes the enumerator throw.
			return _items.GetEnumerator();
		}

		internal RowCol this[int index]
		{
			get			{	return (RowCol)_items[index];	}
		}

		//--------------------------------------------------
		// public

		/// <summary>Gets the number of items in this collection.</summary>
		/// <returns>The number of items in the collection.</returns>
		public virtual int Count
		{
			get			{	return _items.Count;	}
			set
			{
				// Only derived collections can change the count.
				throw new ApplicationException("Cannot set in base class.");
			}
		}

		/// <summary>
		/// Gets or sets the number of fixed columns or rows in the grid.
		/// </summary>
		/// <seealso cref="ColumnCollection.Fixed"/>
		/// <seealso cref="RowCollection.Fixed"/>
		[
		C1Category("Layout"), 
		C1Description("Fixed", "Gets or sets the number of fixed elements in the collection."),
		DefaultValue(1)
		]
		public virtual int Fixed
		{
			get
			{
				return _fixed;
			}
			set
			{
				if (_fixed == value) 
					return;

				// SetDirty may clamp the stored value, so the getter can return less than what was
				// set.
				_fixed = value;
				SetDirty();
				NotifyViews(GridChangedTypeEnum.LayoutChanged);
			}
		}

		/// <summary>
		/// Gets or sets the number of frozen columns or rows in the grid.
		/// </summary>
		/// <seealso cref="ColumnCollection.Frozen"/>
		/// <seealso cref="RowCollection.Frozen"/>
		[
		C1Category("Layout"), 
		DefaultValue(0), 
		C1Description("Frozen", "Gets or sets the number of frozen elements in the collection.")
		]
		public virtual int Frozen
		{
			get
			{
				return _frozen;
			}
			set
			{
				if (_frozen == value) 
					return;

				// SetDirty clamps frozen to the items left after the fixed ones.
				_frozen = value;
				SetDirty();
				NotifyViews(GridChangedTypeEnum.LayoutChanged);
			}
		}

		/// <summary>
		/// Moves a row or column to a new position.
		/// </summary>
		/// <param name="indexOld">Index of the item to move.</param>
		/// <param name="indexNew">New index of the item.</param>
		public virtual void Move(int indexOld, int indexNew)
		{
			// indexNew is the position in the final list. Moving 0 to 2 in [A,B,C] gives [B,C,A].
			// indexOld is checked only by the ArrayList indexer.
			if (indexNew == indexOld)
				return;

			if (indexNew < 0 || indexNew >= _items.Count)
				throw new ArgumentException("Cannot move row/column, new index is out of range.");

			RowCol moved = this[indexOld];
			_items.RemoveAt(indexOld);
			_items.Insert(indexNew, moved);

			SetDirty();
		}

		/// <summary>
		/// Moves one or more rows or columns to a new position.
		/// </summary>
		/// <param name="index">Index where move should start.</param>
		/// <param name="count">Number of items to move.</param>
		/// <param name="indexNew">Position where items should be moved.</param>
		public virtual void MoveRange(int index, int count, int indexNew)
		{
			// nop
			if (index == indexNew || count < 1)
				return;

			// sanity
			if (index + count > _items.Count) 
				throw new ArgumentException("Bad arguments in MoveRange command (index+count > list size)");
			// indexNew is counted after the range has been removed, so it may be at most
			// Count-count. Moving 2 items from 0 to 3 in [A,B,C,D,E] gives [C,D,E,A,B].
			if (indexNew < 0 || indexNew > _items.Count - count)
				throw new ArgumentException("Bad arguments in MoveRange command (indexNew is out of range)");

			// move the items
			ArrayList list = new ArrayList(count);
			for (int i = 0; i < count; i++)
				list.Add(_items[index + i]);
			_items.RemoveRange(index, count);
			_items.InsertRange(indexNew, list);

			// done
			SetDirty();
		}

		/// <summary>
		/// Determines whether the collection  
		/// contains the specified object.
		/// </summary>
		/// <param name="item">The object to locate.</param>
		/// <returns>true if the item is found in the <b>RowColCollection</b>.</returns>
		public bool Contains(RowCol item)
		{
			return _items.Contains(item);
		}

		/// <summary>
		/// Gets or sets the minimum size for columns or rows in the collection.
		/// </summary>
		/// <seealso cref="ColumnCollection.MinSize"/>
		/// <seealso cref="RowCollection.MinSize"/>
		/// <remarks>
		/// The <see cref="MinSize"/> and <see cref="MaxSize"/> properties limit the size
		/// that will be applied to a cell without changing that cell's current size.
		/// The size specified by these properties override the <see cref="DefaultSize"/> and
		/// <see cref="Row.Height"/> and <see cref="Column.Width"/> properties.
		/// </remarks>
		[
		C1Category("Layout"), 
		DefaultValue(0), 
		C1Description("MinSize", "Gets or sets the minimum size for element in the collection.")
		]
		public int MinSize
		{
			get			{	return _minSize;		}
			set			
			{
				if (_minSize == value)
					return;
				_minSize = value;
				SetDirty();

				// report
				NotifyViews(GridChangedTypeEnum.GridChanged);
			}
		}

		/// <summary>
		/// Gets or sets the maximum size for columns or rows in the collection.
		/// </summary>
		/// <seealso cref="ColumnCollection.MaxSize"/>
		/// <seealso cref="RowCollection.MaxSize"/>
		/// <remarks>
		/// The <see cref="MinSize"/> and <see cref="MaxSize"/> properties limit the size
		/// that will be applied to a cell without changing that cell's current size.
		/// The size specified by these properties override the <see cref="DefaultSize"/> and
		/// <see cref="Row.Height"/> and <see cref="Column.Width"/> properties.
		/// A <see cref="MaxSize"/> of zero means no maximum.
		/// </remarks>
		[
		C1Category("Layout"), 
		DefaultValue(0),
		C1Description("MaxSize", "Gets or sets the maximum size for element in the collection.")
		]
		public int MaxSize
		{
			get			{	return _maxSize;			}
			set			
			{
				if (_maxSize == value)
					return;
				_maxSize = value;
				SetDirty();

				// report
				NotifyViews(GridChangedTypeEnum.GridChanged);
			}
		}

		/// <summary>
		/// Gets or sets the default size for columns or rows in the collection.
		/// </summary>
		/// <seealso cref="ColumnCollection.DefaultSize"/>
		/// <seealso cref="RowCollection.DefaultSize"/>
		/// <remarks>
		/// Rows and columns with a non-default size specified by the 
		/// <see cref="Row.Height"/> or <see cref="Column.Width"/>
		/// properties are not affected by the <b>DefaultSize</b> property.
		/// </remarks>
		[
		Browsable(false), 
		DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)
		]
		public int DefaultSize
		{
			get			{	return _defaultSize;		}
			set			
			{
				if (_defaultSize == value)
					return;

				// validate
				if (value < 0) 
					value = 0;

				// update
				_defaultSize = value;
				SetDirty();

				// report
				NotifyViews(GridChangedTypeEnum.GridChanged);
			}
		}
		//--------------------------------------------------
		// internal

		internal int GetItemAt(int pos)
		{
			// The result is -1 for a negative position or an empty collection, and -100 for a
			// position past the end of the last item. Beg brings the offsets up to date before the
			// search.
			int lo = 0;
			int hi = _items.Count;
			if (pos < 0 || hi == 0) return -1;

			RowCol rc;
			rc = this[hi-1];
			if (pos > rc.End) return -100;
			// The end of the last item counts as inside it.
			if (pos >= rc.Beg) return hi-1;

			for (;;)
			{
				int mid = (lo + hi)/2;
				rc = this[mid];
				int beg = rc.Beg;

				if (beg > pos) hi = mid; 
				else lo = mid;
				// Hidden items have display size 0, so this test never picks them. If no item
				// contains pos, the loop ends and returns lo.
				if (beg <= pos && beg + rc.SizeDisplay > pos) return mid;

				if (hi <= lo) break;
			}
			return lo;
		}
		/// <summary>
		/// Offsets build up in collection order. Hidden items get the offset of the next visible
		/// item and do not move it forward. With sizes 20, hidden and 30, the offsets are 0, 20 and
		/// 20.
		/// </summary>
		internal virtual void Update()
		{
			// done?
			if (!_dirty)
				return;

			// update the offsets
			int offset = 0;
			RowCol last = null;
			foreach (RowCol rc in _items)
			{
				rc._offset = offset;
				if ((rc._flags & RowColFlags.Hidden) == 0)
				{
					offset += rc.SizeDisplay;
					last = rc;
				}
			}
			// update last visible
			_lastVisible = (last == null) ? -1 : last.Index;

			// no longer dirty
			_dirty = false;
		}

		/// <summary>
		/// Fixed is clamped before frozen because frozen is limited to the items left after the
		/// fixed ones. With 5 items, fixed 2 and frozen 10, frozen becomes 3.
		/// </summary>
		internal void SetDirty()
		{
			// make sure fixed/frozen rows/cols are still legal
			if (_fixed < 0)
				_fixed = 0;
			if (_fixed > _items.Count)
				_fixed = _items.Count;
			if (_frozen < 0)
				_frozen = 0;
			if (_frozen > _items.Count - _fixed)
				_frozen = _items.Count - _fixed;

			// Offsets and the last visible index are recomputed lazily, by Update, on the next Beg
			// or GetLastVisible.
			_dirty = true;
		}

		internal int GetLastVisible()
		{
			if (_dirty)
				Update();
			return _lastVisible;
		}

		internal bool IsFixed(int index)	{	return index < _fixed;	}
		/// <summary>
		/// The frozen count comes after the fixed items. With fixed 1 and frozen 2, indexes 0 to 2
		/// are frozen.
		/// </summary>
		internal bool IsFrozen(int index)	{	return index < _fixed + _frozen;	}
		internal Style AddStyle()
		{
			return _grid._styles.AddInternal();
		}
		internal Style GetStyle(CellStyleEnum se)
		{
			return _grid._styles[se]._style;
		}

		// items in the collection
		internal System.Collections.ArrayList _items;	// 
		/// <summary>
		/// Kept between 0 and Count by SetDirty.
		/// </summary>
		internal int _fixed;						// number of position-fixed elements
		/// <summary>
		/// Counted after the fixed items. Kept between 0 and Count minus fixed by SetDirty.
		/// </summary>
		internal int _frozen;						// number of scrolling-fixed elements
		internal bool _dirty;						// offsets etc. need to be computed

		// default properties
		internal int _defaultSize;	// default size
		internal int _minSize;		// miminum size
		/// <summary>
		/// 0 means no maximum.
		/// </summary>
		internal int _maxSize;		// maximum size
		internal int _lastVisible;	// index of last visible item

		internal GridModel _grid;

		internal void NotifyViews(GridChangedTypeEnum action, int r1, int c1, int r2, int c2)
		{
			// Does nothing when no grid is attached. -1 coordinates mean the change is not tied to
			// one cell.
			if (_grid != null) _grid.NotifyViews(action, r1, c1, r2, c2);
		}

		internal void NotifyViews(GridChangedTypeEnum action, int row, int col)
		{
			NotifyViews(action, row, col, row, col);
		}

		internal void NotifyViews(GridChangedTypeEnum action)
		{
			NotifyViews(action, -1, -1, -1, -1);
		}
	}

}
