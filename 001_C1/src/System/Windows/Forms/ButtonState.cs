namespace System.Windows.Forms
{
	//
	// Summary:
	//     Sets the state of a System.Windows.Forms.ButtonBase control the buttons style.
	public enum ButtonState
	{
		/// <summary>
		/// Defined locally with only the two states the grid uses.
		/// </summary>
		Flat = 0,
		Normal = 1,
	}
}
