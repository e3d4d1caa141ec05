using System;

namespace C1.Win.C1FlexGrid.Util.Styles
{
	// event to be fired by the Style object
	internal class StyleEventArgs : EventArgs
	{
		// master grid's Style object
		public readonly Style style;
		
		// constructor
		public StyleEventArgs(Style s)
		{
			// Carries the Style object to handlers of the style's event.
			style = s;
		}
	}
}
