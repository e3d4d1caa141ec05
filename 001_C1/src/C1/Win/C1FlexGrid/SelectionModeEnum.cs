namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies how selections behave in the grid.</summary>
	public enum SelectionModeEnum
	{
		/// <summary>The grid set the Edit mode to <see cref="SelectionModeEnum.Cell"/> if the <see cref="C1FlexGrid.AllowEditing"/> property is set to true, otherwise it set to <see cref="SelectionModeEnum.CellRange"/>.</summary>
		Default = 0,
		/// <summary>The user can select one cell at a time.</summary>
		Cell = 1,
		/// <summary>Used like Excel. The user can select a range of cells.</summary>
		CellRange = 2,
		/// <summary>The user can select a single row (can't use Shift and Ctrl).</summary>
		Row = 3,
		/// <summary>The user can select more than one row (can't use Shift and Ctrl).</summary>
		RowRange = 4,
		/// <summary>The user can select a single column (can't use Shift and Ctrl).</summary>
		Column = 5,
		/// <summary>The user can select more than one column (can't use Shift and Ctrl).</summary>
		ColumnRange = 6,
		/// <summary>Used like a list box. The user can select multiple non-adjacent by dragging with the mouse or pressing Shift-arrow keys.</summary>
		ListBox = 7,
	}
}
