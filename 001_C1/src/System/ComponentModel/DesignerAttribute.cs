using System;

namespace System.ComponentModel
{
	/// <summary>
	/// Specifies the designer to use with a component.
	/// </summary>
	internal class DesignerAttribute : Attribute
	{
		/// <summary>
		/// The designer type is discarded.
		/// </summary>
		internal DesignerAttribute(Type dummy)
		{
		}
	}
}
