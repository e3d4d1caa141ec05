using System;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Text box cell editor, with the cell's EditMask when it has one.
	/// </summary>
	internal class GridTextEditor : Util.BaseControls.MaskedTextBox, IGridEditor
	{
		GridEditHandler _handler;

		//------------------------------------------------------------------------------
		internal GridTextEditor(GridEditHandler handler)
		{
			_handler = handler;
			Visible = false;
			AutoSize = false;
			BorderStyle = System.Windows.Forms.BorderStyle.None;
		}

		#region IGridEditor
		//------------------------------------------------------------------------------
		// a printable key replaces the content (caret after it), any other keeps it selected
		public void StartEditing(int row, int col, char key)
		{
			Show(Util.Types.ToString(_handler._view.GetData(row, col)));
			if (char.IsControl(key))
			{
				SelectAll();
				return;
			}
			Text = key.ToString();
			Select(EditPosition(1), 0);
		}
		// the mouse keeps the content, selected on a double-click, else with the caret at its end
		public void StartEditing(int row, int col, Point pt, bool dblClick)
		{
			Show(Util.Types.ToString(_handler._view.GetData(row, col)));
			if (dblClick)
				SelectAll();
			else
				Select(Text.Length, 0);
		}
		public void UpdatePosition()
		{
			Bounds = _handler._view.GetCellRectEditor(_handler._row, _handler._col);
		}
		// text that fits the mask (or the raw text)
		public object GetContent()
		{
			return GetValidContent();
		}
		void Show(string text)
		{
			Text = text;
			UpdatePosition();
			Visible = true;
			Focus();
		}
		#endregion

		#region events
		//------------------------------------------------------------------------------
		protected override void OnKeyDown(KeyEventArgs e)
		{
			_handler.OnEditorKeyDown(e, true);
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
		// one ChangeEdit per edit once shown: not while the mask rewrites the text
		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			if (Visible && _handler._editor == this && !IsUpdating())
				_handler._view.OnChangeEdit();
		}
		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave(e);
			_handler.OnEditorLeave(this);
		}
		#endregion
	}
}
