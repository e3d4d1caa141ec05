namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies how the cursor moves in the grid.</summary>
	internal enum MoveCursorEnum
	{
		/// <summary>
		/// Values are kept in order because navigation code compares them as keys.
		/// </summary>
		None = 0,
		CellPrev = 1,
		CellNext = 2,
		CellUp = 3,
		CellDown = 4,
		CellLeft = 5,
		CellRight = 6,
		PageUp = 7,
		PageDown = 8,
		PageLeft = 9,
		PageRight = 10,
		HomeUp = 11,
		EndDown = 12,
		HomeLeft = 13,
		EndRight = 14,
	}
}
