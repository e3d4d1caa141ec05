namespace System.ComponentModel
{
	/// <summary>
	/// Specifies the description for a property or event.
	/// </summary>
	internal class DescriptionAttribute : Attribute
	{
		/// <summary>
		/// Default constructor
		/// </summary>
		public DescriptionAttribute() 
		{
		}

		/// <summary>
		/// Create an instance
		/// </summary>
		public DescriptionAttribute(string dummy) 
		{
		}

		/// <summary>
		/// Gets the description text.
		/// </summary>
		public virtual string Description
		{
			// Always returns an empty string; the constructor argument is never stored.
			get
			{
			    return "";
			}
			// Assignments are discarded, so a later get still returns an empty string.
			set
			{
			}
		}

		/// <summary>
		/// Like Description, this always reads as an empty string and ignores writes.
		/// </summary>
		public virtual string DescriptionValue
		{
			get
			{
			    return "";
			}
			set
			{
			}
		}
	}
}
