namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies basic sorting behavior when the user clicks on a column header.</summary>
	public enum AllowSortingEnum
	{
		/// <summary>The user cannot sort by clicking on column headers.</summary>
		None = 0,
		/// <summary>The user can sort the grid by clicking on column headers. Clicking again will sort in the opposite direction.</summary>
		SingleColumn = 1,
		/// <summary>Clicking on column headers sorts columns individually. Clicking on other column headers while pressing SHIFT does a secondary sort.</summary>
		MultiColumn = 2,
	}
}
