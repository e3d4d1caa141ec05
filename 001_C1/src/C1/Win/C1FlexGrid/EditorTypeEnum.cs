using System;

namespace C1.Win.C1FlexGrid
{
#pragma warning disable 612, 618 
	/// <summary>Specifies what types of editors can be used to edit cells in the grid.</summary>
	internal enum EditorTypeEnum
	{
		/// <summary>Editing is not allowed.</summary>
		None = 0,
		/// <summary>Standard edit box embedded within the cell.</summary>
		TextBox = 1,
		/// <summary>Standard combo box embedded within the cell. </summary>
		DropDown = 2,
		/// <summary>Non-standard drop-down list box.</summary>
		PopUp = 3,
		/// <summary>Non-standard drop-down list box with an edit box.</summary>
		PopEdit = 4,
		/// <summary>Boolean check box in the cell.</summary>
		Checkbox = 5,
		/// <summary>Edit box with two buttons or like combo Editor.</summary>
		ToggleText = 6,
	}
}
