using System;

namespace System.ComponentModel
{
	/// <summary>
	/// Specifies the type of converter to use for the given item.
	/// </summary>
	internal class TypeConverterAttribute : Attribute
	{
		/// <summary>
		/// The converter name is discarded.
		/// </summary>
		internal TypeConverterAttribute(string dummy)
		{
		}

		/// <summary>
		/// The converter type is discarded.
		/// </summary>
		internal TypeConverterAttribute(Type dummy)
		{
		}
	}
}
