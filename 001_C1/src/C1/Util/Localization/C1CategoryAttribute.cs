/*
 * A category attribute whose constructor ignores its argument and calls the parameterless base
 * constructor.
 */
using System;

namespace C1.Util.Localization
{
	/// <summary>
	/// C1 Category attribute.
	/// </summary>
	[AttributeUsage(AttributeTargets.All)]
	internal class C1CategoryAttribute : System.ComponentModel.CategoryAttribute
	{
		public C1CategoryAttribute(string dummy1)
		{
		}
	}
}
