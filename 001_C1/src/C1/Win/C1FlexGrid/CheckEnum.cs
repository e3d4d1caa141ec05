using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the appearance and behavior of the Boolean check box in a cell.</summary>
	public enum CheckEnum
	{
		/// <summary>Displays as an ordinary data cell without any check box. Also, disables user interaction.</summary>
		None = 0,
		/// <summary>Displays as a check box with a check mark.</summary>
		Checked = 1,
		/// <summary>Displays as a check box without a check mark.</summary>
		Unchecked = 2,
		/// <summary>Enables the 3-state behavior and displays a check mark within the three-dimensional check box.</summary>
		/// <seealso cref="C1FlexGrid.ThreeStateChecking"/>
		TSChecked = 3,
		/// <summary>Displays as an empty three-dimensional check box.</summary>
		/// <seealso cref="C1FlexGrid.ThreeStateChecking"/>
		TSUnchecked = 4,
		/// <summary>Displays as a three-dimensional check box with a solid gray box within it.</summary>
		/// <seealso cref="C1FlexGrid.ThreeStateChecking"/>
		TSGrayed = 5,
	}
}
