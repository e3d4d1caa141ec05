/*
 * Supplies brushes for a few system colours. It creates one SolidBrush per colour on first request
 * and caches it in a static table keyed by the colour.
 */
using System;
using System.Collections;

namespace System.Drawing
{
	/// <summary>
	/// Specifies brushes that are the user's Windows display element colors.
	/// </summary>
	internal class SystemBrushes
	{
		private static Hashtable _brushes = new Hashtable();
		private static Brush GetBrush(Color color)
		{
			// Later requests for an equal colour return the same cached brush, so all callers
			// share it and the table keeps every brush it creates.
			if (!_brushes.Contains(color))
				_brushes.Add(color, new SolidBrush(color));
			return (Brush)(_brushes[color]);
		}

		internal static Brush Control
		{
			get { return GetBrush(SystemColors.Control); }
		}

		internal static Brush ControlLightLight
		{
			get { return GetBrush(SystemColors.ControlLightLight); }
		}

		internal static Brush ControlDark
		{
			get { return GetBrush(SystemColors.ControlDark); }
		}

		internal static Brush ControlDarkDark
		{
			get { return GetBrush(SystemColors.ControlDarkDark); }
		}

		internal static Brush Window
		{
			get { return GetBrush(SystemColors.Window); }
		}

		internal static Brush WindowText
		{
			get { return GetBrush(SystemColors.WindowText); }
		}
	}
}
