namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies whether the user can drag rows or columns.</summary>
	public enum AllowDraggingEnum
	{
		/// <summary>The user cannot drag rows or columns.</summary>
		None = 0,
		/// <summary>The user can drag columns to another position within the grid.</summary>
		Columns = 1,
		/// <summary>The user can drag rows to another position within the grid.</summary>
		Rows = 2,
		/// <summary>The user can drag both rows and columns.</summary>
		Both = 3,
	}
}
