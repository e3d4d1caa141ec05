namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies whether the user can drag the edges of the fixed areas to freeze or unfreeze scrollable areas.</summary>
	public enum AllowFreezingEnum
	{
		/// <summary>The user cannot drag the fixed areas to freeze or scroll rows or columns.</summary>
		None = 0,
		/// <summary>The user can freeze or unfreeze columns.</summary>
		Columns = 1,
		/// <summary>The user can freeze or unfreeze rows.</summary>
		Rows = 2,
		/// <summary>The user can freeze both rows and columns.</summary>
		Both = 3,
	}
}
