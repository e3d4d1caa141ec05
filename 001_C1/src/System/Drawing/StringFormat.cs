namespace System.Drawing
{
	internal class StringFormat : ICloneable
	{
		internal StringFormatFlags FormatFlags;
		internal StringAlignment Alignment;
		internal StringAlignment LineAlignment;
		internal StringTrimming Trimming;
		/// <summary>
		/// Shared and mutable, so a change to its fields affects every caller using it.
		/// </summary>
		internal static StringFormat GenericTypographic = new StringFormat();

		//
		// Limitations: no support of tab stops
		//
		internal void SetTabStops(float first, float[] tabs)
		{
		}

		public object Clone()
		{
			// The copy carries over the alignment, line alignment, trimming and flags of
			// this instance.
			return MemberwiseClone();
		}
	}
}
