using System;

namespace C1.Util.Localization
{
	/// <summary>
	/// A general purpose attribute to assign a description to anything.  Usually
	/// this provides more detailed information than would be fit for a short category
	/// name.  This description is displayed if info tips or HelpText are shown.
	/// </summary>
	[AttributeUsage(AttributeTargets.All)]
	internal class C1DescriptionAttribute : System.ComponentModel.DescriptionAttribute
	{
		/// <summary>
		/// Both arguments are discarded; the attribute records nothing beyond its presence on the
		/// member.
		/// </summary>
		public C1DescriptionAttribute(string dummy1, string dummy2)
		{
		}
	}
}
