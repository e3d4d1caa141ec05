namespace C1.Win.C1FlexGrid.Util.Styles
{
	// an inset border with a raised border around it
	// (pronounced "fill it").
	internal class BorderFillet : BorderCompound
	{
		#region BorderFillet object model and constructors
		// constructors
		public BorderFillet()
		{
			// The raised border is the outer ring and the inset border sits inside it, which gives
			// the fillet look.
			_outer = new BorderRaised();
			_inner = new BorderInset();
		}
		public BorderFillet(int horz, int vert)
		{
			_outer = new BorderRaised(horz, vert);
			_inner = new BorderInset(horz, vert);
		}
		#endregion
	}
}
