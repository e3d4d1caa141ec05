using System;
using System.Windows.Forms;
using C1.Util.Localization;

namespace C1.Win
{
	/// <summary>
	/// Licence check for controls that show support info. The SupportInfo strings are opaque
	/// licence data that nothing here can read, so the check never accepts: the product runs
	/// unlicensed and says so once per process.
	/// </summary>
	internal class CompactProviderInfo
	{
		static bool _shown;

		private CompactProviderInfo()
		{
		}

		/// <summary>
		/// Checks a control's licence. Throws when the object does not implement
		/// IC1CompactSupportInfo or is not a Control; otherwise shows the licence message the
		/// first time it is called.
		/// </summary>
		internal static void Validate(object obj)
		{
			string name = (obj == null) ? C1CompactProductInfo.msg5 : obj.GetType().FullName;
			if (!(obj is IC1CompactSupportInfo))
				throw new ArgumentException(string.Format(C1CompactProductInfo.msg1, name, typeof(IC1CompactSupportInfo).Name));
			if (!(obj is Control))
				throw new ArgumentException(string.Format(C1CompactProductInfo.msg2, name));

			// marked before showing: the box's own message loop repaints the control, which
			// calls this again
			if (_shown)
				return;
			_shown = true;
			string title = C1CompactProductInfo.Title;
			MessageBox.Show(
				string.Format(C1Localizer.GetString(C1CompactProductInfo.msg3), title),
				string.Format(C1CompactProductInfo.msg4, title));
		}
	}
}
