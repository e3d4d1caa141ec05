using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Flags that describe the state of a row or column.</summary>
	[Flags]
	internal enum RowColFlags : short
	{
		/// <summary>The row/col is hidden.</summary>
		Hidden = 0x01,
		/// <summary>The row is selected.</summary>
		Selected = 0x02,
		/// <summary>The column is not draggable.</summary>
		NoDrag = 0x04,
		/// <summary>The column is not sortable.</summary>
		NoSort = 0x08,
		/// <summary>The column is not resizable.</summary>
		NoResize = 0x10,
		/// <summary>The column is not editable.</summary>
		NoEdit = 0x20,
		/// <summary>The column is a merged cell.</summary>
		Merge = 0x040,
		/// <summary>The column has an image.</summary>
		ImageAndText = 0x80,
		/// <summary>The row is a tree node.</summary>
		IsNode = 0x100,
		/// <summary>The row is collapsed.</summary>
		Collapsed = 0x0200,
	}
}
