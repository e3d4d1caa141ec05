namespace System.ComponentModel
{
	/// <summary>
	/// Specifies the category in which the property or event will be
	/// displayed in an ordered CFPropertyGrid control.
	/// </summary>
	internal class CategoryAttribute : Attribute
	{
		/// <summary>
		/// Default constructor.
		/// </summary>
		public CategoryAttribute()
		{
		}

		/// <summary>
		/// Create a CategoryAttribute for the given category.
		/// </summary>
		public CategoryAttribute(string dummy)
		{
		}

		/// <summary>
		/// Always returns an empty string, whatever key is passed; the argument is ignored.
		/// </summary>
		protected virtual string GetLocalizedString(string dummy)
		{
		  return "";
		}
	}
}
