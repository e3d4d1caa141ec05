using System;

namespace System.ComponentModel
{
	/// <summary>
	/// Specifies what type to use as an editor for a property and also the base
	/// type for the editor.
	/// </summary>
	internal class EditorAttribute : Attribute 
	{
		/// <summary>
		/// Both types are discarded.
		/// </summary>
		internal EditorAttribute(Type dummy1, Type dummy2)
		{
		}
	}
}
