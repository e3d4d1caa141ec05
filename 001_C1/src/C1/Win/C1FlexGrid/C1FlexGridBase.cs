#define USE_SCROLLABLE_CONTROL
#define USE_WIN32_SCROLLBAR
#define USE_POPUP_CONTROL

using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using System.Data;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
#if WindowsCE
using System.Windows.Forms.Design;
#else
using System.Drawing.Text;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Windows.Forms.Design;
using System.Resources;
#endif


using C1.Util;
using C1.Util.Localization;

namespace C1.Win.C1FlexGrid
{
	/// <summary>
	/// Displays and manipulates data in flexible grid.
	/// </summary>
	public abstract class C1FlexGridBase : C1.Win.C1FlexGrid.Util.BaseControls.ScrollableControl, IC1CompactSupportInfo
		
	{
		#region ** fields
		
		internal static ArrayList _glyphs;						// image array for sort/checkbox indicators
		internal static C1.Win.C1FlexGrid.Util.Styles.StyleContext _staticStyles;	// special style collection used for button bar and glyphs
		internal static C1.Win.C1FlexGrid.Util.Styles.Style _glyphStyle;	// special style for glyphs
		internal GridModel _grid;									// underlying model containing unbound grid data
		internal GridMouseHandler _mouseHandler;					// object responsible for mouse interaction/events
		internal GridKbdHandler _kbdHandler;						// object responsible for keyboard interaction/events
		internal GridEditHandler _editHandler;						// object responsible for the cell editor
		internal Column _mouseSortCol;							// defines sort glyph column
		internal CellRange _viewRange;							// highest/lowest visible row/col at current scroll position
		internal HighLightEnum _highLight;						// Never/Always/WithFocus
		internal FocusRectEnum _focusRect;						// Never/Light/Heavy/Solid/Inset/Raised
		internal AllowResizingEnum _allowResizing;				// None/Rows/Columns/Both
		internal AllowFreezingEnum _allowFreezing;				// None/Rows/Columns/Both
		internal AllowDraggingEnum _allowDragging;				// None/Rows/Columns/Both
		internal	AllowSortingEnum _allowSorting;
		internal DrawModeEnum _drawMode;						// can be Normal/OwnerDraw
		internal ShowButtonsEnum _showButtons;					// Never/Always/WithFocus/WhenEditing
		internal bool _showCursor;								// show DB-style cursor?
		internal bool _showSort;								// show sorting glyphs on sorted columns
		internal bool _validating;
		internal bool _allowEditing;							// allow the user to edit the grid?
		internal bool _extendLastCol;							// expand last col to fill the grid?
		internal bool _control;									// is the control key pressed?
		internal bool _shift;										// is the shift key pressed?
		internal bool _autoResize;								// automatically resize columns when data is loaded?
		private DateTime _lastClick = DateTime.MinValue;			// last time there was a mouse click
		internal bool _flatStyle;
#if USE_WIN32_SCROLLBAR
		bool _cancelScroll;
#endif
		#endregion

		#region ** ctor

		/// <summary>
		/// Initializes a new instance of a C1FlexGrid.
		/// </summary>
		public C1FlexGridBase()
		{
			// register product information for licensing
			C1CompactProductInfo.Code = "51";
			C1CompactProductInfo.Title = "C1FlexGrid";
			C1CompactProductInfo.Name = "VelteNor C1FlexGrid for the .NET Compact Framework";

			// load the glyphs
			if (_glyphs == null)
			{
				Assembly asm = Assembly.GetExecutingAssembly();
				string[] names = new string[] {"SortUp","SortDn","Checked","Unchecked","Grayed","Collapsed","Expanded"};
				_glyphs = new ArrayList();
				foreach (string name in names)
				{
					foreach (string resname in asm.GetManifestResourceNames())
					{
						if (resname.EndsWith(name + ".bmp"))
						{
							_glyphs.Add(new Bitmap(asm.GetManifestResourceStream(resname)));
							break;
						}
					}
				}
			}

			// setup static data
			if (_staticStyles == null)
			{
				_staticStyles = new C1.Win.C1FlexGrid.Util.Styles.StyleContext();
				_staticStyles.TransparentColor = Color.Red;

				C1.Win.C1FlexGrid.Util.Styles.Style s = _staticStyles.AddStyle("Button");
				s.SetAttribute("AlignHorz", C1.Win.C1FlexGrid.Util.Styles.AlignHorzEnum.Center);
				s.SetAttribute("AlignVert", C1.Win.C1FlexGrid.Util.Styles.AlignVertEnum.Center);
				s.SetAttribute("Wrap", false);
				s.SetAttribute("Trimming", StringTrimming.None);
				s.SetAttribute("AlignImage", C1.Win.C1FlexGrid.Util.Styles.AlignImageEnum.CenterCenter);
				s.SetAttribute("Opaque", false);
				_glyphStyle = s;
			}

			// create grid table
			_grid = new GridModel(50, 10, 1, 1);
			_mouseHandler = new GridMouseHandler(this);
			_kbdHandler = new GridKbdHandler(this);
			_editHandler = new GridEditHandler(this);
			_grid.OnGridChanged += new GridChangedEventHandler(this.OnGridChanged);

			// adjust sizes to font
			Styles.Normal.Font = Font;
			base.BackColor = Styles.Normal.BackColor;

			// initialize scroller
			this.SetScrollSize();
			this.AllowEditing = true;
			this.AllowSorting = AllowSortingEnum.SingleColumn;
			this.AllowResizing = AllowResizingEnum.Columns;
			this.AllowDragging = AllowDraggingEnum.Columns;
			this.AutoResize = true;
			this.HighLight = HighLightEnum.Always;
			this.FocusRect = FocusRectEnum.Light;
			this.DrawMode = DrawModeEnum.Normal;
			this.ShowButtons = ShowButtonsEnum.WithFocus;
			this.ShowCursor = false;
			this.ShowSort = true;
			this._flatStyle = true;
			_mouseSortCol = null;
		}
		#endregion ** ctor

		#region ** disposing

		/// <summary>
		/// Releases the unmanaged resources used by the <see cref="Control" />
		/// and its child controls and optionally releases the managed resources.
		/// </summary>
		protected override void Dispose (bool disposing)
		{
			base.Dispose (disposing);
		}
		#endregion ** disposing

		#region ** compactframework licensing

		private string _supportInfo = "";

		/// <summary>
		/// A string you can set to provide any support information you
		/// want to get from the user (either an Email address, Web URL,
		/// or just general text).
		/// </summary>
		
		public string SupportInfo
		{
			get { return _supportInfo; }
			set
			{
				_supportInfo = value;
				CompactProviderInfo.Validate(this);
			}
		}

		#endregion ** compactframework licensing

		#region ** indexers

		///<summary>
		/// Gets or sets a value for a specified row and column.
		/// </summary>
		public object this[int row, int col]
		{
			get { return this.GetData(row, col); }
			set { this.SetData(row, col, value); }
		}
		///<summary>
		/// Gets or sets a value for a specified row and column name.
		/// </summary>
		public object this[int row, string colName]
		{
			get { return this.GetData(row, this.Cols[colName].Index); }
			set { this.SetData(row, this.Cols[colName].Index, value); }
		}
		#endregion ** indexers

		#region ** protected events

		//----------------------------------------------------
		// events
		/// <summary>
		/// Raised after grid properties or content change.
		/// </summary>
		public event GridChangedEventHandler GridChanged;
		/// <summary>
		/// Raised before the grid processes a mouse button press.
		/// </summary>
		public event BeforeMouseDownEventHandler BeforeMouseDown;
		/// <summary>
		/// Raised when the user starts dragging rows.
		/// </summary>
		public event DragRowColEventHandler BeforeDragRow;
		/// <summary>
		/// Raised when the user finishes dragging rows.
		/// </summary>
		public event DragRowColEventHandler AfterDragRow; 

		/// <summary>
		/// Raised when the user starts dragging columns.
		/// </summary>
		public event DragRowColEventHandler BeforeDragColumn; 
		/// <summary>
		/// Raised when the user finishes dragging columns.
		/// </summary>
		public event DragRowColEventHandler AfterDragColumn;
		/// <summary>
		/// Raised before sorting begins.
		/// </summary>
		public event SortColEventHandler BeforeSort;
		/// <summary>
		/// Raised after sorting completes.
		/// </summary>
		public event SortColEventHandler AfterSort;
		/// <summary>
		/// Raised before a row is autosized.
		/// </summary>
		public event RowColEventHandler BeforeAutosizeRow;
		/// <summary>
		/// Raised before a column is autosized.
		/// </summary>
		public event RowColEventHandler BeforeAutosizeColumn;
		/// <summary>
		/// Raised before a row is resized.
		/// </summary>
		public event RowColEventHandler BeforeResizeRow;

		/// <summary>
		/// Raised after a row is resized.
		/// </summary>
		public event RowColEventHandler AfterResizeRow;
		/// <summary>
		/// Raised before a column is resized.
		/// </summary>
		public event RowColEventHandler BeforeResizeColumn;
		/// <summary>
		/// Raised after a column is resized.
		/// </summary>
		public event RowColEventHandler AfterResizeColumn;
		/// <summary>
		/// Raised before more rows are frozen.
		/// </summary>
		public event RowColEventHandler BeforeFreezeRow;

		/// <summary>
		/// Raised after more rows are frozen.
		/// </summary>
		public event RowColEventHandler AfterFreezeRow;
		/// <summary>
		/// Raised before more columns are frozen.
		/// </summary>
		public event RowColEventHandler BeforeFreezeColumn;
		/// <summary>
		/// Raised after more columns are frozen.
		/// </summary>
		public event RowColEventHandler AfterFreezeColumn;
		/// <summary>
		/// Raised before scrolling
		/// </summary>
		public event RangeEventHandler BeforeScroll;
		/// <summary>
		/// Raised after scrolling
		/// </summary>
		public event RangeEventHandler AfterScroll;

		/// <summary>
		/// Raised before scroll tip (ScrollTrack) is displayed.
		/// </summary>
		public event RowColEventHandler BeforeScrollTip;
		/// <summary>
		/// Raised before the cursor cell changes.
		/// </summary>
		public event RangeEventHandler BeforeRowColChange;
		/// <summary>
		/// Raised after the cursor cell changes.
		/// </summary>
		public event RangeEventHandler AfterRowColChange;
		/// <summary>
		/// Raised before the selection changes.
		/// </summary>
		public event RangeEventHandler BeforeSelChange;
		/// <summary>
		/// Raised after the selection changes.
		/// </summary>
		public event RangeEventHandler AfterSelChange;
		/// <summary>
		/// Raised after the cell cursor moves to a different cell.
		/// </summary>
		public event EventHandler RowColChange;
		/// <summary>
		/// Raised after the selection changes.
		/// </summary>
		public event EventHandler SelChange;

		/// <summary>
		/// Raised before the cell cursor leaves a cell.
		/// </summary>
		public event EventHandler LeaveCell;
		/// <summary>
		/// Raised after the cell cursor enters a cell.
		/// </summary>
		public event EventHandler EnterCell;
		/// <summary>
		/// Raised before editing begins.
		/// </summary>
		public event RowColEventHandler StartEdit;
		/// <summary>
		/// Raised before editing begins.
		/// </summary>
		public event RowColEventHandler BeforeEdit;
		/// <summary>
		/// Raised after editing ends.
		/// </summary>
		public event RowColEventHandler AfterEdit;
		/// <summary>
		/// Raised when a cell button is clicked.
		/// </summary>
		public event RowColEventHandler CellButtonClick;
		/// <summary>
		/// Raised when the editor is set up.
		/// This is typically used to set whatever mask and list should be used by the editor.
		/// </summary>
		public event RowColEventHandler SetupEditor;	

		/// <summary>
		/// Raised when editing ends.
		/// </summary>
		public event ValidateEditEventHandler ValidateEdit;
		/// <summary>
		/// Raised when the value of a combo box is changed.
		/// </summary>
		public event EventHandler ChangeEdit;
		/// <summary>
		/// Raised when a combo box is closed.
		/// </summary>
		public event RowColEventHandler ComboCloseUp;
		/// <summary>
		/// Raised when a combo box is opened.
		/// </summary>
		public event RowColEventHandler ComboDropDown;

		/// <summary>
		/// Raised when a key is pressed on the cell editor.
		/// </summary>
		public event KeyEditEventHandler KeyDownEdit;
		/// <summary>
		/// Raised when a key is released on the cell editor.
		/// </summary>
		public event KeyEditEventHandler KeyUpEdit;
		/// <summary>
		/// Raised when a key is pressed on the cell editor.
		/// </summary>
		public event KeyPressEditEventHandler KeyPressEdit;
		/// <summary>
		/// Raised when the value stored in a cell changes.
		/// </summary>
		public event RowColEventHandler CellChanged;

		/// <summary>
		/// Raised after the data from the data source is refreshed.
		/// </summary>
		public event ListChangedEventHandler AfterDataRefresh;

		/// <summary>
		/// Raised when a node is about to change its state from collapsed to expanded or vice-versa.
		/// </summary>
		public event RowColEventHandler BeforeCollapse;
		/// <summary>
		/// Raised after a node has become collapsed or expanded.
		/// </summary>
		public event RowColEventHandler AfterCollapse;

		/// <summary>
		/// Raised when an error occurs within the control.
		/// </summary>
		public event GridErrorEventHandler GridError;
		/// <summary>
		/// Raised when a cell is painted in owner-draw mode. Can be used to create custom painting effects.
		/// </summary>
		public event OwnerDrawCellEventHandler OwnerDrawCell;

