namespace System.Drawing
{
	/// <summary>
	/// Summary description for StringTrimming.
	/// </summary>
	public enum StringTrimming
	{
		//
		// Summary:
		//     Specifies no trimming.
		None = 4,
		
		//
		// Summary:
		//     Specifies that the text is trimmed to the nearest character.
		Character = 0,
		
		//
		// Summary:
		//     Specifies that the text is trimmed to the nearest character, and an ellipsis
		//     is inserted at the end of a trimmed line.
		EllipsisCharacter = 1,
		
		//
		// Summary:
		//     Specifies that the center is removed from the trimmed line and replaced by an
		//     ellipsis. The algorithm keeps as much of the last portion of the line as possible.
		EllipsisPath = 2,
		
		//
		// Summary:
		//     Specifies that text is trimmed to the nearest word, and an ellipsis is inserted
		//     at the end of a trimmed line.
		EllipsisWord = 3,
		
		//
		// Summary:
		//     Specifies that the text is trimmed to the nearest word.
		Word = 5,
	}
}
