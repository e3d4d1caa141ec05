using System;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
	/// <summary>Specifies the border of a control.</summary>
	public enum BorderStyleEnum
	{
		/// <summary>No border.</summary>
		None = 0,
		/// <summary>Single-line border.</summary>
		FixedSingle = 1,
		/// <summary>Three-dimensional border.</summary>
		Fixed3D = 2,
		/// <summary>Light three-dimensional border.</summary>
		Light3D = 3,
	}
}
