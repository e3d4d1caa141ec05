namespace System.ComponentModel
{
	/// <summary>
	/// Specifies whether a property can be merged when the selection contains mixed values.
	/// </summary>
	internal class MergablePropertyAttribute : Attribute
	{
		/// <summary>
		/// The flag is discarded.
		/// </summary>
		public MergablePropertyAttribute(bool dummy)
		{
		}
	}
}
