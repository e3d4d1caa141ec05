namespace C1.Win.C1FlexGrid
{
	/// <summary>
	/// Specifies the context for a GridChanged event.
	/// </summary>
	public enum GridChangedTypeEnum
	{
		/// <summary>None.</summary>
		None = 0,
		/// <summary>Indicates that the grid contents has changed.</summary>
		GridChanged  = 1,
		/// <summary>Indicates that the grid layout has changed.</summary>
		LayoutChanged  = 2,
		/// <summary>Indicates that the grid needs to be repainted.</summary>
		RepaintGrid = 3,
		/// <summary>Indicates that one cell needs to be repainted.</summary>
		RepaintCell = 4,
		/// <summary>Indicates that a range of cells needs to be repainted in the grid.</summary>
		RepaintRange = 5,
		/// <summary>Indicates that the grid contains older node that should be collapsed.</summary>
		BeforeCollapse = 6,
		/// <summary>Indicates that the grid contains subtotal nodes after older ways are collapsed.</summary>
		AfterCollapse = 7,
		/// <summary>Indicates that a certain cell should be be displayed.</summary>
		EnsureVisible = 8,
		/// <summary>Indicates a need to change the current selection.</summary>
		Select = 9,
		/// <summary>Indicates that the user moved a row.</summary>
		RowMoved = 10,
		/// <summary>Indicates that a row was added.</summary>
		RowAdded = 11,
		/// <summary>Indicates that a row was removed.</summary>
		RowRemoved = 12,
		/// <summary>Indicates that the current row changed.</summary>
		RowSelected = 13,
		/// <summary>Indicates that the user moved a column.</summary>
		ColMoved = 14,
		/// <summary>Indicates that a column was added.</summary>
		ColAdded = 15,
		/// <summary>Indicates that a  column was removed.</summary>
		ColRemoved = 16,
		/// <summary>Indicates that the current column changed.</summary>
		ColSelected = 17,
		/// <summary>Indicates that the current selection is about to change.</summary>
		BeforeSelChange = 18,
		/// <summary>Indicates that the current selection has changed.</summary>
		AfterSelChange = 19,
	}
}
