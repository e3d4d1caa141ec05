namespace System.ComponentModel
{
	/// <summary>
	/// Represents an attribute that determines whether a property should refresh itself and
	/// other properties if it is changed.
	/// </summary>
	internal class RefreshPropertiesAttribute : Attribute
	{
		/// <summary>
		/// The refresh mode is discarded.
		/// </summary>
		internal RefreshPropertiesAttribute(RefreshProperties dummy)
		{
		}
	}
}
