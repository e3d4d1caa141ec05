/*
 * Internal enums for style rendering: horizontal, vertical and image alignment, render-part flags
 * and text effect, plus the style event delegate. RenderFlags carries the same values as
 * DrawCellFlags, with None added.
 */
using System;

namespace C1.Win.C1FlexGrid.Util.Styles
{
	internal enum AlignHorzEnum
	{
		General = 0,
		Near = 1,
		Center = 2,
		Far = 3,
		Justify = 4,
	}

	internal enum AlignImageEnum
	{
		LeftTop = 0,
		LeftCenter = 1,
		LeftBottom = 2,
		CenterTop = 3,
		CenterCenter = 4,
		CenterBottom = 5,
		RightTop = 6,
		RightCenter = 7,
		RightBottom = 8,
		Scale = 9,
		Stretch = 10,
		Tile = 11,
		Hide = 12,
	}

	internal enum AlignVertEnum
	{
		Top = 0,
		Center = 1,
		Bottom = 2,
	}

	[Flags]
	internal enum RenderFlags
	{
		None = 0,
		Background = 1,
		Border = 2,
		Content = 4,
		All = 255,
	}

	internal delegate void StyleEventHandler(object sender, StyleEventArgs e);

	internal enum TextEffectEnum
	{
		Flat = 0,
		Raised = 1,
		Inset = 2,
	}
}
