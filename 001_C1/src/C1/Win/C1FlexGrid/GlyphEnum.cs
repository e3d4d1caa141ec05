namespace C1.Win.C1FlexGrid
{
	/// <summary>Indicates the index of a glyph image in an internal image list.</summary>
	internal enum GlyphEnum
	{	
		/// <summary>Indicates that the glyph is not shown (i.e. an index of -1).</summary>
		None = -1,
		/// <summary>Indicates the up-arrow glyph.</summary>
		Ascending = 0,
		/// <summary>Indicates the down-arrow glyph.</summary>
		Descending = 1,
		/// <summary>Indicates a checked rectangle within which is a check mark glyph.</summary>
		Checked = 2,
		/// <summary>Indicates an empty rectangular glyph.</summary>
		Unchecked = 3,
		/// <summary>Indicates a rectangle filled with a gray color where the three-state check box indicator glyph is displayed.</summary>
		Grayed = 4,
		/// <summary>Indicates a collapsed node.</summary>
		Collapsed = 5,
		/// <summary>Indicates an expanded node.</summary>
		Expanded  = 6,
		/// <summary>Indicates the sort-ascending glyph (same as Ascending).</summary>
		SortUp = Ascending,
		/// <summary>Indicates the sort-descending glyph (same as Descending).</summary>
		SortDown = Descending,
	}
}
