namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies when row and column headers are highlighted as the user selects cells in the grid.</summary>
	public enum HighLightEnum
	{
		/// <summary>Row/column highlighting is disabled.</summary>
		Never = 0,
		/// <summary>Row/column headers are always highlighted.</summary>
		Always = 1,
		/// <summary>Row/column headers are highlighted only when the grid has the focus.</summary>
		WithFocus = 2,
	}
}
