namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the relationship of text lines to the client area of the cell.</summary>
	public enum TextAlignEnum
	{
		/// <summary>Displays text left-aligned with the cell's top border.</summary>
		LeftTop = 0,
		/// <summary>Displays text left-aligned and centered between the cell's top and bottom borders.</summary>
		LeftCenter = 1,
		/// <summary>Displays text left-aligned with the cell's bottom border.</summary>
		LeftBottom = 2,
		/// <summary>Displays text centered and aligned with the cell's top border.</summary>
		CenterTop = 3,
		/// <summary>Displays text in the center of the cell.</summary>
		CenterCenter = 4,
		/// <summary>Displays text centered and aligned with the cell's bottom border.</summary>
		CenterBottom = 5,
		/// <summary>Displays text right-aligned with the cell's top border.</summary>
		RightTop = 6,
		/// <summary>Displays text right-aligned and centered between the cell's top and bottom borders.</summary>
		RightCenter = 7,
		/// <summary>Displays text right-aligned with the cell's bottom border.</summary>
		RightBottom = 8,
		/// <summary>Uses the default alignment.</summary>
		GeneralTop = 9,
		/// <summary>Uses the default alignment vertically centered.</summary>
		GeneralCenter = 10,
		/// <summary>Uses the default alignment positioned on the cell's bottom border.</summary>
		GeneralBottom = 11,
	}
}
