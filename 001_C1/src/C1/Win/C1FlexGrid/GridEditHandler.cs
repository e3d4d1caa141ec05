using System;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Shows, positions and commits the cell editor of a grid: a text box, a combo list
	/// (ComboList), either with an EditMask, and check boxes toggled in place.
	/// </summary>
	internal class GridEditHandler
	{
		internal C1FlexGridBase _view;
		internal Control _editor;				// active editor, null when not editing
		internal int _row, _col;				// cell being edited
		GridTextEditor _textEditor;				// editors are created on first use and reused
		GridComboEditor _comboEditor;
		bool _finishing;						// FinishEditing is hiding the editor

		//------------------------------------------------------------------------------
		internal GridEditHandler(C1FlexGridBase view)
		{
			_view = view;
		}

		#region start
		//------------------------------------------------------------------------------
		/// <summary>
		/// Starts editing by a key: a printable key replaces the content, Enter (or any key
		/// when forced) keeps it; Space or Enter toggles a check box, Enter on an ellipsis
		/// cell raises CellButtonClick.
		/// </summary>
		internal bool StartEditing(int row, int col, char key, bool force)
		{
			if ((!force && key != '\r' && char.IsControl(key)) || !CanEdit(row, col))
				return false;
			EditorTypeEnum type = GetEditorType(row, col);
			if (type == EditorTypeEnum.Checkbox)
				return (key == ' ' || key == '\r') && ToggleCheck(row, col);
			if (type == EditorTypeEnum.PopUp)
			{
				if (key == '\r')
					_view.OnCellButtonClick(row, col);
				return false;
			}
			IGridEditor ed = ShowEditor(row, col, type);
			if (ed == null)
				return false;
			ed.StartEditing(row, col, key);
			return true;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Starts editing by the mouse at pt (client coordinates): a click on a cell button
		/// raises CellButtonClick (ellipsis) or drops the list down, a click on a check box
		/// toggles it, a double-click opens the editor.
		/// </summary>
		internal bool StartEditing(int row, int col, Point pt, bool dblClick)
		{
			if (!CanEdit(row, col))
				return false;
			EditorTypeEnum type = GetEditorType(row, col);
			Rectangle rc = _view.GetCellRectDisplay(row, col);
			bool onButton = GetButtonRect(rc).Contains(pt);
			switch (type)
			{
				case EditorTypeEnum.Checkbox:
					Rectangle rcCheck = _view.GetCheckRect(row, col, _view._grid.GetStyleDisplay(row, col), rc);
					return (dblClick || rcCheck.Contains(pt)) && ToggleCheck(row, col);
				case EditorTypeEnum.PopUp:
				case EditorTypeEnum.PopEdit:
					if (onButton)
					{
						_view.OnCellButtonClick(row, col);
						return false;
					}
					if (type == EditorTypeEnum.PopUp)
						return false;
					break;
				case EditorTypeEnum.DropDown:
					if (!onButton && !dblClick)
						return false;
					break;
				default:
					if (!dblClick)
						return false;
					break;
			}
			IGridEditor ed = ShowEditor(row, col, type);
			if (ed == null)
				return false;
			ed.StartEditing(row, col, pt, dblClick);
			return true;
		}
		// commits an open editor, then asks the grid (AllowEditing, fixed cells, BeforeEdit)
		bool CanEdit(int row, int col)
		{
			if (!FinishEditing(false))
				return false;
			return !_view._grid.IsBadRowCol(row, col) && !_view._grid.IsCellFixed(row, col) &&
				_view.CanStartEdit(row, col);
		}
		// raises StartEdit, then places and sets up the editor for the cell; null when cancelled
		IGridEditor ShowEditor(int row, int col, EditorTypeEnum type)
		{
			if (_view.OnStartEdit(row, col))
				return null;

			// pick the editor: combo lists get the combo box, the rest the text box
			Control ed;
			if (type == EditorTypeEnum.DropDown)
			{
				if (_comboEditor == null) _comboEditor = new GridComboEditor(this);
				_comboEditor.SetList(_view._grid.GetCellComboList(row, col));
				ed = _comboEditor;
			}
			else
			{
				if (_textEditor == null) _textEditor = new GridTextEditor(this);
				ed = _textEditor;
			}
			if (ed.Parent != _view)
				_view.Controls.Add(ed);

			// look of the cell
			CellStyle cs = new CellStyle(_view._grid.GetStyleDisplay(row, col));
			ed.Font = cs.Font;
			ed.BackColor = cs.BackColor;
			ed.ForeColor = cs.ForeColor;
			if (ed is TextBox)
				((TextBox)ed).TextAlign = cs.GetEditorAlign(Util.Types.ToString(_view.GetData(row, col)));
			if (ed is Util.BaseControls.MaskedTextBox)
				((Util.BaseControls.MaskedTextBox)ed).Mask = _view._grid.GetCellEditMask(row, col);
			else
				((Util.BaseControls.MaskedComboBox)ed).Mask = _view._grid.GetCellEditMask(row, col);

			_row = row;
			_col = col;
			_editor = ed;
			_view.OnSetupEditor(row, col);
			return (IGridEditor)ed;
		}
		// toggles a check box after ValidateEdit (which gets the new state) allows it
		bool ToggleCheck(int row, int col)
		{
			if (_view.OnValidateEdit(row, col))
				return false;
			_view.ToggleCellCheck(row, col);
			_view.OnAfterEdit(row, col);
			return true;
		}
		#endregion

		#region finish
		//------------------------------------------------------------------------------
		/// <summary>
		/// Ends editing. Unless cancelled, ValidateEdit may keep the editor open (false is
		/// returned), then the content is stored in the cell and AfterEdit is raised.
		/// Returns true when no editor is left active.
		/// </summary>
		internal bool FinishEditing(bool cancel)
		{
			if (_editor == null || _finishing)
				return true;
			IGridEditor ed = (IGridEditor)_editor;
			int row = _row, col = _col;
			if (!cancel)
			{
				if (_view.OnValidateEdit(row, col, ed.IsValid()))
					return false;
				if (!_view.SetDataInternal(row, col, ed.GetContent(), true))
					return false;
			}

			// hide the editor; the focus goes back to the grid
			_finishing = true;
			Control ctl = _editor;
			_editor = null;
			bool focused = ctl.Focused;
			ctl.Visible = false;
			if (focused)
				_view.Focus();
			_finishing = false;
			_view.Invalidate(row, col);
			if (!cancel)
				_view.OnAfterEdit(row, col);
			return true;
		}
		#endregion

		#region editor state
		//------------------------------------------------------------------------------
		internal bool IsActive()
		{
			return _editor != null;
		}
		//------------------------------------------------------------------------------
		internal void UpdatePosition()
		{
			if (_editor != null)
				((IGridEditor)_editor).UpdatePosition();
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the button at the right of a cell rectangle (a scroll bar's width, or the
		/// whole cell when narrower).
		/// </summary>
		internal Rectangle GetButtonRect(Rectangle rc)
		{
			int width = Math.Min(C1.Util.SystemInformation.VerticalScrollBarWidth, rc.Width);
			return new Rectangle(rc.Right - width, rc.Y, width, rc.Height);
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets the editor for a cell: check boxes for cells showing one, then by the combo
		/// list: "..." an ellipsis button, "|..." a text box with one, "a|b" a drop-down list,
		/// "|a|b" an editable one; a text box when there is no list.
		/// </summary>
		internal EditorTypeEnum GetEditorType(int row, int col)
		{
			if (_view.GetCellCheck(row, col) != CheckEnum.None)
				return EditorTypeEnum.Checkbox;
			string list = _view._grid.GetCellComboList(row, col);
			if (list == null || list.Length == 0)
				return EditorTypeEnum.TextBox;
			if (list == "...")
				return EditorTypeEnum.PopUp;
			if (list == "|...")
				return EditorTypeEnum.PopEdit;
			return EditorTypeEnum.DropDown;
		}
		#endregion

		#region editor events
		//------------------------------------------------------------------------------
		// keys in an editor: the KeyDownEdit handler first, then Escape cancels; Enter and (in
		// a text box) Up/Down commit and go on to the grid's keyboard handling
		internal void OnEditorKeyDown(KeyEventArgs e, bool arrows)
		{
			if (_view.OnKeyDownEdit(_row, _col, e))
			{
				e.Handled = true;
				return;
			}
			switch (e.KeyCode)
			{
				case Keys.Escape:
					FinishEditing(true);
					e.Handled = true;
					break;
				case Keys.Enter:
				case Keys.Up:
				case Keys.Down:
					if (e.KeyCode != Keys.Enter && !arrows)
						break;
					e.Handled = true;
					if (FinishEditing(false))
						_view._kbdHandler.OnKeyDown(e);
					break;
			}
		}
		internal void OnEditorKeyPress(KeyPressEventArgs e)
		{
			if (_view.OnKeyPressEdit(_row, _col, e) || e.KeyChar == '\r' || e.KeyChar == (char)27)
				e.Handled = true;
		}
		internal void OnEditorKeyUp(KeyEventArgs e)
		{
			if (_view.OnKeyUpEdit(_row, _col, e))
				e.Handled = true;
		}
		// focus left the editor for another control: commit
		internal void OnEditorLeave(Control ed)
		{
			if (_editor == ed && !_finishing)
				FinishEditing(false);
		}
		#endregion
	}
}
