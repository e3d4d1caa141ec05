namespace System.Windows.Forms
{
	/// <summary>
	/// Summary description for Border3DStyle.
	/// </summary>
	internal enum Border3DStyle
	{
		// Summary:
		// Specifies the assignment of shading colors determines that the edge appears
		// to bulge.
		Bump = 0,
		//
		// Summary:
		// Specifies the assignment of shading colors determines that the edge appears
		// to be etched in some way.
		Etched = 1,
		//
		// Summary:
		// Specifies a border without three-dimensional effects.
		Flat = 2,
		//
		// Summary:
		// Specifies the assignment of shading colors determines that the edge is raised.
		Raised = 3,
		//
		// Summary:
		// Specifies a raised inset border.
		RaisedInner = 4,
		//
		// Summary:
		// Specifies a raised outset border.
		RaisedOuter = 5,
		//
		// Summary:
		// Specifies a sunken border.
		Sunken = 6,
		//
		// Summary:
		// Specifies a sunken inset border.
		SunkenInner = 7,
		//
		// Summary:
		// Specifies a sunken outset border.
		SunkenOuter = 8,
	}
}
