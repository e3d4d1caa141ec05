namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies whether the <b>C1FlexGrid</b> supports auto search.</summary>
	/// <remarks>Auto search works as incremental search, where the control looks for a match based on key presses from the user.</remarks>
	public enum AutoSearchEnum
	{
		/// <summary>Since no auto search occurs with this value, the user can disregard this value.</summary>
		None = 0,
		/// <summary>The search begins at the first row in the grid. It is useful when search through the entire contents of a grid with thousands of rows.</summary>
		FromTop,
		/// <summary>The search begins in the selected row, and it wraps around if necessary.</summary>
		/// <remarks>This value is useful when you wish to incrementally search through the grid contents.
		/// Pressing Backspace erases the last character from the previous incremental search and jumps back to the previous match. Pressing ESC resets the auto search and places the cursor in the first row column.</remarks>
		FromCursor,
	}
}
