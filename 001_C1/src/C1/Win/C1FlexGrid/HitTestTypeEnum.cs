namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the part of the grid that was clicked using the mouse.</summary>
	public enum HitTestTypeEnum
	{
		/// <summary>The hit was outside of the grid.</summary>
		None = 0,
		/// <summary>The hit was somewhere in the scrollable region of the grid.</summary>
		Cell = 1,
		/// <summary>The hit was in a column header.</summary>
		ColumnHeader = 2,
		/// <summary>The hit was at the edge of a column header.</summary>
		ColumnResize = 3,
		/// <summary>The hit was at the edge of a column in the scrollable area.</summary>
		ColumnFreeze = 4,
		/// <summary>The hit was on a row header.</summary>
		RowHeader = 5,
		/// <summary>The hit was at the edge of a row header.</summary>
		RowResize = 6,
		/// <summary>The hit was at the edge of a row in the scrollable area.</summary>
		RowFreeze = 7,
		/// <summary>The hit was on a check box or a change to neutral symbol.</summary>
		Checkbox = 8,
		/// <summary>The hit was on an edit button in the grid.</summary>
		EditButton = 9,
		/// <summary>The hit was somewhere in the outline bar within the grid.</summary>
		OutlineBar = 10,
		/// <summary>The hit was on a tree node within the grid.</summary>
		OutlineTree = 11,
	}
}
