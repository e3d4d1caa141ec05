namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies when cell-specific edit and drop-down buttons within cells appear.</summary>
	public enum ShowButtonsEnum
	{
		/// <summary>Drop-down and flexible edit buttons are shown only during in-place editing.</summary>
		WhenEditing = 0,
		/// <summary>Drop-down and flexible edit buttons are shown during in-place editing and when the cell has the focus.</summary>
		WithFocus = 1,
		/// <summary>Drop-down and flexible edit buttons are always shown.</summary>
		Always = 2,
	}
}
