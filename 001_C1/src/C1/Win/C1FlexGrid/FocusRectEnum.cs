namespace C1.Win.C1FlexGrid
{
	/// <summary>Indicates when and how to draw focus rectangles around the current cell.</summary>
	public enum FocusRectEnum
	{
		/// <summary>Don't draw a focus rectangle.</summary>
		None = 0,
		/// <summary>Draw a light gray focus rectangle around the current cell.</summary>
		Light = 1,
		/// <summary>Draw a heavy black focus rectangle around the current cell.</summary>
		Heavy = 2,
		/// <summary>Draw a solid black focus rectangle around the current cell.</summary>
		Solid = 3,
		/// <summary>Draw a raised-like focus.</summary>
		Raised = 4,
        /// <summary>Draw a inset-like focus.</summary>
        Inset = 5,
		/// <summary>Never draw a focus rectangle (same as None).</summary>
		Never = None,
	}
}
