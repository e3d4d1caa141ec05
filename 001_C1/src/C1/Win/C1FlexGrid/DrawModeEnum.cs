namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies how the grid's cells are drawn. </summary>
	public enum DrawModeEnum
	{
		/// <summary>The grid is drawn by Windows with the grid's image objects.</summary>
		Normal = 0,
		/// <summary>The grid is drawn through user code behind the grid in the window in response to the OwnerDraw event. Windows does not draw cell contents.</summary>
		OwnerDraw = 1,
	}
}
