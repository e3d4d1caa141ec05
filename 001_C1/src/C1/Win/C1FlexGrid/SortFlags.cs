using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Flags passed into the <see cref="RowCollection.Sort(SortFlags,int)"/> method, which sorts the current rows.</summary>
	[Flags]
	public enum SortFlags 
	{
		/// <summary>Do not sort the rows.</summary>
		None = 0,
		/// <summary>Sort the rows in ascending order.</summary>
		Ascending = 0x01,
		/// <summary>Sort the rows in descending order.</summary>
		Descending = 0x02,
		/// <summary>Sort only what is displayed in the grid (may be different from the original data).</summary>
		AsDisplayed = 0x04,
		/// <summary>Ignore case when sorting strings.</summary>
		IgnoreCase = 0x08,
		/// <summary>Use the <see cref="C1FlexGrid.Cols"/> collection's <see cref="Column.Sort"/> property when sorting, if present.</summary>
		UseColSort = 0x010,
	}
}
