using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the output file format for the <see cref="C1FlexGrid.Save(String,FileFormatEnum)"/>, <see cref="C1FlexGrid.SaveGrid(String,FileFormatEnum,bool)"/>, and <see cref="C1FlexGrid.SaveGrid(String,FileFormatEnum,bool,int)"/> methods.</summary>
	public enum FileFormatEnum
	{
		/// <summary>The saved file is in comma-delimited format.</summary>
		TextComma = 0,
		/// <summary>The saved file is in tab-delimited format.</summary>
		TextTab = 1,
		/// <summary>The saved file is in custom-delimited format. Use the <see cref="C1FlexGrid.Clip"/> format parameter to specify the characters to be used for delimiters.</summary>
		/// <remarks>For example, Clip = "This|is|a|test" saves using a pipe (|) delimiter.</remarks>
		TextCustom = 2,
	}
}
