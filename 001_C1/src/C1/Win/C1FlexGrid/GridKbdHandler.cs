using System;
using System.Windows.Forms;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Handles the keyboard for a grid: cursor keys, the Enter/Tab actions, typing into
	/// the editor and AutoSearch.
	/// </summary>
	internal class GridKbdHandler
	{
		internal C1FlexGridBase _view;
		internal AutoSearchEnum AutoSearch;
		internal double AutoSearchDelay;		// seconds before the search buffer is cleared
		internal KeyActionEnum _actionEnter;
		internal KeyActionEnum _actionTab;
		string _search = "";					// AutoSearch buffer
		int _searchRow;							// cursor row when the buffer was started
		Timer _timer;							// clears the buffer after AutoSearchDelay

		//------------------------------------------------------------------------------
		internal GridKbdHandler(C1FlexGridBase view)
		{
			_view = view;
			AutoSearch = AutoSearchEnum.None;
			AutoSearchDelay = 1.0;
			_actionEnter = KeyActionEnum.MoveDown;
			_actionTab = KeyActionEnum.None;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Gets whether an AutoSearch is under way (the cursor cell shows the Search style).
		/// </summary>
		internal bool IsSearching()
		{
			return _search.Length > 0;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Moves the cursor for the navigation keys; returns true when the key was handled.
		/// </summary>
		internal bool OnKeyDown(KeyEventArgs e)
		{
			if (!_view.HasCursor())
				return false;
			MoveCursorEnum move = MoveCursorEnum.None;
			bool extend = e.Shift;
			switch (e.KeyCode)
			{
				case Keys.Up:		move = MoveCursorEnum.CellUp;		break;
				case Keys.Down:		move = MoveCursorEnum.CellDown;		break;
				case Keys.Left:		move = MoveCursorEnum.CellLeft;		break;
				case Keys.Right:	move = MoveCursorEnum.CellRight;	break;
				case Keys.PageUp:	move = MoveCursorEnum.PageUp;		break;
				case Keys.PageDown:	move = MoveCursorEnum.PageDown;		break;
				case Keys.Home:		move = e.Control ? MoveCursorEnum.HomeUp : MoveCursorEnum.HomeLeft;	break;
				case Keys.End:		move = e.Control ? MoveCursorEnum.EndDown : MoveCursorEnum.EndRight;	break;

				// Enter and Tab move as their actions say, backwards with Shift
				case Keys.Enter:
				case Keys.Tab:
					KeyActionEnum action = (e.KeyCode == Keys.Enter) ? _actionEnter : _actionTab;
					if (action == KeyActionEnum.MoveDown)
						move = e.Shift ? MoveCursorEnum.CellUp : MoveCursorEnum.CellDown;
					else if (action == KeyActionEnum.MoveAcross)
						move = e.Shift ? MoveCursorEnum.CellPrev : MoveCursorEnum.CellNext;
					extend = false;
					break;

				case Keys.F2:
					return _view.StartEditing(_view.Row, _view.Col, '\r', false);
			}
			if (move == MoveCursorEnum.None)
				return false;
			ResetSearch();
			_view.MoveSelection(move, extend);
			return true;
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Typed characters search the cursor column (AutoSearch) or start the editor.
		/// </summary>
		internal void OnKeyPress(KeyPressEventArgs e)
		{
			if (!_view.HasCursor())
				return;
			char c = e.KeyChar;
			if (AutoSearch != AutoSearchEnum.None)
			{
				// Backspace drops the last character and goes back to the match before it,
				// Esc clears the buffer
				if ((c == '\b' || c == (char)27) && _search.Length > 0)
				{
					if (c == '\b' && _search.Length > 1)
					{
						_search = _search.Substring(0, _search.Length - 1);
						Search();
						RestartTimer();
					}
					else
						ResetSearch();
					e.Handled = true;
					return;
				}
				if (!char.IsControl(c))
				{
					if (_search.Length == 0)
						_searchRow = _view.Row;
					_search += c;
					if (!Search())
						_search = _search.Substring(0, _search.Length - 1);
					if (_search.Length > 0)
						RestartTimer();
					e.Handled = true;
					return;
				}
			}
			// Enter with an action has moved the cursor in OnKeyDown: its character opens no editor
			if (c == '\r' && _actionEnter != KeyActionEnum.None)
				return;
			e.Handled = _view.StartEditing(_view.Row, _view.Col, c, false);
		}

		//------------------------------------------------------------------------------
		// selects the first row, from the top or from where the search started (wrapping),
		// whose display text in the cursor column starts with the buffer
		bool Search()
		{
			RowCollection rows = _view.Rows;
			int col = _view.Col;
			int count = rows.Count - rows.Fixed;
			int start = (AutoSearch == AutoSearchEnum.FromTop || _searchRow < rows.Fixed) ? rows.Fixed : _searchRow;
			for (int i = 0; i < count; i++)
			{
				int r = start + i;
				if (r >= rows.Count)
					r -= count;
				if (rows[r].Visible && _view.GetDataDisplay(r, col).StartsWith(_search, StringComparison.CurrentCultureIgnoreCase))
				{
					_view.Select(r, col, true);
					_view.Invalidate(r, col);
					return true;
				}
			}
			return false;
		}
		void RestartTimer()
		{
			if (_timer == null)
			{
				_timer = new Timer();
				_timer.Tick += delegate { ResetSearch(); };
			}
			_timer.Stop();
			_timer.Interval = Math.Max(1, (int)(AutoSearchDelay * 1000));
			_timer.Start();
		}
		// clears the buffer and repaints the cursor cell without the Search style
		void ResetSearch()
		{
			if (_timer != null)
				_timer.Stop();
			if (_search.Length == 0)
				return;
			_search = "";
			_view.Invalidate(_view.Row, _view.Col);
		}
	}
}
