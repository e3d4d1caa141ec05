namespace C1.Win.C1FlexGrid
{
	/// <summary>Built-in styles that can be applied to any cell in the grid.</summary>
	public enum CellStyleEnum
	{
		/// <summary>Represents a scrollable cell that bears no particular designation, such as alternate, selected, or focus. This is the default style.</summary>
		Normal = 0,
		/// <summary>Represents a scrollable cell that is displayed with alternate color and appearance characteristics.</summary>
		Alternate = 1,
		/// <summary>Represents a non-scrollable cell in the fixed area at the top or left side of the grid.</summary>
		Fixed = 2,
		/// <summary>Represents a cell that is currently selected.</summary>
		Highlight = 3,
		/// <summary>Represents the cell that has the focus in the grid.</summary>
		Focus = 4,
		/// <summary>Represents the cell that was last found using incremental search.</summary>
		Search = 5,
		/// <summary>Represents a fixed cell that is displayed as a "sticky" cell within the scrollable rectangle.</summary>
		Frozen = 6,
		/// <summary>Represents an empty cell that is outside of the grid's cell range.</summary>
		/// <remarks>This style applies only to the blank area below the last row and to the right of the last column in the grid.
		/// Its styles apply all areas outside of the <see cref="C1FlexGrid.Cols"/> and <see cref="C1FlexGrid.Rows"/> cell range.</remarks>
		EmptyArea = 7,
		/// <summary>Represents the grand total cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method when <paramref name="at"/> = -1.</summary>
		GrandTotal = 8,
		/// <summary>Represents the first level subtotal cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method.</summary>
		Subtotal0 = 9,
		/// <summary>Represents the second level subtotal cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method.</summary>
		Subtotal1 = 10,
		/// <summary>Represents the third level subtotal cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method.</summary>
		Subtotal2 = 11,
		/// <summary>Represents the forth level subtotal cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method.</summary>
		Subtotal3 = 12,
		/// <summary>Represents the fifth level subtotal cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method.</summary>
		Subtotal4 = 13,
		/// <summary>Represents the sixth level subtotal cell created by the <see cref="C1FlexGrid.Subtotal(AggregateEnum,int,int,int,string)"/> method.</summary>
		Subtotal5 = 14,
		/// <summary>Represents the index of the first item of the list.</summary>
		FirstCustomStyle = 15,
	}
}