		//----------------------------------------------------
		// overrides
		/// <summary>
		/// Raises the <see cref="BeforeDragRow"/> and 
		/// <see cref="BeforeDragColumn"/> events.
		/// </summary>
		protected internal virtual void OnBeforeDragRowCol(DragRowColEventArgs e)
		{
			if (e.Col > -1 && BeforeDragColumn != null)
			{
				BeforeDragColumn(this, e);
			}
			if (e.Row > -1 && BeforeDragRow != null)
			{
				BeforeDragRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="AfterDragRow"/> and 
		/// <see cref="AfterDragColumn"/> events.
		/// </summary>
		protected internal virtual void OnAfterDragRowCol(DragRowColEventArgs e)
		{
			if (e.Col > -1 && AfterDragColumn != null)
			{
				AfterDragColumn(this, e);
			}
			if (e.Row > -1 && AfterDragRow != null)
			{
				AfterDragRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="BeforeAutosizeRow"/>
		/// and <see cref="BeforeAutosizeColumn"/> events.
		/// </summary>
		protected internal virtual void OnBeforeAutosizeRowCol(RowColEventArgs e)
		{
			if (e.Col > -1 && BeforeAutosizeColumn != null)
			{
				BeforeAutosizeColumn(this, e);
			}
			if (e.Row > -1 && BeforeAutosizeRow != null)
			{
				BeforeAutosizeRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="BeforeResizeRow"/>
		/// and <see cref="BeforeResizeColumn"/> events.
		/// </summary>
		protected internal virtual void OnBeforeResizeRowCol(RowColEventArgs e)
		{
			if (e.Col > -1 && BeforeResizeColumn != null)
			{
				BeforeResizeColumn(this, e);
			}
			if (e.Row > -1 && BeforeResizeRow != null)
			{
				BeforeResizeRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="AfterResizeRow"/>
		/// and <see cref="AfterResizeColumn"/> events.
		/// </summary>
		protected internal virtual void OnAfterResizeRowCol(RowColEventArgs e)
		{
			if (e.Col > -1 && AfterResizeColumn != null)
			{
				AfterResizeColumn(this, e);
			}
			if (e.Row > -1 && AfterResizeRow != null)
			{
				AfterResizeRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="BeforeFreezeRow"/>
		/// and <see cref="BeforeFreezeColumn"/> events.
		/// </summary>
		protected internal virtual void OnBeforeFreezeRowCol(RowColEventArgs e)
		{
			if (e.Col > -1 && BeforeFreezeColumn != null)
			{
				BeforeFreezeColumn(this, e);
			}
			if (e.Row > -1 && BeforeFreezeRow != null)
			{
				BeforeFreezeRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="AfterFreezeRow"/>
		/// and <see cref="AfterFreezeColumn"/> events.
		/// </summary>
		protected internal virtual void OnAfterFreezeRowCol(RowColEventArgs e)
		{
			if (e.Col > -1 && AfterFreezeColumn != null)
			{
				AfterFreezeColumn(this, e);
			}
			if (e.Row > -1 && AfterFreezeRow != null)
			{
				AfterFreezeRow(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="BeforeRowColChange"/> and
		/// <see cref="BeforeSelChange"/> events.
		/// </summary>
		protected internal virtual void OnBeforeSelChange()
		{
			CellRange rgOld = SelHandler._oldRange;
			CellRange rgNew = SelHandler._newRange;
			bool rowColChange = (rgOld.r1 != rgNew.r1 || rgOld.c1 != rgNew.c1);
			bool selChange = (rgOld.r2 != rgNew.r2 || rgOld.c2 != rgNew.c2);
			RangeEventArgs e = null;

			// need some event args?
			if (selChange || rowColChange)
			{
				e = new RangeEventArgs(rgOld, rgNew);
			}
		
			// call rowcol event
			SelHandler._selCancel = false;
			if (rowColChange)
			{
				if (LeaveCell != null)
				{
					LeaveCell(this, EventArgs.Empty);
				}
				if (BeforeRowColChange != null)
				{
					BeforeRowColChange(this, e);
					SelHandler._selCancel = e.Cancel;
				}
			}
			if (SelHandler._selCancel) //	if we are going to be cancelling don't even bother with sel change
				return;
						
			// call selection change event
			if (rowColChange || selChange)
			{
				if (BeforeSelChange != null)
				{
					BeforeSelChange(this, e);
					SelHandler._selCancel = e.Cancel;
				}
			}
		}

		/// <summary>
		/// Raises the <see cref="AfterRowColChange"/> and <see cref="AfterSelChange"/> events.
		/// </summary>
		protected internal virtual void OnAfterSelChange()
		{
			CellRange rgOld = SelHandler._oldRange;
			CellRange rgNew = SelHandler._newRange;
			bool rowColChange = (rgOld.r1 != rgNew.r1 || rgOld.c1 != rgNew.c1);
			bool selChange = (rgOld.r2 != rgNew.r2 || rgOld.c2 != rgNew.c2);
			RangeEventArgs e = null;

			// need to fire events?
			if (selChange || rowColChange)
			{
				e = new RangeEventArgs(rgOld, rgNew);
			}

			// call selchange event
			if (rowColChange)
			{
				if (EnterCell != null)
				{
					EnterCell(this, EventArgs.Empty);
				}
				if (RowColChange != null)
				{
					RowColChange(this, EventArgs.Empty);
				}
				if (AfterRowColChange != null)
				{
					AfterRowColChange(this, e);
				}
			}

			// has the selection changed?
			if (selChange || rowColChange)
			{
				if (SelChange != null)
				{
					SelChange(this, EventArgs.Empty);
				}
				if (AfterSelChange != null)
				{
					AfterSelChange(this, e);
				}
			}
		}

		internal bool CanStartEdit(int row, int col)
		{
			if (!this.AllowEditing ||
				_grid.IsBadRowCol(row, col))
			{
				return false;
			}
			if (!this.Cols[col].AllowEditing ||
				!this.Rows[row].AllowEditing)
			{
				return false;
			}
			if (BeforeEdit != null)
			{
				RowColEventArgs e = new RowColEventArgs(row, col);
				BeforeEdit(this, e);
				if (e.Cancel)
				{
					return false;
				}
			}
			return true;
		}
		/// <summary>
		/// Raises the <see cref="AfterEdit"/> event.
		/// </summary>
		protected internal virtual void OnAfterEdit(int row, int col)
		{
			if (AfterEdit != null)
			{
				AfterEdit(this, new RowColEventArgs(row, col));
			}
		}
		/// <summary>
		/// Raises the <see cref="SetupEditor"/> event.
		/// </summary>
		protected internal virtual void OnSetupEditor(int row, int col)
		{
			if (SetupEditor != null)
			{
				SetupEditor(this, new RowColEventArgs(row, col));
			}
		}
		/// <summary>
		/// Raises the <see cref="ChangeEdit"/> event.
		/// </summary>
		protected internal virtual void OnChangeEdit()
		{
			if (ChangeEdit != null)
			{
				ChangeEdit(this, EventArgs.Empty);
			}
		} 
		/// <summary>
		/// Raises the <see cref="CellButtonClick"/> event.
		/// </summary>
		protected internal virtual void OnCellButtonClick(int row, int col)
		{
			if (CellButtonClick != null)
			{
				CellButtonClick(this, new RowColEventArgs(row, col));
			}
		}
		/// <summary>
		/// Raises the <see cref="ComboDropDown"/> event.
		/// </summary>
		protected internal virtual void OnComboDropDown(int row, int col)
		{
			if (ComboDropDown != null)
			{
				ComboDropDown(this, new RowColEventArgs(row, col));
			}
		}
		/// <summary>
		/// Raises the <see cref="ComboCloseUp"/> event.
		/// </summary>
		protected internal virtual void OnComboCloseUp(int row, int col)
		{
			if (ComboCloseUp != null)
			{
				ComboCloseUp(this, new RowColEventArgs(row, col));
			}
		}
		/// <summary>
		/// Raises the <see cref="KeyUpEdit"/> event.
		/// </summary>
		protected internal virtual bool OnKeyUpEdit(int row, int col, KeyEventArgs e)
		{
			if (KeyUpEdit == null)
			{
				return false;
			}
			KeyEditEventArgs e2 = new KeyEditEventArgs(row, col, e);
			KeyUpEdit(this, e2);
			return e2.Handled;
		}
		/// <summary>
		/// Raises the <see cref="KeyDownEdit"/> event.
		/// </summary>
		protected internal virtual bool OnKeyDownEdit(int row, int col, KeyEventArgs e)
		{
			if (KeyDownEdit == null)
			{
				return false;
			}
			KeyEditEventArgs e2 = new KeyEditEventArgs(row, col, e);
			KeyDownEdit(this, e2);
			return e2.Handled;
		}
		/// <summary>
		/// Raises the <see cref="KeyPressEdit"/> event.
		/// </summary>
		protected internal virtual bool OnKeyPressEdit(int row, int col, KeyPressEventArgs e)
		{
			if (KeyPressEdit == null)
			{
				return false;
			}
			KeyPressEditEventArgs e2 = new KeyPressEditEventArgs(row, col, e);
			KeyPressEdit(this, e2);
			return e2.Handled;
		}
		/// <summary>
		/// Raises the <see cref="StartEdit"/> event.
		/// </summary>
		protected internal virtual bool OnStartEdit(int row, int col)
		{
			if (StartEdit == null)
			{
				return false;
			}
			RowColEventArgs e = new RowColEventArgs(row, col);
			StartEdit(this, e);
			Invalidate(row, col);
			return e.Cancel;
		}
		/// <summary>
		/// Raises the <see cref="ValidateEdit"/> event.
		/// </summary>
		protected internal virtual bool OnValidateEdit(int row, int col, bool valid)
		{
			if (ValidateEdit == null)
			{
				return !valid;
			}
			CheckEnum chk = GetNextCheckValue(row, col);
			ValidateEditEventArgs e = new ValidateEditEventArgs(row, col, chk);
			e.Cancel = !valid;
			if (_validating)
			{
				return true;
			}
			_validating = true;
			ValidateEdit(this, e);
			_validating = false;
			return e.Cancel;
		}
		internal bool OnValidateEdit(int row, int col)
		{
			return OnValidateEdit(row, col, true);
		}
		/// <summary>
		/// Raises the <see cref="AfterDataRefresh"/> event.
		/// </summary>
		protected internal virtual void OnDataRefresh(ListChangedEventArgs e)
		{
			if (AfterDataRefresh != null)
			{
				AfterDataRefresh(this, e);
			}
		}
		/// <summary>
		/// Raises the <see cref="CellChanged"/> event.
		/// </summary>
		protected internal virtual void OnCellChanged(int row, int col)
		{
			if (CellChanged != null)
			{
				CellChanged(this, new RowColEventArgs(row, col));
			}
		}
		/// <summary>
		/// Raises the <see cref="BeforeCollapse"/> event.
		/// </summary>
		protected internal virtual void OnBeforeCollapse(int row)
		{
			if (BeforeCollapse == null)
			{
				return;
			}
			RowColEventArgs e = new RowColEventArgs(row, _grid._tree.Column);
			BeforeCollapse(this, e);
			_grid._tree._cancel = e.Cancel;
		}
		/// <summary>
		/// Raises the <see cref="AfterCollapse"/> event.
		/// </summary>
		protected internal virtual void OnAfterCollapse(int row)
		{
			if (AfterCollapse == null)
			{
				return;
			}
			RowColEventArgs e = new RowColEventArgs(row, _grid._tree.Column);
			AfterCollapse(this, e);
		}
		/// <summary>
		/// Raises the <see cref="GridError"/> event.
		/// </summary>
		protected internal virtual void OnGridError(int row, int col, Exception exception, bool handled)
		{
			if (GridError != null)
			{
				GridErrorEventArgs e = new GridErrorEventArgs(row, col, exception, handled);
				GridError(this, e);
				handled = e.Handled;
			}
			if (!handled)
			{
				throw exception;
			}
		}
		#endregion ** protected events

		#region ** public/private methods

		/// <summary>
		/// Gets or sets the text associated with this control.
		/// </summary>
		[Browsable(false)]
		public override string Text
		{
			get { return base.Text; }
			set { base.Text = value; }
		}

		/// <summary>
		/// Returns a reference to the <see cref="CellStyle"/> used to show a given cell.
		/// </summary>
		[C1Description("CellStyle", "Gets or sets the style used to show a cell.")]
		public CellStyle GetCellStyle(int row, int col)
		{
			C1.Win.C1FlexGrid.Util.Styles.Style s = _grid.GetCellStyle(row, col);
			return s != null ? new CellStyle(s) : null;
		}

		/// <summary>
		/// Sets the <see cref="CellStyle"/> object used to show a given cell.
		/// </summary>
		public void SetCellStyle(int row, int col, CellStyle newStyle)
		{
			C1.Win.C1FlexGrid.Util.Styles.Style s = (newStyle != null) ? newStyle._style : null;
			_grid.SetCellStyle(row, col, s);
		}

		/// <summary>
		/// Returns a reference to the <see cref="CellStyle"/> used to show a given cell.
		/// </summary>
		/// <param name="row">Row to retrieve this style for.</param>
		/// <param name="col">Column to retrieve this style for.</param>
		/// <returns><see cref="CellStyle"/> for the passed row/column</returns>
		public CellStyle GetCellStyleDisplay(int row, int col)
		{
			C1.Win.C1FlexGrid.Util.Styles.Style s = this.GetStyleDisplay(row, col);
			return new CellStyle(s);
		}

		/// <summary>
		/// Gets the image used to display a given cell.
		/// </summary>
		[C1Description("GetCellImage", "Gets or sets the image in a grid cell.")]
		public Image GetCellImage(int row, int col)
		{
			return _grid.GetCellImage(row, col);
		}

		/// <summary>
		/// Sets the image used to display a given cell.
		/// </summary>
		public void SetCellImage(int row, int col, Image newImage)
		{
			_grid.SetCellImage(row, col, newImage);
		}

		/// <summary>
		/// Enables to the user to resize rows and/or columns of the grid with the mouse.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AllowResizing", "Allow the user to resize rows and/or columns with the mouse.")]
		[Browsable(true), DefaultValue(AllowResizingEnum.Columns)]
		public AllowResizingEnum AllowResizing
		{
			get
			{
				return _allowResizing;
			}
			set
			{
				_allowResizing = value;
			}
		}
		/// <summary>
		/// Enables to the user to freeze rows and/or columns of the grid with the mouse.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AllowFreezing", "Allow the user to freeze rows and/or columns with the mouse.")]
		[Browsable(true), DefaultValue(AllowFreezingEnum.None)]
		public AllowFreezingEnum AllowFreezing
		{
			get
			{
				return _allowFreezing;
			}
			set
			{
				_allowFreezing = value;
			}
		}
		/// <summary>
		/// Enables to the user to rearrange rows and/or columns of the grid with the mouse.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AllowDragging", "Allow the user to drag rows and/or columns.")]
		[Browsable(true), DefaultValue(AllowDraggingEnum.Columns)]
		public AllowDraggingEnum AllowDragging
		{
			get
			{
				return _allowDragging;
			}
			set
			{
				_allowDragging = value;
			}
		}
		/// <summary>
		/// Gets or sets when to highlight selected cells: Never/Always/WithFocus.
		/// </summary>
		[Category("Appearance")]
		[C1Description("HighLight", "Gets or sets when to highlight selected cells.")]
		[DefaultValue(HighLightEnum.Always), Browsable(true)]
		public HighLightEnum HighLight
		{
			get
			{
				return _highLight;
			}
			set
			{
				if (_highLight == value) return;
				_highLight = value;
				Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets the type of focus rectangle to display around the focused cell.
		/// </summary>
		[Category("Appearance")]
		[C1Description("FocusRect", "Gets or sets the type of focus rectangle to display.")]
		[DefaultValue(FocusRectEnum.Light), Browsable(true)]
		public FocusRectEnum FocusRect
		{
			get
			{
				return _focusRect;
			}
			set
			{
				if (_focusRect == value) return;
				_focusRect = value;
				Invalidate(SelHandler.GetCursor());
			}
		}
		/// <summary>
		/// Gets or sets whether the user is allowed to edit the cells in the grid.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AllowEditing", "Allow the user to edit grid contents.")]
		[Browsable(true), DefaultValue(true)]
		public bool AllowEditing
		{
			get
			{
				return _allowEditing;
			}
			set
			{
				_allowEditing = value;
			}
		}

		/// <summary>
		/// Gets or sets when to draw combo buttons on cells: Never/Always/WithFocus/WhenEditing.
		/// </summary>
		[Category("Appearance")]
		[C1Description("ShowButtons", "Draw combo buttons on cells without the cursor.")]
		[DefaultValue(ShowButtonsEnum.WithFocus), Browsable(true)]
		public ShowButtonsEnum ShowButtons
		{
			get
			{
				return _showButtons;
			}
			set
			{
				_showButtons = value;
				this.Invalidate();
			}
		}

		/// <summary>
		/// Gets or sets whether to show DB-style cursors on the fixed cells of the current row.
		/// </summary>
		[Category("Appearance")]
		[C1Description("ShowCursor", "Show DB-style cursor on fixed column.")]
		[DefaultValue(false), Browsable(true)]
		public bool ShowCursor
		{
			get
			{
				return _showCursor;
			}
			set
			{
				_showCursor = value;
				this.Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets whether to show sorting symbols (up/down glyphs) on the column headers.
		/// </summary>
		[Category("Appearance")]
		[C1Description("ShowSort", "Show sorting glyph (triangle) on the headers of sorted columns.")]
		[DefaultValue(true), Browsable(true)]
		public bool ShowSort
		{
			get
			{
				return _showSort;
			}
			set
			{
				_showSort = value;
				this.Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets whether the user can sort a column by clicking on its headers.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AllowSorting", "Allow the user to sort columns by clicking on the header cell.")]
		[DefaultValue(AllowSortingEnum.SingleColumn), Browsable(true)]
		public AllowSortingEnum AllowSorting
		{
			get
			{
				return _allowSorting;
			}
			set
			{
				_allowSorting = value;
				this.Invalidate();
			}
		}
		
		/// <summary>
		/// Gets or sets whether the last column should be extended to cover all the available space.
		/// </summary>
		[C1Category("Layout")]
		[C1Description("ExtendLastCol", "Determines whether the last column should be extended to fill the control.")]
		[Browsable(true), DefaultValue(false)]
		public bool ExtendLastCol
		{
			get
			{
				return _extendLastCol;
			}
			set
			{
				if (_extendLastCol == value) return;
				_extendLastCol = value;
				this.Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets the grid's current row.
		/// (This is the row where editing and selection start, and determines where the cursor is).
		/// </summary>
		[Browsable(false), C1Description("Row", "Gets or sets the row that contains the cursor.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Row
		{
			get
			{
				return SelHandler._range.r1;
			}
			set
			{
				this.Select(value, this.Col);
			}
		}
		/// <summary>
		/// Gets or sets the grid's current column.
		/// (This is the column where editing and selection start, and determines where the cursor is).
		/// </summary>
		[Browsable(false), C1Description("Col", "Gets or sets the column that contains the cursor.")]	
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int Col
		{
			get
			{
				return SelHandler._range.c1;
			}
			set
			{
				this.Select(this.Row, value);
			}
		}
		/// <summary>
		/// Gets or sets the last row in the current selection.
		/// (This is the row where editing and selection end).
		/// </summary>
		[Browsable(false), C1Description("RowSel", "Gets or sets the last row in the current selection.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int RowSel
		{
			get
			{
				return SelHandler._range.r2;
			}
			set
			{
				this.ExtendSelection(value, this.ColSel, false);
			}
		}
		/// <summary>
		/// Gets or sets the last column in the current selection.
		/// (This is the column where editing and selection end).
		/// </summary>
		[Browsable(false), C1Description("ColSel", "Gets or sets the last column in the current selection.")]	
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int ColSel
		{
			get
			{
				return SelHandler._range.c2;
			}
			set
			{
				this.ExtendSelection(this.RowSel, value, false);
			}
		}
		/// <summary>
		/// Gets the row collection.
		/// </summary>
		[C1Description("Rows", "Row collection."), C1Category("Layout")]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]    
		[Browsable(true)]
		public RowCollection Rows
		{
			get
			{
				return _grid._rows;
			}
		}
		/// <summary>
		/// Gets the column collection.
		/// </summary>
		[C1Category("Layout")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]    
		[C1Description("Cols", "Column collection.")]
		[Browsable(true)]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		
		public ColumnCollection Cols
		{
			get
			{
				return _grid._cols;
			}
		}
		/// <summary>
		/// Gets or sets the first visible column in the scrollable area of the grid.
		/// </summary>
		[Browsable(false), C1Description("LeftCol", "Gets or sets the first visible column in the scrollable area.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int LeftCol
		{
			get
			{
				return _viewRange.c1;
			}
			set
			{
				int min = Cols.Fixed + Cols.Frozen;
				if (value < min)
				{
					value = min;
				}
				if (value >= Cols.Count)
				{
					value = Cols.Count - 1;
				}
				if (value < min) 
				{	// grid can be empty 
					return;
				}
				int scroll = Cols[value].Left - Cols[min].Left;
				int max = ScrollBarHorz.Maximum - ClientRectangle.Width + 1;
				if (scroll > max)
				{
					scroll = max;
				}
				this.ScrollPosition = new Point(-scroll, this.ScrollPosition.Y);
			}
		}
		/// <summary>
		/// Gets or sets the first visible row in the scrollable area of the grid.
		/// </summary>
		[Browsable(false), C1Description("TopRow", "Gets or sets the first visible row in the scrollable area.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int TopRow
		{
			get
			{
				return _viewRange.r1;
			}
			set
			{
				int min = Rows.Fixed + Rows.Frozen;
				if (value < min)
				{
					value = min;
				}
				if (value >= Rows.Count)
				{
					value = Rows.Count - 1;
				}
				if (value < min)
				{	// grid can be empty
					return;
				}
				int scroll = Rows[value].Top - Rows[min].Top;
				int max = ScrollBarVert.Maximum - ClientRectangle.Height + 1;
				if (scroll > max)
				{
					scroll = max;
				}
				this.ScrollPosition = new Point(this.ScrollPosition.X, -scroll);
			}
		}
		/// <summary>
		/// Gets the last visible column in the scrollable area of the grid.
		/// </summary>
		[Browsable(false), C1Description("RightCol", "Gets the last visible column in the scrollable area.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int RightCol
		{
			get
			{
				return _viewRange.c2;
			}
		}
		/// <summary>
		/// Gets the last visible row in the scrollable area of the grid.
		/// </summary>
		[Browsable(false), C1Description("BottomRow", "Gets the last visible row in the scrollable area.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int BottomRow
		{
			get
			{
				return _viewRange.r2;
			}
		}

		//------------------------------------------------------------
		#region --get/set data

		/// <summary>
		/// Stores a value in the grid.
		/// </summary>
		/// <param name="row">The row index (can be negative for fixed cells).</param>
		/// <param name="col">The column index (can be negative for fixed cells).</param>
		/// <param name="data">The value to be stored in the cell.</param>
		/// <param name="coerce">Whether to coerce the value to the type stored in the column.</param>
		/// <returns>True on success, false on failure.</returns>
		[C1Description("SetData", "Stores a value in the grid.")]
		public virtual bool SetData(int row, int col, object data, bool coerce)
		{
			return this.SetDataInternal(row, col, data, coerce);
		}

		/// <summary>
		/// Stores a value in the grid.
		/// </summary>
		/// <param name="rg">The cell range to store the data in.</param>
		/// <param name="data">The value to be stored in the cell.</param>
		/// <param name="coerce">Whether to coerce the value to the type stored in the column.</param>
		/// <returns>True on success, false on failure.</returns>
		public virtual bool SetData(CellRange rg, object data, bool coerce)
		{
			bool ok = true;
			rg.Normalize();
			for (int r = rg.r1; r <= rg.r2; r++)
			{
				for (int c = rg.c1; c <= rg.c2; c++)
				{
					if (!SetDataInternal(r, c, data, coerce)) ok = false;
				}
			}
			return ok;
		}

		/// <summary>
		/// Stores a value in the grid.
		/// </summary>
		/// <param name="row">The row index (can be negative for fixed cells).</param>
		/// <param name="col">The column index (can be negative for fixed cells).</param>
		/// <param name="data">The value to be stored in the cell.</param>
		/// <returns>True on success, false on failure.</returns>
		public virtual bool SetData(int row, int col, object data)
		{
			return this.SetData(row, col, data, true);
		}

		/// <summary>
		/// Stores a value in the grid.
		/// </summary>
		/// <param name="rg">The cell range to store the data in.</param>
		/// <param name="data">The value to be stored in the cell.</param>
		/// <returns>True on success, false on failure.</returns>
		public virtual bool SetData(CellRange rg, object data)
		{
			return this.SetData(rg, data, true);
		}

		/// <summary>
		/// Gets a value stored in the grid.
		/// </summary>
		/// <param name="row">The row index (can be negative for fixed cells).</param>
		/// <param name="col">The column index (can be negative for fixed cells).</param>
		/// <returns>The value stored in the cell.</returns>
		[C1Description("GetData", "Gets a value from the grid.")]
		public virtual object GetData(int row, int col)
		{
			return _grid.GetData(row, col);
		}
		public virtual object GetData(int row, string colName)
		{
			return this.GetData(row, Cols[colName].Index);
		}

		/// <summary>
		/// Gets a formatted value stored in the grid.
		/// </summary>
		/// <param name="row">The row index.</param>
		/// <param name="col">The column index.</param>
		/// <returns>A formatted string containing the contents of the cell.</returns>
		[C1Description("GetDataDisplay", "Gets a formatted value from the grid.")]
		public virtual string GetDataDisplay(int row, int col)
		{
			return _grid.GetDataDisplay(row, col);
		}
		public virtual string GetDataDisplay(int row, string colName)
		{
			return this.GetDataDisplay(row, Cols[colName].Index);
		}
        
		/// <summary>
		/// Gets or sets the selection mode.
		/// Can be Cell/Row/Column/Range/ListBox.
		/// </summary>
		[Browsable(true)]
		[DefaultValue(SelectionModeEnum.Default)]
		[C1Description("SelectionMode", "Gets or sets the grid selection mode.")]
		[Category("Behavior")]
		public SelectionModeEnum SelectionMode
		{
			get
			{
				return SelHandler.SelectionMode;
			}
			set
			{
				SelHandler.SelectionMode = value;
			}
		}

		/// <summary>
		/// Selects a range of cells in the grid.
		/// </summary>
		/// <param name="rg">The <see cref="CellRange"/> object containing the range to select.</param>
		/// <param name="show">Whether to scroll the range into view.</param>
		[C1Description("Select", "Select a cell or range.")]
		public void Select(CellRange rg, bool show)
		{
			SelHandler.Select(this, rg, show);
		}

		/// <summary>
		/// Selects a range of cells in the grid.
		/// </summary>
		/// <param name="rg">The <see cref="CellRange"/> object containing the range to select.</param>
		public void Select(CellRange rg)
		{
			this.Select(rg, true);
		}
		/// <summary>
		/// Selects a range of cells in the grid.
		/// </summary>
		/// <param name="row">The row index for the anchor of the range.</param>
		/// <param name="col">The column index for the anchor of the range.</param>
		/// <param name="rowSel">The row index for the end of the range.</param>
		/// <param name="colSel">The column index for the end of the range.</param>
		/// <param name="show">Whether to scroll the range into view.</param>
		public void Select(int row, int col, int rowSel, int colSel, bool show)
		{
			this.Select(new CellRange(_grid, row, col, rowSel, colSel), show);
		}

		/// <summary>
		/// Selects a range of cells in the grid.
		/// </summary>
		/// <param name="row">The row index for the anchor of the range.</param>
		/// <param name="col">The column index for the anchor of the range.</param>
		/// <param name="rowSel">The row index for the end of the range.</param>
		/// <param name="colSel">The column index for the end of the range.</param>
		public void Select(int row, int col, int rowSel, int colSel)
		{
			this.Select(row, col, rowSel, colSel, true);
		}
		/// <summary>
		/// Selects a cell in the grid.
		/// </summary>
		/// <param name="row">The row index of the cell.</param>
		/// <param name="col">The column index of the cell.</param>
		/// <param name="show">Whether to scroll the cell into view.</param>
		public void Select(int row, int col, bool show)
		{
			this.Select(row, col, row, col, show);
		}
		/// <summary>
		/// Selects a cell in the grid.
		/// </summary>
		/// <param name="row">The row index of the cell.</param>
		/// <param name="col">The column index of the cell.</param>
		public void Select(int row, int col)
		{
			this.Select(row, col, true);
		}

		/// <summary>
		/// Selects a cell in the grid.
		/// </summary>
		/// <param name="pt">A <see cref="Point"/> that specifies the row and column index of the cell.</param>
		/// <param name="show">Whether to scroll the cell into view.</param>
		internal void Select(Point pt, bool show)
		{
			this.Select(pt.Y, pt.X, show);
		}

		/// <summary>
		/// Selects a cell in the grid.
		/// </summary>
		/// <param name="pt">A <see cref="Point"/> that specifies the row and column index of the cell.</param>
		internal void Select(Point pt)
		{
			this.Select(pt, true);
		}

		/// <summary>
		/// Extends the current selection to a given cell.
		/// </summary>
		/// <param name="row">The row index of the end of the range.</param>
		/// <param name="col">The column index of the end of the range.</param>
		/// <param name="show">Whether to scroll the range into view.</param>
		internal void ExtendSelection(int row, int col, bool show)
		{
			CellRange rg = SelHandler.GetRange();
			this.Select(rg.r1, rg.c1, row, col, show);
		}
		/// <summary>
		/// Extends the current selection to a given cell.
		/// </summary>
		/// <param name="cell">A <see cref="Point"/> that specifies the row and column index of the end of the range.</param>
		/// <param name="show">Whether to scroll the range into view.</param>
		internal void ExtendSelection(Point cell, bool show)
		{
			ExtendSelection(cell.Y, cell.X, show);
		}
		/// <summary>
		/// Selects a row or a range of rows in the grid.
		/// </summary>
		/// <param name="row">The row index.</param>
		/// <param name="col">The column index.</param>
		/// <param name="select">Whether to adds to the selection or remove from it.</param>
		/// <param name="selRows">The row collection used to manipulate selection state.</param>
		internal void SelectList(int row, int col, bool select, RowCollection selRows) 
		{
			SelHandler.SelectList(this, row, col, select, selRows);
		}
		/// <summary>
		/// Gets a value indicating whether there is a defined cursor.
		/// </summary>
		internal bool HasCursor()
		{
			return SelHandler.HasCursor();
		}

		/// <summary>
		/// Sorts a column in the grid.
		/// </summary>
		/// <param name="order">The sort order (can be SortAscending or SortDescending).</param>
		/// <param name="col">The column index.</param>
		[C1Description("Sort", "Sort columns or ranges.")]
		public virtual void Sort(SortFlags order, int col)
		{
			this.Sort(order, col, col);
			this.ShowSortAt(order, col);
		}
		/// <summary>
		/// Sorts columns in the grid.
		/// </summary>
		/// <param name="order">The sort order (can be SortAscending or SortDescending).</param>
		/// <param name="col1">The first column in the range.</param>
		/// <param name="col2">The last column in the range.</param>
		public virtual void Sort(SortFlags order, int col1, int col2)
		{
			this.Sort(order, new CellRange(_grid, Rows.Fixed, col1, Rows.Count - 1, col2));
			this.ShowSortAt(order, col1);
		}
		/// <summary>
		/// Sorts a range of cells.
		/// </summary>
		/// <param name="order">The sort order (can be SortAscending or SortDescending).</param>
		/// <param name="rg">The range of cells to sort.</param>
		public virtual void Sort(SortFlags order, CellRange rg)
		{
			_grid.Sort(order, rg);
			this.ShowSortAt(order, -1);
		}
		/// <summary>
		/// Sorts the rows of the grid using a comparer.
		/// </summary>
		/// <param name="index">The index of the first element in the interval to sort.</param>
		/// <param name="count">The number of elements in the interval to sort.</param>
		/// <param name="compare">An object that implements the <see cref="IComparer"/> interface to use when comparing elements.</param>
		public virtual void Sort(int index, int count, IComparer compare)
		{
			_grid.Sort(index, count, compare);
			this.ShowSortAt(SortFlags.None, -1);
		}
		/// <summary>
		/// Sorts the rows of the grid using a comparer.
		/// </summary>
		/// <param name="compare">An object that implements the <see cref="IComparer"/> interface to use when comparing elements.</param>
		public virtual void Sort(IComparer compare)
		{
			_grid.Sort(Rows.Fixed, Rows.Count - Rows.Fixed, compare);
			this.ShowSortAt(SortFlags.None, -1);
		}

		/// <summary>
		/// Shows the sorting symbol in a column header cell.
		/// </summary>
		/// <param name="order">The <see cref="SortFlags"/> value to show in the cell.</param>
		/// <param name="col">The column to show the symbol in.</param>
		[C1Description("ShowSortAt", "Shows the sorting symbol on a column header.")]
		public void ShowSortAt(SortFlags order, int col)
		{
			_grid.ShowSortAt(order, col);
		}

		/// <summary>
		/// Gets a normalized CellRange representing the selected range (Row, Col, RowSel, ColSel).
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		[C1Description("Selection", "Returns the selected range (Row, Col, RowSel, ColSel) in normalized form.")]
		public virtual CellRange Selection
		{
			get
			{
				CellRange rg = SelHandler.GetRange();
				rg.Normalize();
				return rg;
			}
		}

		/// <summary>
		/// Returns the anchor point of the selected range (Row, Col).
		/// </summary>
		[C1Description("CursorCell", "Returns the anchor point of the selected range (Row, Col).")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public virtual CellRange CursorCell
		{
			get
			{
				CellRange r = SelHandler.GetRange();
				r.r2 = r.r1;
				r.c2 = r.c1;
				return r;
			}
		}
		/// <summary>
		/// Scrolls the grid to ensure that a cell is visible.
		/// </summary>
		/// <param name="row">The row index.</param>
		/// <param name="col">The column index.</param>
		[C1Description("ShowCell", "Scroll a cell into view.")]
		public virtual void ShowCell(int row, int col)
		{
			if (col > _viewRange.c1 && col < _viewRange.c2 &&
				row > _viewRange.r1 && row < _viewRange.r2)
			{
				return;
			}
			Rectangle oldr = this.GetCellRectDisplay(row, col);
			Rectangle r = oldr;
			Rectangle rc = this.ClientRectangle;

			// make sure cell is not off to the right
			int min = Cols.Fixed + Cols.Frozen;
			if (col >= min)
			{
				int left = Cols[min].Left;
				if (r.Right > rc.Right)
				{
					r.X -= r.Right - rc.Right;
				}
				if (r.X < left)
				{
					r.X = left;
				}
			}

			// make sure cell is not off to the bottom
			int minRow = Rows.Fixed + Rows.Frozen;
			if (row >= minRow)
			{
				int top = Rows[minRow].Top;
				if (r.Bottom > rc.Bottom)
				{
					r.Y -= r.Bottom - rc.Bottom;
				}
				if (r.Y < top)
				{
					r.Y = top;
				}
			}

			// need to scroll?
			if (r.X != oldr.X || r.Y != oldr.Y)
			{
				Point p = this.ScrollPosition;
				p.Offset(r.X - oldr.X, r.Y - oldr.Y);
				this.ScrollPosition = p;
			}
		}
		/// <summary>
		/// Invalidates a cell causing it to be redrawn.
		/// </summary>
		/// <param name="row">The row index.</param>
		/// <param name="col">The column index.</param>
		[C1Description("Invalidate", "Invalidate a cell or range.")]
		public void Invalidate(int row, int col)
		{
			this.Invalidate(new CellRange(_grid, row, col));
		}
		/// <summary>
		/// Invalidates a range of cells, causing the range to be redrawn.
		/// </summary>
		/// <param name="row1">The row index for the upper-left corner of the range.</param>
		/// <param name="col1">The column index for the upper-left corner of the range.</param>
		/// <param name="row2">The row index for the lower-right corner of the range.</param>
		/// <param name="col2">The column index for the lower-right corner of the range.</param>
		public void Invalidate(int row1, int col1, int row2, int col2)
		{
			this.Invalidate(new CellRange(_grid, row1, col1, row2, col2));
		}
		/// <summary>
		/// Invalidates a range of cells, causing the range to be redrawn.
		/// </summary>
		/// <param name="rg">The <see cref="CellRange"/> that represents the range to invalidate.</param>
		public virtual void Invalidate(CellRange rg)
		{
			if (!this.Redraw) return;
			Rectangle r = this.GetCellRectDisplay(rg.r1, rg.c1);
			if (!rg.IsSingleCell)
			{
				r = Rectangle.Union(r, this.GetCellRectDisplay(rg.r2, rg.c2));
			}
			base.Invalidate(r);
		}
		/// <summary>
		/// Invalidates a cell, causing the cell to be redrawn.
		/// </summary>
		/// <param name="pt">A <see cref="Point"/> that contains the row and column index of the cell.</param>
		internal void Invalidate(Point pt)
		{
			this.Invalidate(new CellRange(_grid, pt.Y, pt.X));
		}
		/// <summary>
		/// Gets the collection of named styles used in this grid.
		/// </summary>
		/// <remarks>Use this collection to create new styles and modify the appearance of inidividual parts of the grid.</remarks>
		[C1Description("Styles", "Style collection.")]
		[Category("Appearance")]
		[Browsable(true)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content )]    
		[RefreshProperties(RefreshProperties.Repaint)]
		[TypeConverter(typeof(ExpandableObjectConverter))]
		
		public CellStyleCollection Styles
		{
			get
			{
				return _grid._styles;
			}
		}
		/// <summary>
		/// Gets or sets whether the grid should automatically search for items as the user types.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AutoSearch", "Gets or sets whether the grid will automatically search for items as the user types.")]
		[DefaultValue(AutoSearchEnum.None)]
		[Browsable(true)]
		public AutoSearchEnum AutoSearch
		{
			get
			{
				return _kbdHandler.AutoSearch;
			}
			set
			{
				_kbdHandler.AutoSearch = value;
			}
		}
		/// <summary>
		/// Gets or sets the time (in seconds) the grid waits before clearing the AutoSearch buffer.
		/// </summary>
		[Category("Behavior")]
		[C1Description("AutoSearchDelay", "Gets or sets the delay (in seconds) before the AutoSearch buffer is cleared.")]
		[DefaultValue(1.0), Browsable(true)]
		public double AutoSearchDelay
		{
			get
			{
				return _kbdHandler.AutoSearchDelay;
			}
			set
			{
				_kbdHandler.AutoSearchDelay = value;
			}
		}
		/// <summary>
		/// Gets or sets the action to be performed when the user presses the Enter key.
		/// </summary>
		[Category("Behavior")]
		[C1Description("KeyActionEnter", "Gets or sets the action to be performed when the Enter key is pressed.")]
		[DefaultValue(KeyActionEnum.MoveDown), Browsable(true)]
		public KeyActionEnum KeyActionEnter
		{
			get
			{
				return _kbdHandler._actionEnter;
			}
			set
			{
				_kbdHandler._actionEnter = value;
			}
		}
		/// <summary>
		/// Gets or sets the action to be performed when the user presses the Tab key.
		/// </summary>
		[Category("Behavior")]
		[C1Description("KeyActionTab", "Gets or sets the action to be performed when the Tab key is pressed.")]
		[DefaultValue(KeyActionEnum.None), Browsable(true)]
		public KeyActionEnum KeyActionTab
		{
			get
			{
				return _kbdHandler._actionTab;
			}
			set
			{
				_kbdHandler._actionTab = value;
			}
		}
		/// <summary>
		/// Gets or sets the image to be displayed in cell buttons.
		/// </summary>
		[Category("Appearance")]
		[C1Description("CellButtonImage", "Gets or sets the image to be used in cell buttons.")]
		[DefaultValue(null), Browsable(true)]
		public virtual Image CellButtonImage
		{
			get
			{
				return _grid.ButtonImage;
			}
			set
			{
				_grid.ButtonImage = value;
			}
		}
		/// <summary>
		/// Gets the row under the mouse cursor.
		/// </summary>
		[Browsable(false)]
		[C1Description("MouseRow", "Gets the row under the cursor.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int MouseRow
		{
			get
			{
				Point pt = PointToClient(Control.MousePosition);
				pt = GetCellAt(pt.X, pt.Y, true);
				if (pt.Y >= 0)
                    return pt.Y;
				return -1;
			}
		}
		/// <summary>
		/// Gets the column under the mouse cursor.
		/// </summary>
		[Browsable(false)]
		[C1Description("MouseCol", "Gets the column under the cursor.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public virtual int MouseCol
		{
			get
			{
				Point pt = PointToClient(Control.MousePosition);
				pt = GetCellAt(pt.X, pt.Y, true);
				if (pt.X >= 0)
                    return pt.X;
				return -1;
			}
		}

		/// <summary>
		/// Gets information about the part of the grid contained in a given point on the screen.
		/// </summary>
		/// <returns>A <see cref="HitTestInfo"/> containing information about the specified point.</returns>
		[C1Description("HitTest", "Gets information about the control at a specified point on the screen.")]
		public HitTestInfo HitTest (int x, int y)
		{
			return _mouseHandler.HitTest (x, y);
		}
		/// <summary>
		/// Gets the bounding rectangle for a cell.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <param name="show">Whether to scroll the cell into view before returning its bounds.</param>
		/// <returns>A rectangle that represents the cell's bounds.</returns>
		[C1Description("GetCellRect", "Gets the bounding rectangle for a cell.")]
		public Rectangle GetCellRect(int row, int col, bool show)
		{
			if (show) this.ShowCell(row, col);
			return this.GetCellRectDisplay(row, col, true, true);
		}
		/// <summary>
		/// Finds a row that contains a given string.
		/// </summary>
		/// <param name="strFind">The string to find.</param>
		/// <param name="rowStart">The row to start looking at. Pass -1 to start at the beginning of the grid.</param>
		/// <param name="col">The column to look into. Pass -1 to look at all columns.</param>
		/// <param name="caseSensitive">Whether the search is case sensitive.</param>
		/// <param name="fullMatch">Whether to match the full contents of the cell or just a part of it.</param>
		/// <param name="wrap">Whether to continue looking from the top if the string is not found.</param>
		/// <returns>The index of the row containing the string, or -1 if the string is not found.</returns>
		[C1Description("FindRow", "Finds a row that contains a given string.")]
		public virtual int FindRow(string strFind, int rowStart, int col, bool caseSensitive, bool fullMatch, bool wrap)
		{
			return _grid.FindRow(strFind, rowStart, col, caseSensitive, fullMatch, wrap);
		}
		/// <summary>
		/// Finds a row that contains a given object.
		/// </summary>
		/// <param name="objFind">The object to find.</param>
		/// <param name="rowStart">The row to start looking at. Pass -1 to start at the beginning of the grid.</param>
		/// <param name="col">The column to look into. Pass -1 to look at all columns.</param>
		/// <param name="wrap">Whether to continue looking from the top if the object is not found.</param>
		/// <returns>The index of the row containing the object, or -1 if the object is not found.</returns>
		public virtual int FindRow(object objFind, int rowStart, int col, bool wrap)
		{
			return _grid.FindRow(objFind, rowStart, col, wrap);
		}

		/// <summary>
		/// Gets or sets whether to redraw the grid when the contents/properties change.
		/// </summary>
		[Category("Behavior")]
		[C1Description("Redraw", "Gets or sets whether the control should display its contents.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public bool Redraw
		{
			get
			{
				if (_grid == null) return false;
				return _grid.Redraw;
			}
			set
			{
				if (_grid != null)
				{
					_grid.Redraw = value;
				}
			}
		}
		/// <summary>
		/// Gets or sets whether the control should fire the <see cref="OwnerDrawCell"/> event.
		/// </summary>
		[Category("Behavior")]
		[C1Description("DrawMode", "Specifies whether the control should fire the OwnerDrawCell event.")]
		[DefaultValue(DrawModeEnum.Normal)]
		public DrawModeEnum DrawMode
		{
			get
			{
				return _drawMode;
			}
			set
			{
				if (_drawMode == value) return;
				_drawMode = value;
				this.Invalidate();
			}
		}
		/// <summary>
		/// Gets or sets which characters are used as separators for grid clip strings.
		/// </summary>
		[Browsable(false)]
		[C1Description("ClipSeparators", "Gets or sets the characters to be used as separators in Clip strings.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string ClipSeparators
		{
			get
			{
				return _grid._clipSeparators;
			}
			set
			{
				if (value == null || value.Length != 2 || value[0] == value[1])
					throw new ArgumentException("ClipSeparators must be a string with two distinct characters.");
				_grid._clipSeparators = value;
			}
		}
		/// <summary>
		/// Gets or sets the contents of the grid's selected range.
		/// </summary>
		[Browsable(false)]
		[C1Description("Clip", "Gets or sets the contents of the selected range.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string Clip
		{
			get
			{
				if (SelectionMode != SelectionModeEnum.ListBox)
				{
					return _grid.GetClipRange(SelHandler.GetRange(), false);
				}
				return _grid.GetClipSelRows(false);
			}
			set
			{
				_grid.SetClipRange(SelHandler.GetRange(), value, false);
			}
		}
		/// <summary>
		/// Clears the contents of the grid.
		/// </summary>
		/// <param name="clear">What to clear in the cell (can be ClearText, ClearStyle or both).</param>
		/// <param name="rg">The range to clear.</param>
        [C1Description("Clear", "Clears the contents of the control.")]
		public void Clear(ClearFlags clear, CellRange rg)
		{
			_grid.Clear(clear, rg);
		}
		/// <summary>
		/// Clears the contents of the grid.
		/// </summary>
		/// <param name="clear">What to clear in the cell (can be ClearText, ClearStyle or both).</param>
		/// <param name="row1">The row index for the upper-left corner of the range.</param>
		/// <param name="col1">The column index for the upper-left corner of the range.</param>
		/// <param name="row2">The row index for the lower-right corner of the range.</param>
		/// <param name="col2">The column index for the lower-right corner of the range.</param>
		public void Clear(ClearFlags clear, int row1, int col1, int row2, int col2)
		{
			this.Clear(clear, new CellRange(_grid, row1, col1, row2, col2));
		}
		/// <summary>
		/// Clears the contents of the grid.
		/// </summary>
		/// <param name="clear">What to clear in the cell (can be ClearText, ClearStyle or both).</param>
		/// <param name="row">The row index of the cell to clear.</param>
		/// <param name="col">The column index of the cell to clear.</param>
		public void Clear(ClearFlags clear, int row, int col)
		{
			this.Clear(clear, new CellRange(_grid, row, col, row, col));
		}
		/// <summary>
		/// Clears the contents of the grid.
		/// </summary>
		/// <param name="clear">What to clear in the cell (can be ClearText, ClearStyle or both).</param>
		public void Clear(ClearFlags clear)
		{
			this.Clear(clear, new CellRange(_grid, 0, 0, this.Rows.Count-1, this.Cols.Count-1));
		}
		/// <summary>
		/// Clears the contents of the grid.
		/// </summary>
		public void Clear()
		{
			this.Clear(ClearFlags.All);
		}
		/// <summary>
		/// Returns a <see cref="CellRange"/> object that can be used to manipulate a range of cells in the grid.
		/// </summary>
		/// <param name="row">The index of the row in the range.</param>
		/// <param name="col">The index of the column in the range.</param>
		/// <returns>A <see cref="CellRange"/> object that represents that required range of cells from the grid.</returns>
		[C1Description("GetCellRange", "Returns a CellRange object that can be used to manipulate a range of cells.")]
		public CellRange GetCellRange(int row, int col)
		{
			return new CellRange(_grid, row, col);
		}
		/// <summary>
		/// Returns a <see cref="CellRange"/> object that can be used to manipulate a range of cells in the grid.
		/// </summary>
		/// <param name="row1">The row index for the upper-left corner of the range.</param>
		/// <param name="col1">The column index for the upper-left corner of the range.</param>
		/// <param name="row2">The row index for the lower-right corner of the range.</param>
		/// <param name="col2">The column index for the lower-right corner of the range.</param>
		/// <returns>A <see cref="CellRange"/> object that represents that required range of cells from the grid.</returns>
		public CellRange GetCellRange(int row1, int col1, int row2, int col2)
		{
			return new CellRange(_grid, row1, col1, row2, col2);
		}
		/// <summary>
		/// Gets a reference to the cell editor control that is currently active.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("Editor", "Returns a reference to the cell editor control that is currently active.")]
		[Browsable(false)]
		public Control Editor
		{
			get
			{
				return _editHandler._editor;
			}
		}

		/// <summary>
		/// Gets or sets the list of items to be used by the cell editor.
		/// This list is applied to all columns in the grid that do not have a specific list
		/// assigned to them. Editors show a drop-down list only if so requested, and
		/// if either the column-specific list or the control-specific list are not empty.
		/// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("ComboList", "Gets or sets the list of items to be used by the drop-down editor.")]
		public string ComboList
		{
			get
			{
				return _grid._comboList;
			}
			set
			{
				_grid._comboList = (value != null && value.Length > 0) ? value : null;
			}
		}

		/// <summary>
		/// Gets or sets the mask to be used by the editor.
		/// </summary>
		[Browsable(false)]
		[C1Description("EditMask", "Gets or sets the mask to be used by the editor."), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public string EditMask
		{
			get
			{
				return _grid._editMask;
			}
			set
			{
				_grid._editMask = (value != null && value.Length > 0) ? value : null;
			}
		}

		/// <summary>
		/// Starts editing a cell.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <param name="key">The first key that was pressed on the cell.</param>
		/// <param name="force">Whether to edit the cell or call the ValidateEdit event.</param>
		/// <returns>True if editing was started successfully, otherwise false.</returns>
        [C1Description("StartEditing", "Start editing a cell.")]
		internal virtual bool StartEditing(int row, int col, char key, bool force)
		{
			this.Select(row, col, true);
			return EditHandler.StartEditing(row, col, key, force);
		}
		/// <summary>
		/// Starts editing a cell.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <param name="key">The first key that was pressed on the cell.</param>
		/// <returns>True if editing was started successfully, otherwise false.</returns>
		public virtual bool StartEditing(int row, int col, char key)
		{
			return this.StartEditing(row, col, key, true);
		}
		/// <summary>
		/// Starts editing a cell.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <returns>True if editing was started successfully, otherwise false.</returns>
		public bool StartEditing(int row, int col)
		{
			return this.StartEditing(row, col, '\r');
		}
		/// <summary>
		/// Starts editing the current cell.
		/// </summary>
		/// <returns>True if editing was started successfully, otherwise false.</returns>
		public bool StartEditing()
		{
			return this.StartEditing(this.Row, this.Col);
		}
		/// <summary>
		/// Finishes editing the current cell.
		/// </summary>
		/// <param name="cancel">True to cancel the editing operation, False to accept it.</param>
		/// <returns>True if editing was successful, otherwise false.</returns>
		public bool FinishEditing (bool cancel)
		{
			return EditHandler.FinishEditing(cancel);
		}
		/// <summary>
		/// Finishes editing the current cell.
		/// </summary>
		/// <returns>True if editing was successful, otherwise false.</returns>
		public bool FinishEditing ()
		{
			return this.FinishEditing (false);
		}
		/// <summary>
		/// Starts editing a cell in response to a mouse action.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <param name="ptMouse">The current location of the mouse.</param>
		/// <param name="dblClick">Whether the mouse is double-clicked.</param>
		/// <returns>True if editing was started successfully, otherwise false.</returns>
		internal virtual bool StartEditing(int row, int col, Point ptMouse, bool dblClick)
		{
			return EditHandler.StartEditing(row, col, ptMouse, dblClick);
		}

		/// <summary>
		/// Gets the <see cref="GridTree"/> object that controls the appearance of the grid's tree (outline column).
		/// </summary>
		[C1Category("Layout")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]    
		[Browsable(true)]
		[C1Description("Tree", "Controls the appearance of the grid tree (outline column).")]
		public GridTree Tree
		{
			get
			{
				return _grid._tree;
			}
		}
		/// <summary>
		/// Gets or sets the member of the data source that is being bound to the grid.
		/// </summary>
		[Category("Data")]
		[DefaultValue("")]
		[RefreshProperties( RefreshProperties.Repaint)]
		[TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[C1Description("DataMember", "The member of the data source that is bound to the grid.")]
		public string DataMember
		{
			get
			{
				return _grid.GetDataMember();
			}
			set
			{
				_grid.SetDataMember(this, value);
			}
		}
		/// <summary>
		/// Gets or sets the data source that the grid is displaying data for.
		/// The <see cref="DataMember"/> property selects the actual table in a multi-valued source that supplies the data.
		/// </summary>
		[Category("Data")]
		[DefaultValue(null)]
		[TypeConverter("System.Windows.Forms.Design.DataSourceConverter, System.Design")]
		[C1Description("DataSource", "The data source that is bound to the grid.")]
		public object DataSource
		{
			get
			{
				return _grid.GetDataSource();
			}
			set
			{
				if (value is C1FlexGridBase || value is GridModel)
				{
					GridModel g = (value is C1FlexGridBase) ? ((C1FlexGridBase)value)._grid : (GridModel)value;
					if (g == _grid)	return;
					if (g == null) g =  new GridModel(50, 10, 1, 1);
					if (_grid != null) _grid.OnGridChanged -= new GridChangedEventHandler(this.OnGridChanged);
					_grid = g;
					if (_grid != null) _grid.OnGridChanged += new GridChangedEventHandler(this.OnGridChanged);
					this.SetScrollSize();
					return;
				}
				_grid.SetDataSource(this, value);
			}
		}
		/// <summary>
		/// Sets both the <see cref="DataSource"/> and <see cref="DataMember"/> properties at the same time.
		/// </summary>
		/// <param name="dataSource">The new DataSource.</param>
		/// <param name="dataMember">The new DataMember.</param>
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[C1Description("SetDataBinding", "Set DataSource and DataMember properties.")]
		public void SetDataBinding(Object dataSource, string dataMember)
		{
			_grid.SetDataBinding(this, dataSource, dataMember);
		}
		
		/// <summary>
		/// Gets or sets whether column widths are automatically adjusted when data is loaded.
		/// </summary>
		[Category("Data")]
		[DefaultValue(true)]
		[C1Description("AutoResize", "Gets or sets whether column widths are automatically adjusted when data is loaded.")]
		public bool AutoResize
		{
			get
			{
				return _autoResize;
			}
			set
			{
				_autoResize = value;
			}
		}

		/// <summary>
		/// Gets <see cref="Aggregate"/> statistics for ranges of cells in the grid.
		/// </summary>
		[C1Description("Aggregate", "Gets Aggregate statistics for cell ranges.")]
		public double Aggregate(AggregateEnum function, CellRange rg, AggregateFlags flags)
		{
			return _grid.Aggregate(function, rg, flags);
		}
		/// <summary>
		/// Gets <see cref="Aggregate"/> statistics for the selection.
		/// </summary>
		public double Aggregate(AggregateEnum function, AggregateFlags flags)
		{
			CellRange rg = this.Selection;
			if (this.SelectionMode == SelectionModeEnum.ListBox)
			{
				rg.r1 = rg.r2 = -1;	// aggregate over the selected rows
			}
			return this.Aggregate(function, rg, flags);
		}
		/// <summary>
		/// Gets <see cref="Aggregate"/> statistics for ranges of cells in the grid.
		/// </summary>
		public double Aggregate(AggregateEnum function, int r1, int c1, int r2, int c2, AggregateFlags flags)
		{
			CellRange rg = new CellRange(_grid, r1, c1, r2, c2);
			return this.Aggregate(function, rg, flags);
		}
		/// <summary>
		/// Gets <see cref="Aggregate"/> statistics for ranges of cells in the grid.
		/// </summary>
		public double Aggregate(AggregateEnum function, CellRange rg)
		{
			return this.Aggregate(function, rg, AggregateFlags.None);
		}
		/// <summary>
		/// Gets <see cref="Aggregate"/> statistics for the selection.
		/// </summary>
		public double Aggregate(AggregateEnum function)
		{
			return this.Aggregate(function, AggregateFlags.None);
		}
		/// <summary>
		/// Gets <see cref="Aggregate"/> statistics for ranges of cells in the grid.
		/// </summary>
		public double Aggregate(AggregateEnum function, int r1, int c1, int r2, int c2)
		{
			return this.Aggregate(function, r1, c1, r2, c2, AggregateFlags.None);
		}

		/// <summary>
		/// Groups and totals rows based on cell contents.
		/// </summary>
		[C1Description("Subtotal", "Group and total rows based on cell contents.")]
		public void Subtotal (AggregateEnum function, int level, int groupFrom, int groupTo, int totalOn, string caption)
		{
			_grid.Subtotal(function, level, groupFrom, groupTo, totalOn, caption);
		}
		/// <summary>
		/// Groups and totals rows based on cell contents.
		/// </summary>
		public void Subtotal (AggregateEnum function, int level, int groupOn, int totalOn, string caption)
		{
			int groupFrom = groupOn >= this.Cols.Fixed ? this.Cols.Fixed : 0;
			if (groupOn == -1)
			{
				groupFrom = -1;
			}
			this.Subtotal(function, level, groupFrom, groupOn, totalOn, caption);
		}
		/// <summary>
		/// Groups and totals rows based on cell contents.
		/// </summary>
		public void Subtotal (AggregateEnum function, int level, int groupOn, int totalOn)
		{
			int groupFrom = groupOn >= this.Cols.Fixed ? this.Cols.Fixed : 0;
			if (groupOn == -1)
			{
				groupFrom = -1;
			}
			this.Subtotal(function, level, groupFrom, groupOn, totalOn, null);
		}
		/// <summary>
		/// Groups and totals rows based on cell contents.
		/// </summary>
		public void Subtotal (AggregateEnum function)
		{
			this.Subtotal(function, -1, -1, -1, -1, null);
		}

		/// <summary>
		/// Gets or sets whether subtotals (node rows) appear above or below the data.
		/// </summary>
		[Category("Behavior")]
		[C1Description("SubtotalPosition", "Gets or sets whether subtotals (node rows) appear above or below the data.")]
		[DefaultValue(SubtotalPositionEnum.AboveData)]
		public SubtotalPositionEnum SubtotalPosition
		{
			get
			{
				return _grid.SubtotalPosition;
			}
			set
			{
				_grid.SubtotalPosition = value;
			}
		}

		/// <summary>
		/// Adds a row to the grid.
		/// </summary>
		/// <param name="item">String containing the cell values separated by the first ClipSeparators character.</param>
		[C1Description("AddItem", "Adds a row to the grid.")]
		public void AddItem(string item)
		{
			this.AddItem(item, this.Rows.Count);
		}
		/// <summary>
		/// Adds a row to the grid.
		/// </summary>
		/// <param name="item">String containing the cell values separated by the first ClipSeparators character.</param>
		/// <param name="index">Index where the new item should be inserted.</param>
		public void AddItem(string item, int index)
		{
			this.Rows.Insert(index);
			if (item == null) return;
			string[] parts = item.Split(this.ClipSeparators[0]);
			for (int i = 0, c = Math.Min(parts.Length, this.Cols.Count); i < c; i++)
			{
				this.SetData(index, i, parts[i], true);
			}
		}
		/// <summary>
		/// Adds a row to the grid.
		/// </summary>
		/// <param name="items">Array of values containing formatted text for each column in the grid.</param>
		public void AddItem(object[] items)
		{
			this.AddItem(items, this.Rows.Count, 0);
		}
		/// <summary>
		/// Adds a row to the grid.
		/// </summary>
		/// <param name="items">Array of values containing formatted text for each column in the grid.</param>
		/// <param name="rowIndex">Index where the new row should be inserted.</param>
		/// <param name="colIndex">Index of the column to start copying the data at.</param>
		public void AddItem(object[] items, int rowIndex, int colIndex)
		{
			this.Rows.Insert(rowIndex);
			for (int i = 0; i < items.Length; i++)
			{
				int col = colIndex + i;
				if (col >= this.Cols.Count) break;
				this.SetData(rowIndex, col, items[i], true);
			}
		}
		/// <summary>
		/// Removes a row from the grid.
		/// </summary>
		[C1Description("RemoveItem", "Removes a row from the grid.")]
		public void RemoveItem()
		{
			this.RemoveItem(this.Rows.Count - 1);
		}
		/// <summary>
		/// Removes a row from the grid.
		/// </summary>
		/// <param name="index">The index of the row to be removed.</param>
		public void RemoveItem(int index)
		{
			this.Rows.Remove(index);
		}
		/// <summary>
		/// Saves the grid to a file.
		/// </summary>
		/// <param name="fileName">File name of the file to save.</param>
		/// <param name="format">Format to save the file in.</param>
		/// <param name="fixedCells">Whether to save row and column labels as well as the contents of the grid.</param>
		/// <param name="encoding">Encoding for the output file.</param>
		[C1Description("SaveGrid", "Saves the grid to a file.")]
		public void SaveGrid(string fileName, FileFormatEnum format, bool fixedCells, Encoding encoding)
		{
			GridSaveLoad.SaveGrid(this, fileName, format, fixedCells, encoding);
		}
		/// <summary>
		/// Saves the grid to a file.
		/// </summary>
		/// <param name="fileName">File name of the file to save.</param>
		/// <param name="format">Format to save the file in.</param>
		/// <param name="fixedCells">Whether to save row and column labels as well as the contents of the grid.</param>
		public void SaveGrid(string fileName, FileFormatEnum format, bool fixedCells)
		{
			GridSaveLoad.SaveGrid(this, fileName, format, fixedCells, Encoding.ASCII);
		}
		/// <summary>
		/// Saves the grid to a file.
		/// </summary>
		/// <param name="fileName">File name of the file to save.</param>
		/// <param name="format">Format to save the file in.</param>
		public void SaveGrid(string fileName, FileFormatEnum format)
		{
			GridSaveLoad.SaveGrid(this, fileName, format, false, Encoding.ASCII);
		}
		/// <summary>
		/// Loads a grid from a file.
		/// </summary>
		/// <param name="fileName">File name of the file to load.</param>
		/// <param name="format">Format of the file.</param>
		/// <param name="fixedCells">Whether row and column labels are included in the file.</param>
		/// <param name="encoding">Encoding of the input file.</param>
		[C1Description("LoadGrid", "Loads a grid from a file.")]
		public void LoadGrid(string fileName, FileFormatEnum format, bool fixedCells, Encoding encoding)
		{
			GridSaveLoad.LoadGrid(this, fileName, format, fixedCells, encoding);
		}
		/// <summary>
		/// Loads a grid from a file.
		/// </summary>
		/// <param name="fileName">File name of the file to load.</param>
		/// <param name="format">Format of the file.</param>
		/// <param name="fixedCells">Whether row and column labels are included in the file.</param>
		public void LoadGrid(string fileName, FileFormatEnum format, bool fixedCells)
		{
			GridSaveLoad.LoadGrid(this, fileName, format, fixedCells, Encoding.ASCII);
		}
		/// <summary>
		/// Loads a grid from a file.
		/// </summary>
		/// <param name="fileName">File name of the file to load.</param>
		/// <param name="format">Format of the file.</param>
		public void LoadGrid(string fileName, FileFormatEnum format)
		{
			GridSaveLoad.LoadGrid(this, fileName, format, false, Encoding.ASCII);
		}
		#endregion --get/set data
		#endregion ** public/private methods

		#region ** internal methods

		/// <summary>
		/// Handles changes in the grid model and raises the <see cref="GridChanged"/> event.
		/// </summary>
		internal virtual void OnGridChanged(object sender, GridChangedEventArgs e)
		{
			switch (e.GridChangedType)
			{
				// repaint the whole grid
				case GridChangedTypeEnum.RepaintGrid:
					if (Redraw)
						this.Invalidate();
					break;

				// repaint the part of the grid affected by a column selection
				case GridChangedTypeEnum.ColSelected:		
					if (Redraw && e.c1 <= this.RightCol && e.c2 >= this.LeftCol)
					{
						Invalidate(Rows.Fixed, e.c1, this.BottomRow, e.c2);
					}
					break;

				// repaint the part of the grid affected by a row selection
				case GridChangedTypeEnum.RowSelected:
					if (Redraw && e.r1 <= this.BottomRow && e.r2 >= this.TopRow)
					{
						this.Invalidate(e.r1, Cols.Fixed, e.r2, this.RightCol);
					}
					break;

				case GridChangedTypeEnum.BeforeSelChange:
					this.OnBeforeSelChange();
					break;

				case GridChangedTypeEnum.AfterSelChange:
					this.OnAfterSelChange();
					break;

				// collapsing
				case GridChangedTypeEnum.BeforeCollapse:
					this.OnBeforeCollapse(e.r1);
					break;
				case GridChangedTypeEnum.AfterCollapse:
					this.OnAfterCollapse(e.r1);
					if (Redraw)
					{
						SetScrollSize();
						this.Invalidate();
					}
					break;

				// repaint changed cells
				case GridChangedTypeEnum.RepaintCell:
				case GridChangedTypeEnum.RepaintRange:
					{
						if (e.GridChangedType == GridChangedTypeEnum.RepaintCell)
						{
							this.OnCellChanged(e.r1, e.c1);
						}
						if (this.Visible && Redraw)
						{
							if (e.c1 < 0)
							{
								Invalidate(e.r1, 0, e.r2, Cols.Count - 1);
							}
							else
							{
								Invalidate(e.r1, e.c1, e.r2, e.c2);
								if (_showCursor && Cols.Fixed > 0)
								{
									Invalidate(e.r1, 0, e.r2, 0);
								}
							}
						}
					}
					break;

				case GridChangedTypeEnum.RowMoved:
				case GridChangedTypeEnum.RowAdded:
					if (this._grid.IsDataBound())
					{
						this._grid._dataSource.UpdateSortGlyph();
					}
					else
					{
						this.ShowSortAt(SortFlags.None, 0);
					}
					if (Redraw)
					{
						SetScrollSize();
						this.Invalidate();
					}
					break;

				case GridChangedTypeEnum.EnsureVisible:
					ShowCell(e.r1, e.c1);
					break;

				case GridChangedTypeEnum.Select:
					this.Select(e.r1, e.c1);
					break;

				// grid-level change, update scrollbars and repaint
				default:
					if (Redraw)
					{
						SetScrollSize();
						this.Invalidate();
					}
					break;
			}

			// notify client-code
			if (GridChanged != null)
			{
				GridChanged(this, e);
			}
		}
		/// <summary>
		/// Intializes the scrolling behavior of the grid. Used when the model is changed.
		/// </summary>
		protected void InitView()
		{
			this.ScrollPosition = new Point(0, 0);
			this.SetScrollSize();
			this.Invalidate();
		}
		/// <summary>
		/// Updates the scroll size to fit the grid contents.
		/// </summary>
		protected virtual void SetScrollSize()
		{
			if (!Redraw) return;
			Size size = new Size(0, 0);

			// set horizontal scroll
			int c = Cols.Count;
			if (c > 0)
			{
				size.Width = Cols[c - 1].Right;
			}

			// set vertical scroll
			c = Rows.Count;
			if (c > 0)
			{
				size.Height = Rows[c - 1].Bottom;
			}

			// update scrollbars
			ScrollSize = size;
			UpdateViewRange();
			ScrollBarVert.SmallChange = Rows.DefaultSize;
			ScrollBarHorz.SmallChange = Cols.DefaultSize / 2;
		}
		internal GridSelHandler SelHandler
		{
			get {return _grid._selHandler;}
		}
		internal GridEditHandler EditHandler
		{
			get {return _editHandler;}
		}

		internal virtual Point GetCellAt(int x, int y, bool fixedOK)
		{
			// initialize
			Point cell = new Point(-1, -1);

			// get row
			int r;
			if (fixedOK)
			{
				int rowFrozen = Rows.Fixed + Rows.Frozen;
				for (r = 0; r < rowFrozen; r++)
				{
					if (Rows[r].Bottom > y)
					{
						cell.Y = r;
						break;
					}
				}
			}
			if (cell.Y < 0)
			{
				cell.Y = Rows.GetItemAt(y - this.ScrollPosition.Y);
			}

			// get col
			int c;
			if (fixedOK)
			{
				int colFrozen = Cols.Fixed + Cols.Frozen;
				for (c = 0; c < colFrozen; c++)
				{
					if (Cols[c].Right > x)
					{
						cell.X = c;
						break;
					}
				}
			}
			if (cell.X < 0)
			{
				cell.X = Cols.GetItemAt(x - this.ScrollPosition.X);
			}
			if (cell.X < 0 && _extendLastCol && x > 0)
			{
				cell.X = Cols.GetLastVisible();
			}
			return cell;
		}
		internal virtual Point GetCellAt(int x, int y)
		{
			return this.GetCellAt(x, y, true);
		}
		internal virtual void MoveSelection(MoveCursorEnum move, bool extend)
		{
			CellRange rg = SelHandler.GetRange();
			int row = extend ? rg.r2 : rg.r1;
			int col = extend ? rg.c2 : rg.c1;
			this.MoveSelection (move, extend, row, col);
		}
		internal virtual void MoveSelection(MoveCursorEnum move, bool extend, int row, int col)
		{
			int r;
			switch (move)
			{
				case MoveCursorEnum.CellPrev:	// move to the previous cell, wrapping to the end of the previous row
					r = Previous(Cols, col);
					if (r != col)
					{
						col = r;
					}
					else
					{
						r = Previous(Rows, row);
						if (r != row)
						{
							row = r;
							col = Last(Cols);
						}
					}
					break;

				case MoveCursorEnum.CellNext:	// move to the next cell, wrapping to the start of the next row
					r = Next(Cols, col);
					if (r != col)
					{
						col = r;
					}
					else
					{
						r = Next(Rows, row);
						if (r != row)
						{
							row = r;
							col = First(Cols);
						}
					}
					break;

				case MoveCursorEnum.CellUp:
					row = Previous(Rows, row);
					break;

				case MoveCursorEnum.CellDown:
					row = Next(Rows, row);
					break;

				case MoveCursorEnum.PageUp:
					row = PreviousPage(Rows, row, true);
					break;

				case MoveCursorEnum.PageDown:
					row = NextPage(Rows, row, true);
					break;

				case MoveCursorEnum.PageLeft:
					col = PreviousPage(Cols, col, false);
					break;

				case MoveCursorEnum.PageRight:
					col = NextPage(Cols, col, false);
					break;

				case MoveCursorEnum.HomeUp:
					row = First(Rows);
					break;

				case MoveCursorEnum.EndDown:
					row = Last(Rows);
					break;

				case MoveCursorEnum.HomeLeft:
					col = First(Cols);
					break;

				case MoveCursorEnum.EndRight:
					col = Last(Cols);
					break;

				case MoveCursorEnum.CellLeft:
					r = Previous(Cols, col);
					if (r == col)
					{
						row = _grid._tree.HandleKey(row, MoveCursorEnum.CellLeft);
					}
					else
					{
						col = r;
					}
					break;

				case MoveCursorEnum.CellRight:
					r = Next(Cols, col);
					if (r == col)
					{
						row = _grid._tree.HandleKey(row, MoveCursorEnum.CellRight);
					}
					else
					{
						col = r;
					}
					break;
			}
			CellRange rg;
			if (extend)
			{
				rg = SelHandler.GetRange();
				rg.r2 = row;
				rg.c2 = col;
			}
			else
			{
				rg = new CellRange(_grid, row, col);
			}
			SelHandler.Select(this, rg, true);
		}
		internal int First(RowColCollection coll)
		{
			int i = coll.Fixed;
			for (; i < coll.Count && coll[i].SizeDisplay == 0; i++);
			return i;
		}
		internal int Last(RowColCollection coll)
		{
			int i = coll.Count - 1;
			for (; i > coll.Fixed && coll[i].SizeDisplay == 0; i--);
			return i;
		}
		internal int Previous(RowColCollection coll, int item)
		{
			for (int i = item - 1; i >= coll.Fixed; i--)
			{
				if (coll[i].SizeDisplay > 0) return i;
			}
			return item;
		}
		internal int Next(RowColCollection coll, int item)
		{
			if (item < -1)
			{
				return item;
			}
			for (int i = item + 1; i < coll.Count; i++)
			{
				if (coll[i].SizeDisplay > 0) return i;
			}
			return item;
		}
		internal int NextPage(RowColCollection coll, int item, bool vertical)
		{
			if (item < -1)
			{
				return item;
			}
			Rectangle rc = ScrollRectangle;
			int pageSize = vertical ? rc.Height : rc.Width;
			int pos = 0;
			int nextItem = -1;
			for (int i = item; i < coll.Count; i++)
			{
				pos += coll[i].SizeDisplay;
				if (pos >= pageSize)
				{
					nextItem = Math.Max(item, i - 1);
					break;
				}
			}
			if (nextItem < 0) nextItem = coll.Count - 1;
			while (coll[nextItem].SizeDisplay == 0 && nextItem > coll.Fixed)
			{
				nextItem--;
			}
			return nextItem;
		}
		internal int PreviousPage(RowColCollection coll, int item, bool vertical)
		{
			Rectangle rc = ScrollRectangle;
			int pageSize = vertical ? rc.Height : rc.Width;
			int pos = 0;
			int nextItem = -1;
			for (int i = item; i >= coll.Fixed; i--)
			{
				pos += coll[i].SizeDisplay;
				if (pos >= pageSize)
				{
					nextItem = Math.Min(item, i + 1);
					break;
				}
			}
			if (nextItem < 0) nextItem = coll.Fixed;
			while (coll[nextItem].SizeDisplay == 0 && nextItem < coll.Count - 1)
			{
				nextItem++;
			}
			return nextItem;
		}
	
		internal virtual int CheckNodeChildren(int row, int col, int level)
		{
			return _grid.CheckNodeChildren(row, level);
		}
		
		internal virtual Rectangle GetCellRectDisplay(int row, int col, bool clipHorz, bool clipVert)
		{
			// bad cell? return very small rectangle
			if (col >= Cols.Count || row >= Rows.Count)
			{
				return new Rectangle(0, 0, 0, 0);
			}

			// get control bounds
			Rectangle rcControl = this.ClientRectangle;

			// get cell rectangle, adjust for scroll position and grid lines
			Rectangle rc = rcControl;
			if (col > -1)
			{
				rc.X = Cols[col].Left;
				rc.Width = Cols[col].WidthDisplay;
			}
			if (row > -1)
			{
				rc.Y = Rows[row].Top;
				rc.Height = Rows[row].HeightDisplay;
			}
			int rowFrz = Rows.Fixed + Rows.Frozen;
			int colFrz = Cols.Fixed + Cols.Frozen;
			if (row >= rowFrz)
			{
				rc.Y += this.ScrollPosition.Y;
			}
			if (col >= colFrz)
			{
				rc.X += this.ScrollPosition.X;
			}

			if (clipHorz)
			{
				// clip cell w.r.t to frozen area
				if (col >= colFrz)
				{
					int frozenRight = Cols[colFrz].Left;
					if (rc.X < frozenRight)
					{
						rc.Width -= frozenRight - rc.X;
						rc.X = frozenRight;
						if (rc.Width < 0) rc.Width = 0;
					}
				}

				// clip right-most column w.r.t. remaining width
				if (rc.Right > rcControl.Right)
				{
					rc.Width -= rc.Right - rcControl.Right - 3;
				}
			}

			if (clipVert)
			{
				// clip cell w.r.t to frozen area
				if (row >= rowFrz)
				{
					int frozenBottom = Rows[rowFrz].Top;
					if (rc.Y < frozenBottom)
					{
						rc.Height -= frozenBottom - rc.Y;
						rc.Y = frozenBottom;
						if (rc.Height < 0) rc.Height = 0;
					}
				}

				// clip bottom-most row w.r.t. remaining height
				if (rc.Bottom > rcControl.Bottom)
				{
					rc.Height -= rc.Bottom - rcControl.Bottom - 3;
				}
			}

			// extend last col
			if (_extendLastCol && rc.Right < rcControl.Right)
			{
				int lastCol = Cols.GetLastVisible();
				if (col == lastCol)
				{
					rc.Width = rcControl.Right - rc.Left;
				}
				if (col > lastCol)
				{
					rc.X = rcControl.Right + 1;
				}
			}

			// done
			return rc;
		}
		internal virtual Rectangle GetCellRectDisplay(int row, int col, bool clip)
		{
			return this.GetCellRectDisplay(row, col, clip, clip);
		}
		internal virtual Rectangle GetCellRectDisplay(int row, int col)
		{
			return this.GetCellRectDisplay(row, col, false, false);
		}
		internal virtual Rectangle GetCellRectEditor(int row, int col)
		{
            Rectangle rc = this.GetCellRectDisplay(row, col, true, true);
			if (!_grid.IsCellFrozen(row, col))
			{
				rc.Intersect(this.ScrollRectangle);
			}
			int indent = _grid._tree.GetCellIndent(row, col);
			if (indent > 0 && rc.Width > 12)
			{
				rc.X += indent;
				rc.Width -= indent;
			}
			return rc;
		}
		internal virtual bool ExtendCol(int col)
		{
			return _extendLastCol && col == Cols.GetLastVisible();
		}

		internal virtual Rectangle ScrollRectangle
		{
			get
			{
				Rectangle rc = this.ClientRectangle;

				// respect frozen columns
				RowColCollection coll = Cols;
				int n = coll.Fixed + coll.Frozen;
				if (n > 0)
				{
					rc.X = coll[n - 1].End;
					rc.Width -= rc.X;
				}

				// respect frozen rows
				coll = Rows;
				n = coll.Fixed + coll.Frozen;
				if (n > 0)
				{
					rc.Y = coll[n - 1].End;
					rc.Height -= rc.Y;
				}
				return rc;
			}
		}
		internal virtual bool IsCellCursor(int row, int col)
		{
			return _grid.IsCellCursor(row, col);
		}
		internal virtual bool IsCellFixed(int row, int col)
		{
			return _grid.IsCellFixed(row, col);
		}
		internal virtual bool IsCellHighlighted(int row, int col)
		{
			// never highlight fixed cells
			if (_grid.IsCellFixed(row, col))
			{
				return false;
			}

			// must be selected
			if (!_grid.IsCellSelected(row, col))
			{
				return false;
			}

			// check if we're allowed to highlight
			if (HighLight == HighLightEnum.Never)
				return false;
			if (HighLight == HighLightEnum.WithFocus && !Focused)
				return false;

			// rules:
			// - cursor is highlighted unless focus rect is defined and
			// the control has the focus, or an editor is active
			if (_grid.IsCellCursor(row, col))
			{
				if (_focusRect != FocusRectEnum.Never && Focused)
					return false;
				if (Editor != null)
					return false;
			}

			// done
			return true;
		}
		internal void MouseSort(int col)
		{
			if (Rows.Count <= Rows.Fixed)
				return;
			SortColEventArgs e = new SortColEventArgs(col, SortFlags.None);
			Column c = Cols[col];
			bool ascending = _grid._mouseSortCol != c || (c.Sort & SortFlags.Descending) != 0;
			e.Order = ascending
				? (e.Order | SortFlags.Ascending) & ~SortFlags.Descending
				: (e.Order | SortFlags.Descending) & ~SortFlags.Ascending;
			if (BeforeSort != null)
			{
				BeforeSort(this, e);
				if (e.Cancel || e.Order == 0)
					return;
				if (e.Handled)
				{
					_grid.ShowSortAt(e.Order, col);
					return;
				}
			}
			int start = col;
			if (AllowSorting == AllowSortingEnum.MultiColumn)
			{
				start = Cols.Fixed;
				for (int i = Cols.Fixed; i < col; i++)
				{
					if (Cols[i].Sort == SortFlags.None)
						Cols[i].Sort = SortFlags.Ascending;
				}
			}
			c.Sort = e.Order;
			if (_grid.IsDataBound())
			{
				this._grid._dataSource.Sort(SortFlags.UseColSort, start, col);
			}
			else
			{
				this.Sort(SortFlags.UseColSort, start, col);
			}
			this.ShowCell(Row, -1);
			if (AfterSort != null)
			{
				AfterSort(this, e);
			}
		}
		#endregion ** internal methods

		#region ** private methods

		// update the view range based on the current scroll position
		// called whenever the scroll position or size change
		protected virtual void UpdateViewRange()
		{
			if (!Redraw || _grid == null) return;
			CellRange rg = new CellRange(_grid, -1, -1);

			// get top visible row index
			int start = Rows.Fixed + Rows.Frozen;
			Rectangle rc = ScrollRectangle;
			if (start < Rows.Count)
			{
				int startPos = Rows[start].Top - ScrollPosition.Y;
				rg.r1 = Rows.GetItemAt(startPos);
				rg.r2 = Rows.GetItemAt(startPos + rc.Height);
				if (rg.r2 < 0)
				{
					rg.r2 = Rows.Count - 1;
				}
				if (rg.r2 < Rows.Fixed)
				{
					rg.r1 = rg.r2 = start;
				}
			}

			// get first visible column index
			start = Cols.Fixed + Cols.Frozen;
			if (start < Cols.Count)
			{
				int startPos = Cols[start].Left - ScrollPosition.X;
				rg.c1 = Cols.GetItemAt(startPos);
				rg.c2 = Cols.GetItemAt(startPos + rc.Width);
				if (rg.c2 < 0)
				{
					rg.c2 = Cols.Count - 1;
				}
				if (rg.c2 < start)
				{
					rg.c1 = rg.c2 = start;
				}
			}
			_viewRange = rg;

			// if the editor is active, make sure it is positioned correctly
			if (EditHandler.IsActive())
			{
				Update();
				EditHandler.UpdatePosition();
			}
		}
		#endregion ** private methods

		#region ** overrides

		//----------------------------------------------------
		// overrides

		/// <summary>
		/// Raises the <see cref="Control.Resize"/> event.
		/// </summary>
		protected override void OnResize( EventArgs e )
		{
			UpdateViewRange();
			base.OnResize( e );
		}

		/// <summary>
		/// Raises the <see cref="Control.Paint"/> event.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			CompactProviderInfo.Validate(this);
			if (!Redraw) return;
			base.OnPaint(e);
			DrawGrid(e);
		}

		/// <summary>
		/// Paints the background of the control when the grid is transparent.
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			if (_grid._transparent)
			{
				if (!Redraw) return;
				base.OnPaintBackground( e );
			}
		}
		internal void SetSkipBrush(Brush brush)
		{
		}

		/// <summary>
		/// Draws the grid.
		/// </summary>
		/// <param name="e">The paint event data.</param>
		protected virtual void DrawGrid(PaintEventArgs e)
		{
			Rectangle rc;
			Graphics g = e.Graphics;

            // empty grid?
			if (Rows.Count == 0 || Cols.Count == 0)
			{
                CellStyle s = this.Styles[CellStyleEnum.EmptyArea];
				g.FillRectangle(s.BackColorBrush, ClientRectangle);
				return;
			}

			// get indicies of rows to draw
			int rowFixed = Rows.Fixed + Rows.Frozen;

			// draw fixed rows
			for (int r = 0; r < rowFixed; r++)
			{
				if (Rows[r].HeightDisplay > 0)
				{
					DrawRow(e, r);
				}
			}

			// clip rest of cells
			if (rowFixed > 0 && rowFixed < Rows.Count)
			{
                int colRight = RightCol < 0 ? rowFixed - 1 : RightCol;
                rc = GetCellRectDisplay(rowFixed - 1, colRight, false, false);
				rc.Width = rc.Right - 1;
				rc.Height = rc.Bottom;
				rc.X = rc.Y = 0;
				ExcludeClip(g, rc);
			}

			// draw rows
			int firstRow = Math.Max(rowFixed, TopRow);
			int lastRow = Math.Min(BottomRow, Rows.Count - 1);
			for (int r = firstRow; r <= lastRow; r++)
			{
				if (Rows[r].HeightDisplay > 0)
				{
					DrawRow(e, r);
				}
			}

			// erase background not covered by cells
			SetSkipBrush(null);
			rc = this.ClientRectangle;
            Rectangle rcLast = this.GetCellRectDisplay(Rows.Count - 1, Cols.Count - 1, false, false);
			if (_extendLastCol)
			{
				rcLast.Width = rc.Width - rcLast.Left;
			}
			if (rcLast.Right < rc.Right || rcLast.Bottom < rc.Bottom)
			{
				CellStyle s = this.Styles[CellStyleEnum.EmptyArea];
				Brush b = s.BackColorBrush;
				Brush bLine = s.BorderBrush;

				if (rcLast.Right < rc.Right)
				{
					int w = rc.Right - rcLast.Right;
					g.FillRectangle(b, rcLast.Right, 0, w, rc.Height);
					if (bLine != null)
					{
						g.FillRectangle(bLine, rcLast.Right, 0, 1, rcLast.Bottom + 1);
					}
				}
				if (rcLast.Bottom < rc.Bottom)
				{
					int h = rc.Bottom - rcLast.Bottom;
					g.FillRectangle(b, 0, rcLast.Bottom, rc.Width, h);
					if (bLine != null)
					{
						g.FillRectangle(bLine, 0, rcLast.Bottom, rcLast.Right, 1);
					}
				}
			}
		}
		/// <summary>
		/// Draws a grid row.
		/// </summary>
		/// <param name="e">The paint event data.</param>
		/// <param name="row">The row index.</param>
		protected virtual void DrawRow(PaintEventArgs e, int row)
		{
            // empty grid?
			if (Cols.Count == 0 || Rows[row].HeightDisplay == 0)
				return;

			// retrieve some values
			Rectangle rc = _grid.GetCellRect(row, 0);
			int rowFrz = Rows.Fixed + Rows.Frozen;
			if (row >= rowFrz)
			{
				rc.Y += this.ScrollPosition.Y;
			}
			int c, colFrz = Cols.Fixed + Cols.Frozen;

			// draw fixed columns
			for (c = 0; c < colFrz; c++)
			{
                this.DrawCell(e, row, c);
			}

			// clip rest of cells
			if (colFrz > 0 && colFrz < this.Cols.Count)
			{
                // retrieve rc again in case we've drawn frozen cells
                rc = _grid.GetCellRect(row, 0); 
                if (row >= rowFrz)
				{
					rc.Y += this.ScrollPosition.Y;
				}
                
				rc.Width = this.Cols[colFrz].Left;
				this.ExcludeClip(e.Graphics, rc);
			}

            // draw scrolled cells
            if (LeftCol > -1 && RightCol > -1)
            {
                for (c = LeftCol; c <= RightCol; c++)
                {
                    this.DrawCell(e, row, c);
                }
            }
		}

        // draw a single cell
        // returns the index of the last column drawn
        protected virtual int DrawCell(PaintEventArgs e, int row, int col)
		{
			Rectangle rc = GetCellRectDisplay(row, col);
			if (rc.Left > ClientRectangle.Right || rc.IsEmpty) // stop when we reach the right part of the grid
			{
				return col;
			}
            if (!rc.IntersectsWith(e.ClipRectangle))
            {
                return col;
            }
            
			Image img;
			CheckEnum chk;
			string str = GetDataDisplay(row, col, out img, out chk);
	        C1.Win.C1FlexGrid.Util.Styles.Style s = GetStyleDisplay(row, col);
			DrawCell(e.Graphics, row, col, s, rc, str, img, chk); 
            return col;
		}
		
		internal virtual void DrawCell(Graphics g, int row, int col, C1.Win.C1FlexGrid.Util.Styles.Style s, Rectangle rc, string str, Image img, CheckEnum chk)
		{
			// is this the cell cursor?
			bool cursor = IsCellCursor(row, col);

			// rendering the combo button?
			if (CellHasButton(row, col) && CellHasEditor(row, col))
			{
				Rectangle rcButton;
				EditorTypeEnum etype = EditHandler.GetEditorType(row, col);
				ButtonState buttonState = _flatStyle ? ButtonState.Normal : ButtonState.Normal;
				switch (etype)
				{
					// drop-down editor
					case EditorTypeEnum.DropDown:
						// combo box in cursor cell: editor is active, so don't fill in content
						if (cursor && Editor != null)
						{
							str = null;
							img = null;
							break;
						}

						// combo box: fill in content, draw arrow on the right
						rcButton = EditHandler.GetButtonRect(rc);
						if (rcButton.Width > 0)
						{
							ControlPaint.DrawComboButton(g, rcButton, buttonState);
						}
						rc.Width -= rcButton.Width - 1;
						break;

					case EditorTypeEnum.PopUp:
					case EditorTypeEnum.PopEdit:
						// push button: fill in content, draw ellipsis on the right
						rcButton = EditHandler.GetButtonRect(rc);
						if (rcButton.Width > 0)
						{
							ControlPaint.DrawButton(g, rcButton, buttonState);
							if (CellButtonImage != null)
							{
                                _glyphStyle.Render(g, rcButton, CellButtonImage);
                            }
                            else
                            {
                                _glyphStyle.Render(g, rcButton, "...");
                            }
                        }
						rc.Width -= rcButton.Width - 1;
						break;
				}
			}

			// tri-state checkbox?
			Image imgChk = GetCheckImage(chk);
			if (imgChk != null)
			{
				img = imgChk;
				if (_grid.ShowValueAsCheck(row, col))
				{
					str = null;
				}
			}

			// draw cell body
			DrawCellBody(g, row, col, s, rc, str, img);

			// division line at edge of frozen area
			if (Rows.Frozen > 0 && row == Rows.Fixed + Rows.Frozen - 1)
			{
				g.FillRectangle(SystemBrushes.ControlDark, rc.X, rc.Bottom - 1, rc.Width + 1, 1);
			}
			if (Cols.Frozen > 0 && col == Cols.Fixed + Cols.Frozen - 1)
			{
				g.FillRectangle(SystemBrushes.ControlDark, rc.Right - 1, rc.Y, 1, rc.Height);
			}

			// focus rectangle
			if (cursor && _focusRect != FocusRectEnum.Never && Focused && !IsCellFixed(row, col))
			{
				rc = s.GetContentRectangle(rc);
				int indent = _grid._tree.GetCellIndent(row, col);
				if (indent > 0 && rc.Width > 12)
				{
					rc = s.GetTextRectangle(rc, img);
					rc.X += indent;
					rc.Width -= indent;
				}
				switch (_focusRect)
				{
					case FocusRectEnum.Light:
						ControlPaint.DrawFocusRectangle(g, rc);
						break;
					case FocusRectEnum.Heavy:
						ControlPaint.DrawFocusRectangle(g, rc);
						rc.Inflate(-1, -1);
						ControlPaint.DrawFocusRectangle(g, rc);
						break;
					case FocusRectEnum.Solid:
						rc.Width -= 1;
						rc.Height -= 1;
						Pen p = new Pen(Styles.Highlight.BackColor);
						g.DrawRectangle(p, rc);
						p.Dispose();
						break;
					case FocusRectEnum.Inset:
						C1.Win.C1FlexGrid.Util.Win32.DrawBorder3D(g, rc, Border3DStyle.SunkenInner);
						break;
					case FocusRectEnum.Raised:
						C1.Win.C1FlexGrid.Util.Win32.DrawBorder3D(g, rc, Border3DStyle.RaisedOuter);
						break;
				}
			}
		}
		// draws the cell content, giving owner-draw handlers a chance first
		internal virtual void DrawCellBody(Graphics g, int row, int col, C1.Win.C1FlexGrid.Util.Styles.Style s, Rectangle rc, string str, Image img)
		{
			// do ownerdraw event
			if (_drawMode == DrawModeEnum.OwnerDraw && OwnerDrawCell != null)
			{
				CellStyle cs = new CellStyle(s);
				OwnerDrawCellEventArgs e = new OwnerDrawCellEventArgs(this, g, row, col, cs, rc, str, img);
				OwnerDrawCell(this, e);
				if (e.Handled) return;
				if (e._dirty)
				{
					e.DrawCell();
					return;
				}
			}

			// default drawing
			DrawCellBase(g, row, col, s, rc, str, img, DrawCellFlags.All);
		}
		internal virtual void DrawCellBase(Graphics g, int row, int col, C1.Win.C1FlexGrid.Util.Styles.Style s, Rectangle rc, string str, Image img, DrawCellFlags flags)
		{
			// button bar
			int width = _grid._tree.TreeWidth(col);
			if (row == 0 && Rows.Fixed > 0 && width > 0 && _grid._tree.IsFlagSet(TreeStyleFlags.ButtonBar))
			{
				_grid._tree.DrawButtonBar(g, s, rc, str, img);
				return;
			}

			// sort glyph in column headers
			if (_showSort && row == 0 && Rows.Fixed > 0 && Cols[col] == _grid._mouseSortCol &&
				rc.Width > 12 && rc.Height > 10)
			{
				SortFlags sort = _grid._mouseSortCol.Sort;
				if ((sort & (SortFlags.Ascending | SortFlags.Descending)) != 0)
				{
					Bitmap bmp = ((sort & SortFlags.Ascending) != 0) ? (Bitmap)_glyphs[(int)GlyphEnum.SortUp] : (Bitmap)_glyphs[(int)GlyphEnum.SortDown];
					int bWid = bmp.Width + 6;
					Margins margins = (Margins)s.GetAttribute("Padding");
					margins.Right += bWid;
					s.Render(g, rc, str, img, (C1.Win.C1FlexGrid.Util.Styles.RenderFlags)flags);
					margins.Right -= bWid;

					rc.X = rc.Right - bWid;
					rc.Width = bWid;
					CFGraphics.DrawImage(g, bmp, rc, Color.Red);
					return;
				}
			}

			// dbl-cursor
			if (_showCursor && col == 0 && row == this.Row && Cols.Fixed > 0 && rc.Width > 12 && rc.Height > 10)
			{
				_ptCursor[0].X = _ptCursor[1].X = 5;
				_ptCursor[2].X = _ptCursor[0].X + 5;
				_ptCursor[2].Y = rc.Y + rc.Height / 2 - 1;
				_ptCursor[0].Y = _ptCursor[2].Y + 5;
				_ptCursor[1].Y = _ptCursor[2].Y - 5;
				Margins margins = (Margins)s.GetAttribute("Padding");
				margins.Left += 12;
				s.Render(g, rc, str, img, (C1.Win.C1FlexGrid.Util.Styles.RenderFlags)flags);
				margins.Left -= 12;
				Brush foreBrush = (Brush)s.GetAttribute("ForeColor");
				g.FillPolygon(foreBrush, _ptCursor);
				return;
			}

			// indent rendering and node rendering
			if (width > 0 && rc.Width > 12)
			{
				Node node = Rows[row].Node;
				if (node != null && node.Level >= 0)
				{
					int indent = (node.Level + 1) * _grid._tree.Indent;
                    Margins margins = (Margins)s.GetAttribute("Padding");
					margins.Left += indent;
					s.Render(g, rc, str, img, (C1.Win.C1FlexGrid.Util.Styles.RenderFlags)flags);
					margins.Left -= indent;
					_grid._tree.DrawNode(this, g, rc, node, row);
					return;
				}
			}

			// regular drawing
			s.Render(g, rc, str, img, (C1.Win.C1FlexGrid.Util.Styles.RenderFlags)flags);
		}
		internal bool CellHasEditor(int row, int col)
		{
			// control-level-issues
			if (!AllowEditing || !this.Cols[col].AllowEditing ||
				!this.Rows[row].AllowEditing)
			{
				return false;
			}
			if (_grid.IsCellFixed(row, col))
			{
				return false;
			}
			if (this.BeforeEdit == null)
			{
				return true;
			}
			RowColEventArgs e = new RowColEventArgs(row, col);
			BeforeEdit(this, e);	// allow use code to cancel the edit
			return !e.Cancel;
		}
		internal bool CellHasButton(int row, int col)
		{
			// get some flags
			bool cursor = IsCellCursor(row, col);
			bool editing = (this.Editor is System.Windows.Forms.TextBox);

			// never on cursor if there is a different editor active
			if (cursor && this.Editor != null && !editing)
			{
				return false;
			}

			// rules...
			switch (_showButtons)
			{
				case ShowButtonsEnum.Always:
					return true;

				case ShowButtonsEnum.WithFocus:
					return cursor;

				case ShowButtonsEnum.WhenEditing:
					return cursor ? editing : false;
			}

			// never by default
			return false;
		}
		internal virtual C1.Win.C1FlexGrid.Util.Styles.Style GetStyleDisplay(int row, int col)
		{
			// try style from model
			C1.Win.C1FlexGrid.Util.Styles.Style s = _grid.GetStyleDisplay(row, col);

			// overriden by search?
			if (_kbdHandler.IsSearching() && IsCellCursor(row, col))
				return _grid.GetStyle(CellStyleEnum.Search).SetParent(s, false);

			// overridden by cell highlight?
			if (this.IsCellHighlighted(row, col))
				return _grid.GetStyle(CellStyleEnum.Highlight).SetParent(s, false);

			// overridden by focus cursor?
			if (IsCellCursor(row, col) && this.Focused)
				return _grid.GetStyle(CellStyleEnum.Focus).SetParent(s, false);

			// done
			return s;
		}

		// get the formatted data to display at a given cell
		internal string GetDataDisplay(int row, int col, out Image img, out CheckEnum chk)
		{
			return _grid.GetDataDisplay(row, col, out img, out chk);
		}
		internal bool SetDataInternal(int row, int col, object data, bool coerce)
		{
			bool ok = _grid.SetData(row, col, data, coerce);
			if (!ok)
			{
				string msg = string.Format("Cannot assign value '{0}' to column {1}.", data, col);
				Exception e = new ArgumentException(msg);
				OnGridError(row, col, e, true);
			}
			return ok;
		}
		#endregion ** overrides

		#region ** tri-state checkboxes

		/// <summary>
		/// Returns a value indicating whether the cell contains a checkbox, and if it does,
		/// whether the checkbox is checked, unchecked, or grayed.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <returns>A <see cref="CheckEnum"/> value indicating the state of the cell's checkbox.</returns>
		
		public virtual CheckEnum GetCellCheck(int row, int col)
		{
			return _grid.GetCellCheck(row, col);
		}
		/// <summary>
		/// Used to set the state of checkboxes.
		/// </summary>
		/// <param name="row">The cell's row index.</param>
		/// <param name="col">The cell's column index.</param>
		/// <param name="check">A <see cref="CheckEnum"/> value indicating the new state of the cell's checkbox.</param>
		public virtual void SetCellCheck(int row, int col, CheckEnum check)
		{
            _grid.SetCellCheck(row, col, check);
		}
		internal virtual void ToggleCellCheck(int row, int col, bool extend)
		{
			CheckEnum chk = GetNextCheckValue(row, col);
			if (chk == CheckEnum.None)
				return;

			// toggling one cell or all rows in the selection?
			if (extend && SelectionMode == SelectionModeEnum.ListBox && Rows[row].Selected)
			{
				for (int r = Rows.Fixed; r < Rows.Count; r++)
				{
					if (Rows[r].Selected && GetCellCheck(r, col) != CheckEnum.None)
						SetCellCheck(r, col, chk);
				}
				return;
			}

			// toggling one cell or all cells in the selection?
			CellRange rgSel = this.Selection;
			if (extend && SelectionMode != SelectionModeEnum.ListBox && rgSel.Contains(row, col))
			{
				for (int r = rgSel.r1; r <= rgSel.r2; r++)
				{
					for (int c = rgSel.c1; c <= rgSel.c2; c++)
					{
						if (GetCellCheck(r, c) != CheckEnum.None)
							SetCellCheck(r, c, chk);
					}
				}
				return;
			}

			// OK: toggle a single cell only
			SetCellCheck(row, col, chk);
		}
		internal void ToggleCellCheck(int row, int col)
		{
			this.ToggleCellCheck(row, col, false);
		}

		// get the next state for a check
		internal CheckEnum GetNextCheckValue(CheckEnum chk)
		{
			switch (chk)
			{
				case CheckEnum.Checked: return CheckEnum.Unchecked;
				case CheckEnum.Unchecked: return CheckEnum.Checked;
				case CheckEnum.TSChecked: return CheckEnum.TSUnchecked;
				case CheckEnum.TSUnchecked: return CheckEnum.TSGrayed;
				case CheckEnum.TSGrayed: return CheckEnum.TSChecked;
			}
			return CheckEnum.None;
		}

		// get the next check state for a cell
		internal CheckEnum GetNextCheckValue(int row, int col)
		{
			return this.GetNextCheckValue(this.GetCellCheck(row, col));
		}
		// get the image for the specified check state
		internal System.Drawing.Image GetCheckImage(CheckEnum chk)
		{
			GlyphEnum g = GlyphEnum.None;
			switch (chk)
			{
				case CheckEnum.None: return null;
				case CheckEnum.Checked: g = GlyphEnum.Checked; break;
				case CheckEnum.Unchecked: g = GlyphEnum.Unchecked; break;
				case CheckEnum.TSChecked: g = GlyphEnum.Checked; break;
				case CheckEnum.TSUnchecked: g = GlyphEnum.Unchecked; break;
				case CheckEnum.TSGrayed: g = GlyphEnum.Grayed; break;
			}
			return (Image)_glyphs[(int)g];
		}

		// get the rectangle occupied by the checkbox
		internal Rectangle GetCheckRect(int row, int col, C1.Win.C1FlexGrid.Util.Styles.Style s, Rectangle rc)
		{
			int indent = _grid._tree.GetCellIndent(row, col);
			if (indent > 0 && rc.Width > 12)
			{
				rc.X += indent;
				rc.Width -= indent;
			}
			return s.GetImageRectangle(rc, (Image)_glyphs[(int)GlyphEnum.Checked]);
		}
		#endregion ** tri-state checkboxes

		#region ** auto-sizing columns and rows

		/// <summary>
		/// Adjusts columns' widths to fit the content of cells.
		/// </summary>
		/// <param name="row1">The index of the first row to include when calculating column width.</param>
		/// <param name="col1">The index of the first column to adjust.</param>
		/// <param name="row2">The index of the last row to include when calculating column width.</param>
		/// <param name="col2">The index of the last column to adjust.</param>
		/// <param name="extraSpace">Extra space to add (in pixels).</param>
		/// <param name="flags">Combination of flags from the <see cref="AutoSizeFlags"/> enumeration.</param>
		/// <remarks>
		/// Use the <paramref name="flags"/> parameter to specify whether hidden rows and columns should be ignored
		/// and whether adjacent columns should be made the same size.
		/// </remarks>
		public virtual void AutoSizeCols(int row1, int col1, int row2, int col2, int extraSpace, AutoSizeFlags flags)
		{
			bool fRed = this.Redraw;
			if (col1 != col2) this.Redraw = false;
			try
			{
				using (System.Drawing.Graphics g = CreateGraphics())
				{
					AutoSizeCols(g, row1, col1, row2, col2, extraSpace, flags);
				}
			}
			finally
			{
				this.Redraw = fRed;
			}
		}
		/// <summary>
		/// Adjusts all of the columns' widths to fit the content of cells.
		/// </summary>
		public virtual void AutoSizeCols()
		{
			this.AutoSizeCols(4);
		}
		/// <summary>
		/// Adjusts the specified columns' widths to fit the content of cells.
		/// </summary>
		/// <param name="col1">The index of the first column to adjust.</param>
		/// <param name="col2">The index of the last column to adjust.</param>
		/// <param name="extraSpace">Extra space to add (in pixels).</param>
		public virtual void AutoSizeCols(int col1, int col2, int extraSpace)
		{
			this.AutoSizeCols(0, col1, this.Rows.Count - 1, col2, extraSpace, AutoSizeFlags.IgnoreHidden);
		}
		/// <summary>
		/// Adjusts all of the columns' widths to fit the content of cells.
		/// </summary>
		/// <param name="extraSpace">Extra space to add (in pixels).</param>
		public virtual void AutoSizeCols(int extraSpace)
		{
			this.AutoSizeCols(0, 0, this.Rows.Count - 1, Cols.Count - 1, extraSpace, AutoSizeFlags.IgnoreHidden);
		}
		/// <summary>
		/// Adjusts the specified column's width to fit the content of cells.
		/// </summary>
		/// <param name="col">The index of the column to adjust.</param>
		public virtual void AutoSizeCol(int col)
		{
			AutoSizeCol(col, 4);
		}
		/// <summary>
		/// Adjusts the specified column's width to fit the content of cells.
		/// </summary>
		/// <param name="col">The index of the column to adjust.</param>
		/// <param name="extraSpace">Extra space to add (in pixels).</param>
		public virtual void AutoSizeCol(int col, int extraSpace)
		{
			AutoSizeCols(0, col, Rows.Count - 1, col, extraSpace, AutoSizeFlags.IgnoreHidden);
		}
		/// <summary>
		/// Adjusts rows' heights to fit the content of cells.
		/// </summary>
		/// <param name="row1">The index of the first row to adjust.</param>
		/// <param name="col1">The index of the first column to include when calculating row height.</param>
		/// <param name="row2">The index of the last row to adjust.</param>
		/// <param name="col2">The index of the last column to include when calculating row height.</param>
		/// <param name="extra">Extra space to add (in pixels).</param>
		/// <param name="flags">Combination of flags from the <see cref="AutoSizeFlags"/> enumeration.</param>
		/// <remarks>
		/// Use the <paramref name="flags"/> parameter to specify whether hidden columns should be ignored
		/// and whether adjacent rows should be made the same size.
		/// </remarks>
		public virtual void AutoSizeRows(int row1, int col1, int row2, int col2, int extra, AutoSizeFlags flags)
		{
			using (System.Drawing.Graphics g = CreateGraphics())
			{
				AutoSizeRows(g, row1, col1, row2, col2, extra, flags);
			}
		}
		/// <summary>
		/// Adjusts all rows' heights to fit the content of cells.
		/// </summary>
		public virtual void AutoSizeRows()
		{
			this.AutoSizeRows(0, 0, this.Rows.Count - 1, Cols.Count - 1, 0, AutoSizeFlags.IgnoreHidden);
		}
		/// <summary>
		/// Adjusts the specified rows' height to fit the content of cells.
		/// </summary>
		/// <param name="row">The index of the row to adjust.</param>
		public virtual void AutoSizeRow(int row)
		{
			this.AutoSizeRows(row, 0, row, Cols.Count - 1, 0, AutoSizeFlags.IgnoreHidden);
		}
		
		// ** implementation

		internal virtual void AutoSizeCols(Graphics g, int row1, int col1, int row2, int col2, int extra, AutoSizeFlags flags)
		{
			// validate params
			if (row2 > Rows.Count - 1)
                row2 = Rows.Count - 1;
			if (col2 > Cols.Count - 1)
                col2 = Cols.Count - 1;

			// measure the cells
			bool ignoreHidden = (flags & AutoSizeFlags.IgnoreHidden) != 0;
			bool sameSize = (flags & AutoSizeFlags.SameSize) != 0;
			int width = -1;
			for (int c = col1; c <= col2; c++)
			{
				// skip hidden columns
				if (ignoreHidden && this.Cols[c].WidthDisplay == 0)
					continue;

				// measure size
                int indentWid = _grid._tree.TreeWidth(c);
				for (int r = row1; r <= row2; r++)
				{
					// skip hidden rows
					if (ignoreHidden && this.Rows[r].HeightDisplay == 0)
						continue;

					// get content for the cell
					Image imgData;
					CheckEnum chk;
					string strData = this.GetDataDisplay(r, c, out imgData, out chk);
					if (imgData != null || strData.Length > 0)
					{
						// measure, compare to previous
						C1.Win.C1FlexGrid.Util.Styles.Style s = this.GetStyleDisplay(r, c);
						int wid = s.GetWidth(g, strData, imgData) + indentWid;
						if (wid > width)
							width = wid;
					}
				}

				// update width now if we're not being uniform
				if (!sameSize && width > -1)
				{
	                this.Cols[c].Width = width + extra;
					width = -1;
				}
			}

			// update now that we can
			if (sameSize && width > -1)
			{
				for (int c = col1; c <= col2; c++)
				{
					this.Cols[c].Width = width + extra;
				}
			}
		}
		internal virtual void AutoSizeRows(Graphics g, int row1, int col1, int row2, int col2, int extra, AutoSizeFlags flags)
		{
			// validate params
			if (row2 > this.Rows.Count - 1)
                row2 = this.Rows.Count - 1;
			if (col2 > Cols.Count - 1)
                col2 = Cols.Count - 1;

			// measure the cells
			bool ignoreHidden = (flags & AutoSizeFlags.IgnoreHidden) != 0;
			bool sameSize = (flags & AutoSizeFlags.SameSize) != 0;
			int height = -1;
			for (int r = row1; r <= row2; r++)
			{
				// measure size
				for (int c = col1; c <= col2; c++)
				{
					// skip hidden columns
					if (ignoreHidden && this.Cols[c].WidthDisplay == 0)
						continue;

					// get content for the cell and measure
					Image imgData;
					CheckEnum chk;
					string strData = this.GetDataDisplay(r, c, out imgData, out chk);
					if (imgData != null || (strData != null && strData.Length > 0))
					{
						C1.Win.C1FlexGrid.Util.Styles.Style s = this.GetStyleDisplay(r, c);
						int h = s.GetHeight(g, Cols[c].WidthDisplay, strData, imgData);
						if (h > height)
							height = h;
					}
				}

				// update height now if we're not being uniform
				if (!sameSize && height > -1)
				{
					// don't go below the minimum
					int h2 = height + extra;
                    if (h2 <= Rows.DefaultSize)
                        h2 = -1;
	                Rows[r].Height = h2;
					height = -1;
				}
			}

			// update now that we can
			if (sameSize && height > -1)
			{
				// don't go below the minimum
				int h2 = height + extra;
                if (h2 <= Rows.DefaultSize)
                    h2 = -1;
                for (int r = row1; r <= row2; r++)
				{
					this.Rows[r].Height = h2;
				}
			}
		}

		#endregion ** auto-sizing columns and rows

		#region ** overrides
		/// <summary>
		/// Raises the <see cref="Control.GotFocus"/> event.
		/// </summary>
		protected override void OnGotFocus(EventArgs e)
		{
			if (HighLight == HighLightEnum.WithFocus)
			{
				this.Invalidate(); // highlight
			}
			else
			{
				Invalidate(SelHandler.GetCursor());
			}
			base.OnGotFocus(e);
		}

		/// <summary>
		/// Raises the <see cref="Control.LostFocus"/> event.
		/// </summary>
		protected override void OnLostFocus(EventArgs e)
		{
			// end drag
			_mouseHandler.ResetMouse();

			// be careful when the focus moves to our editor
			if (this.Editor != null && Editor.Focused)
			{
				return;
			}

			// redraw grid to paint selection or other focus-related stuff
			if (HighLight == HighLightEnum.WithFocus)
			{
				this.Invalidate(); // highlight
			}
			else
			{
				Invalidate(SelHandler.GetCursor());
			}

			// notify datasource
			if (_grid.IsDataBound())
			{
				this._grid._dataSource.OnLostFocus();
			}

			// base stuff
			base.OnLostFocus(e);
		}

		/// <summary>
		/// Tracks the state of the modifier keys when a key is released.
		/// </summary>
		protected override void OnKeyUp(KeyEventArgs e)
		{
			_control = e.Control;
			_shift = e.Shift;
			base.OnKeyUp(e);
		}
		/// <summary>
		/// Keeps the cursor keys, and Tab when <see cref="KeyActionTab"/> moves, for the grid
		/// instead of moving the focus.
		/// </summary>
		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData & Keys.KeyCode)
			{
				case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right:
				case Keys.PageUp: case Keys.PageDown: case Keys.Home: case Keys.End:
					return true;
				case Keys.Tab:
					return KeyActionTab != KeyActionEnum.None;
			}
			return base.IsInputKey(keyData);
		}
		/// <summary>
		/// Raises the <see cref="Control.KeyDown"/> event.
		/// </summary>
		protected override void OnKeyDown(KeyEventArgs e)
		{
			_control = e.Control;
			_shift = e.Shift;
			_mouseHandler.CancelDragResize();
            
            base.OnKeyDown(e);
            if (e.Handled)
            {
                return;
            }

            if (_kbdHandler.OnKeyDown(e))
			{
				this.Update();
			}
		}
		/// <summary>
		/// Raises the <see cref="Control.KeyPress"/> event.
		/// </summary>
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
            base.OnKeyPress(e);
            if (e.Handled)
            {
                return;
            }
            _kbdHandler.OnKeyPress(e);
		}
		/// <summary>
		/// Raises the <see cref="Control.MouseDown"/> event.
		/// </summary>
		protected override void OnMouseDown (MouseEventArgs e)
		{
			bool cancel = false;
			
			// allow user code to cancel...
			if (BeforeMouseDown != null)
			{
				BeforeMouseDownEventArgs be = new BeforeMouseDownEventArgs(e);
				BeforeMouseDown(this, be);
				cancel = be.Cancel;
			}

			// cancel?
			if (cancel || !FinishEditing())
			{
				base.Capture = false;
				return;
			}

			// handle clicks and double-clicks
			if ((e.Button & MouseButtons.Left) != 0)
			{
				if (!Focused)
				{
					Focus();
				}

				// determine whether it's a double click
				if ((DateTime.Now - _lastClick).TotalMilliseconds < C1.Util.SystemInformation.DoubleClickTime)
				{
					_mouseHandler.HandleDown(e);
					_mouseHandler.HandleDoubleClick();
					_lastClick = DateTime.MinValue; // don't treat a triple-click as another double-click
				}
				else
				{
					_mouseHandler.HandleDown(e);
					_lastClick = DateTime.Now;
				}
			}

			// continue processing mouse down
			base.OnMouseDown(e);
		}
		/// <summary>
		/// Raises the <see cref="Control.MouseMove"/> event.
		/// </summary>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			_mouseHandler.HandleMove(e);
			base.OnMouseMove(e);
		}
		/// <summary>
		/// Raises the <see cref="Control.MouseUp"/> event.
		/// </summary>
		protected override void OnMouseUp(MouseEventArgs e)
		{
			_mouseHandler.HandleUp();
			base.OnMouseUp(e);
		}

		/// <summary>
		/// Handles scrolling: updates the view range, repaints the scrolled area and
		/// raises the <see cref="BeforeScroll"/> and <see cref="AfterScroll"/> events.
		/// </summary>
		protected override void OnScroll (ScrollBars sb)
		{
			// save old range
			CellRange rgOld = _viewRange;

			// adjust view range to new scroll positions
			UpdateViewRange();
			CellRange rgNew = _viewRange;

			// invalidate scroll area
			Rectangle rc = this.ClientRectangle;
			if (sb == ScrollBars.Horizontal)
			{
                int left = ScrollRectangle.Left;
                rc.X += left; 
                rc.Width -= left;
			}
			else if (sb == ScrollBars.Vertical)
			{
                int top = ScrollRectangle.Top;
                rc.Y += top; 
                rc.Height -= top;
			}
			base.Invalidate(rc);

			// fire BeforeScroll/AfterScroll
			if (_cancelScroll) return;
			if (BeforeScroll == null && AfterScroll == null) return;
			RangeEventArgs e = new RangeEventArgs(rgOld, rgNew);
			if (BeforeScroll != null)
			{
				BeforeScroll(this, e);
			}

			// did the user cancel the scroll?
			if (e.Cancel)
			{
				_cancelScroll = true;
				this.TopRow = rgOld.r1;
				this.LeftCol = rgOld.c1;
				_cancelScroll = false;
				return;
			}

			// scroll is not cancelled, good...
			if (AfterScroll != null)
			{
				AfterScroll(this, e);
			}
		}

		/// <summary>
		/// Raises the <see cref="BeforeScrollTip"/> event right before the scroll tip
		/// is shown, so the tip text can be changed.
		/// </summary>
		protected override void OnScrollTip(int newValue)
		{
			if (BeforeScrollTip == null)
			{
				return;
			}

			// check sizes and indices
			if (Rows.Count <= Rows.Fixed)
				return;
			int vy = Rows.Fixed + Rows.Frozen;
			if (vy >= Rows.Count)
				return;

			// get the row under the scroll handle
			int mid = (Rows[vy].Top + Rows[vy].Bottom) / 2;
			vy = Rows.GetItemAt(mid + newValue);
			while (vy < Rows.Count - 1 && Rows[vy].HeightDisplay == 0)
				vy++;

			// fire the event
			BeforeScrollTip(this, new RowColEventArgs(vy, LeftCol));
		}
		/// <summary>
		/// Updates the scrollbars, adjusting the page size for the frozen area.
		/// </summary>
		protected override void UpdateScrollbars()
		{
			base.UpdateScrollbars (); // the parent sets up the slider values first
			if (_vScrollBar.Visible)
			{
				int page = _vScrollBar.LargeChange;
				for (int r = 0; r < Rows.Fixed + Rows.Frozen; r++)
				{
					page -= Rows[r].HeightDisplay;
				}
				_vScrollBar.LargeChange = Math.Max(page, _vScrollBar.SmallChange);
			}
			if (_hScrollBar.Visible)
			{
				int page = _hScrollBar.LargeChange;
				for (int c = 0; c < Cols.Fixed + Cols.Frozen; c++)
				{
					page -= Cols[c].WidthDisplay;
				}
				_hScrollBar.LargeChange = Math.Max(page, _hScrollBar.SmallChange);
			}
		}

		/// <summary>
		/// Gets or sets the font used to display text in the grid.
		/// Setting it also adjusts the default row and column sizes to fit the font.
		/// </summary>
		public override Font Font
		{
			get
			{
				if (_grid != null)
				{
					return Styles.Normal.Font;
				}
				return base.Font;
			}
			set
			{
				if (base.Font != value)
				{
					base.Font = value;
				}
				if (_grid != null && base.Font != Styles.Normal.Font)
				{
					CellStyle s = Styles.Normal;
					s.Font = base.Font;

					// get height of the font
					System.Drawing.Graphics g = this.CreateGraphics();
					int fhei = (int)g.MeasureString("Hj", s.Font).Height;
					g.Dispose();

					// set row/col height/width
					int hei = s.Margins.Top + s.Margins.Bottom;
					Rows.DefaultSize = fhei + hei + 3;
					Cols.DefaultSize = 5 * Rows.DefaultSize;
					this.SetScrollSize();
				}
			}
		}

		/// <summary>
		/// Gets or sets the background color of the grid.
		/// </summary>
		public override Color BackColor
		{
			get
			{
				if (_grid != null)
				{
					return Styles.Normal.BackColor;
				}
				return base.BackColor;
			}
			set
			{
				if (base.BackColor != value)
				{
					base.BackColor = value;
				}
				if (_grid != null && base.BackColor != Styles.Normal.BackColor)
				{
					Styles.Normal.BackColor = value;
					Styles.Alternate.BackColor = value;
					this.Invalidate();
				}
			}
		}
		/// <summary>
		/// Gets or sets the foreground color of the grid.
		/// </summary>
		public override Color ForeColor
		{
			get
			{
				if (_grid != null)
				{
					return Styles.Normal.ForeColor;
				}
				return base.ForeColor;
			}
			set
			{
				if (base.ForeColor != value)
				{
					base.ForeColor = value;
				}
				if (_grid != null && base.ForeColor != Styles.Normal.ForeColor)
				{
					Styles.Normal.ForeColor = value;
					Styles.Alternate.ForeColor = value;
					this.Invalidate();
				}
			}
		}

		private static System.Drawing.Point[] _ptCursor = new Point[3];
		#endregion ** overrides
	}
}
