namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the position of the subtotal with regard to the data.</summary>
	public enum SubtotalPositionEnum
	{
		/// <summary>The subtotal is displayed above the outlined data.</summary>
		AboveData = 0,
		/// <summary>The subtotal is displayed below the outlined data.</summary>
		BelowData = 1,
	}
}
