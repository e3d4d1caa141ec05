namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the type of merging that occurs in the grid.</summary>
	public enum AllowMergingEnum
	{
		/// <summary>Cell merging is not allowed.</summary>
		None = 0,
		/// <summary>Allows unionable cell ranges to merge into larger units.</summary>
		Free = 1,
		/// <summary>Limits cell merging to cell ranges that have identical boundaries in the same column.</summary>
		RestrictRows = 2,
		/// <summary>Limits cell merging to cell ranges that have identical boundaries in the same row.</summary>
		RestrictCols = 3,
		/// <summary>Limits cell merging to cell ranges that define complete rectangles with identical edges.</summary>
		RestrictAll = 4,
		/// <summary>Limits cell merging to the fixed cells.</summary>
		FixedOnly = 5,
		/// <summary>Allows the text of a cell to expand over any empty cells.</summary>
		Spill = 6,
        /// <summary>Merge cells using outlining nodes.</summary>
        Nodes = 7,
    }
}
