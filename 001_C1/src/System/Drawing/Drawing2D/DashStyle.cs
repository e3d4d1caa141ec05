namespace System.Drawing.Drawing2D
{
	// Summary:
	//     Specifies the style of dashed lines drawn with a System.Drawing.Pen object.
	public enum DashStyle
	{
		/// <summary>
		/// Defined locally because this platform's library lacks the type.
		/// </summary>
		Custom = 0,
		Dash = 1,
		DashDot = 2,
		DashDotDot = 3,
		Dot = 4,
		Solid = 5,
	}
}
