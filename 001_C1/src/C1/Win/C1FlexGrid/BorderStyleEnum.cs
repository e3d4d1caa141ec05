using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the edge border for the <b>C1FlexGrid</b> and individual cells.</summary>
	public enum BorderStyleEnum 
	{
		/// <summary>Indicates no border.</summary>
		None = 0,
		/// <summary>Indicates a flat border.</summary>
		Flat = 1,
		/// <summary>Indicates a double border.</summary>
		Double = 2,
		/// <summary>Indicates a raised border.</summary>
		Raised = 3,
		/// <summary>Indicates an inset border.</summary>
		Inset = 4,
		/// <summary>Indicates a groove border. </summary>
		Groove = 5,
		/// <summary>Indicates a fillet border. </summary>
		Fillet = 6,
		/// <summary>Indicates a dotted border. </summary>
		Dotted = 7,
	}
}
