namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies what action occurs when the user presses the ENTER key.</summary>
	public enum KeyActionEnum
	{
		/// <summary>The <see cref="C1FlexGrid.Row"/> and <see cref="C1FlexGrid.Col"/> properties are not changed.</summary> 
		None = 0,
		/// <summary>Moves down or up within the column.</summary>
		MoveDown = 1,
		/// <summary>Moves right or left within the row.</summary>
		MoveAcross = 2,
	}
}
