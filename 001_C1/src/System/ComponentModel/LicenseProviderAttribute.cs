using System;

namespace System.ComponentModel
{
	/// <summary>
	/// Specifies the license provider for a component.
	/// </summary>
	internal class LicenseProviderAttribute : Attribute
	{
		/// <summary>
		/// The provider type is discarded.
		/// </summary>
		internal LicenseProviderAttribute(Type dummy)
		{
		}
	}
}
