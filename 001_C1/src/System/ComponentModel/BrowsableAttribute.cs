using System;

namespace System.ComponentModel
{
	/// <summary>
	/// Specifies whether a property, event, or method of a component should be displayed
	/// in the Properties window, or whether it be browsed at all.
	/// </summary>
	internal class BrowsableAttribute : Attribute
	{
		/// <summary>
		/// Holds the constructor flag, which is the only value the Browsable property returns.
		/// </summary>
		private bool _value;

		public BrowsableAttribute(bool b)
		{
			_value = b;
		}

		/// <summary>
		/// Gets a value indicating whether an object is browsable.  If true, the
		/// object may be browsed, otherwise, it may not.
		/// </summary>
		/// <value>
		/// True if the object is browsable, otherwise false.
		/// </value>
		public bool Browsable 
		{
			get { return _value; }
		}
	}
}
