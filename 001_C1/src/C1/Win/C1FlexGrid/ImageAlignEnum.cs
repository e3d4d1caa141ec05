namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the positioning of the image inside of the cell, and which is relative to the cell's text.</summary>
	public enum ImageAlignEnum
	{
		/// <summary>Displays an image OnLeftTop.</summary>
		LeftTop = 0,
		/// <summary>Displays an image center left.</summary>
		LeftCenter = 1,
		/// <summary>Displays an image on the left bottom.</summary>
		LeftBottom = 2,
		/// <summary>Displays an image OnCenterTop.</summary>
		CenterTop = 3,
		/// <summary>Displays an image in the center of the cell.</summary>
		CenterCenter = 4,
		/// <summary>Displays an image on the bottom center.</summary>
		CenterBottom = 5,
		/// <summary>Displays an image on the right top.</summary>
		RightTop = 6,
		/// <summary>Displays an image on the right center.</summary>
		RightCenter = 7,
		/// <summary>Displays an image on the right bottom.</summary>
		RightBottom = 8,
		/// <summary>Displays an image as the ImageScale property indicates.</summary>
		Scale = 9,
		/// <summary>Displays an image as the ImageStretch property indicates.</summary>
		Stretch = 10,
		/// <summary>Displays an image as the ImageTile property indicates.</summary>
		Tile = 11,
		/// <summary>
		/// Matches Hide in the internal image alignment enum, which has the same numbers.
		/// </summary>
		Hide = 12,
	}
}
