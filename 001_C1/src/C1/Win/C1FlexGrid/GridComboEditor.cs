using System;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Combo box cell editor for a ComboList: "a|b|c" is a drop-down list, "|a|b|c" (leading
	/// pipe) an editable combo, which takes the cell's EditMask.
	/// </summary>
	internal class GridComboEditor : Util.BaseControls.MaskedComboBox, IGridEditor
	{
		GridEditHandler _handler;

		//------------------------------------------------------------------------------
		internal GridComboEditor(GridEditHandler handler)
		{
			_handler = handler;
			Visible = false;
		}
		//------------------------------------------------------------------------------
		internal void SetList(string list)
		{
			bool editable = list.StartsWith("|");
			DropDownStyle = editable ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
			Items.Clear();
			Items.AddRange((editable ? list.Substring(1) : list).Split('|'));
		}

		#region IGridEditor
		//------------------------------------------------------------------------------
		// a printable key picks the first item starting with it (or, editable, becomes the text)
		public void StartEditing(int row, int col, char key)
		{
			Show(row, col);
			if (char.IsControl(key))
				return;
			int index = FindString(key.ToString());
			if (IsCombo())
			{
				Text = key.ToString();
				Select(1, 0);
			}
			else if (index > -1)
			{
				SelectedIndex = index;
			}
		}
		// the mouse opens the list
		public void StartEditing(int row, int col, Point pt, bool dblClick)
		{
			Show(row, col);
			DroppedDown = true;
		}
		public void UpdatePosition()
		{
			Bounds = _handler._view.GetCellRectEditor(_handler._row, _handler._col);
		}
		public object GetContent()
		{
			return IsCombo() ? GetValidContent() : Text;
		}
		void Show(int row, int col)
		{
			string text = Util.Types.ToString(_handler._view.GetData(row, col));
			if (IsCombo())
				Text = text;
			else
				SelectedIndex = FindStringExact(text);
			UpdatePosition();
			Visible = true;
			Focus();
		}
		#endregion

		#region events
		//------------------------------------------------------------------------------
		protected override void OnKeyDown(KeyEventArgs e)
		{
			_handler.OnEditorKeyDown(e, false);
			if (!e.Handled) base.OnKeyDown(e);
		}
		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			_handler.OnEditorKeyPress(e);
			if (!e.Handled) base.OnKeyPress(e);
		}
		protected override void OnKeyUp(KeyEventArgs e)
		{
			_handler.OnEditorKeyUp(e);
			if (!e.Handled) base.OnKeyUp(e);
		}
		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			if (Visible && _handler._editor == this && !IsUpdating())
				_handler._view.OnChangeEdit();
		}
		protected override void OnDropDown(EventArgs e)
		{
			base.OnDropDown(e);
			_handler._view.OnComboDropDown(_handler._row, _handler._col);
		}
		protected override void OnDropDownClosed(EventArgs e)
		{
			base.OnDropDownClosed(e);
			_handler._view.OnComboCloseUp(_handler._row, _handler._col);
		}
		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave(e);
			_handler.OnEditorLeave(this);
		}
		#endregion
	}
}
