using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Flags that indicate which style elements to render.</summary>
	[Flags]
	public enum StyleElementFlags
	{
		/// <summary>No element.</summary>
		None			= 0x00000000,

		/// <summary>The font property.</summary>
		Font			= 0x00000001,
		/// <summary>The background color property.</summary>
		BackColor		= 0x00000002,
		/// <summary>The foreground color property.</summary>
		ForeColor		= 0x00000004,
		/// <summary>The margins property.</summary>
		Margins			= 0x00000008,
		/// <summary>The border property.</summary>
		Border			= 0x00000010,
		/// <summary>The text align property.</summary>
		TextAlign		= 0x00000020,
		/// <summary>The text effect property.</summary>
		TextEffect		= 0x00000040,
		/// <summary>The image align property.</summary>
		ImageAlign		= 0x00000080,
		/// <summary>The image space property.</summary>
		ImageSpacing	= 0x00000100,
		/// <summary>The trimming property.</summary>
		Trimming        = 0x00000200,
		/// <summary>The word wrap property.</summary>
		WordWrap        = 0x00000400,
		/// <summary>All elements.</summary>
		All				= 0xFFFF,
	} 
}
