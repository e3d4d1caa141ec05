namespace System.Drawing
{
	/// <summary>
	/// Summary description for StringAlignment.
	/// </summary>
	internal enum StringAlignment
	{
		//
		// Summary:
		//     Specifies the text is aligned near (to the left or top).
		Near = 0,
		
		//
		// Summary:
		//     Specifies the text is aligned in the center.
		Center = 1,
		
		//
		// Summary:
		//     Specifies that text is aligned far (to the right or bottom).
		Far = 2,
	}
}
