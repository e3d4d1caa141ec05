namespace C1.Win.C1FlexGrid
{
	/// <summary>Indicates edges of a range on which to apply a border.</summary>
	public enum BorderDirEnum 
	{
		/// <summary>Horizontal and vertical edges of the range are affected.</summary>
		Both = 0,
		/// <summary>Only horizontal edges (top and bottom) are affected.</summary>
		Horizontal = 1,
		/// <summary>Only vertical (left and right) edges are affected.</summary>
		Vertical = 2,
	}
}
