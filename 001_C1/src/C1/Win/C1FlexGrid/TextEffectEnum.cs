namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the visual effect for the text within a cell.</summary>
	public enum TextEffectEnum
	{
		/// <summary>The text is displayed with normal background, independent of the <see cref="CellStyle.BackColor"/> property setting.</summary>
		Flat = 0,
		/// <summary>The text is drawn raised (like cell border) and the color depends on the <see cref="C1FlexGrid.BackColor"/> and the <see cref="CellStyle.BackColor"/> property settings.</summary>
		Raised = 1,
		/// <summary>The text is drawn inset (like cell background) and the color depends on the <see cref="C1FlexGrid.BackColor"/> and the <see cref="CellStyle.BackColor"/> property settings.</summary>
		Inset = 2,
	}
}
