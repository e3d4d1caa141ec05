namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies whether the user can resize rows and/or columns at run time by dragging with the mouse.</summary>
	public enum AllowResizingEnum
	{
		/// <summary>The user cannot resize rows or columns.</summary>
		None = 0,
		/// <summary>The user can resize columns by dragging the border in the header.</summary>
		Columns = 1,
		/// <summary>The user can resize rows by dragging the border in the header.</summary>
		Rows = 2,
		/// <summary>The user can resize columns and rows by dragging the border in the header. The user can expand or shrink columns and rows individually.</summary>
		Both = 3,
		/// <summary>The user can resize rows in the same proportion by dragging the border in the header. The basic height of the row is increased or decreased based on the distance moved by the user.</summary>
		RowsUniform = 4,
		/// <summary>The user can resize columns and rows in the same proportion by dragging the border in the header. The basic height and the width of the column or row are based on the distance moved by the user.</summary>		
		BothUniform = 5,
	}
}
