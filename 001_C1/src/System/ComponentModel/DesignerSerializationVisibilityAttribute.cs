using System;

namespace System.ComponentModel
{
	/// <summary>
	/// Specifies the type of serialization visibility a property has.
	/// </summary>
	internal class DesignerSerializationVisibilityAttribute : Attribute
	{
		/// <summary>
		/// The visibility value is discarded.
		/// </summary>
		public DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility dummy)
		{
		}
	}
}
