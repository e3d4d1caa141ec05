/*
 * Internal enum, marked as flags, that names string-format options within the System.Drawing
 * namespace for this assembly's text code.
 */
namespace System.Drawing
{
	/// <summary>
	/// Summary description for StringFormatFlags.
	/// </summary>
	[Flags]
	internal enum StringFormatFlags
	{
		DirectionRightToLeft = 0,
		
		DirectionVertical = 1,
		
		DisplayFormatControl = 2,
		
		FitBlackBox = 3,
		
		LineLimit = 4,
		
		MeasureTrailingSpaces = 5,
		
		NoClip = 6,
		
		NoFontFallback = 7,
		
		NoWrap = 8,
	}
}
