/*
 * Pen counterpart of SystemBrushes: each listed system colour maps to one default-width Pen,
 * created on first use and cached in a static table.
 */
using System;
using System.Collections;

namespace System.Drawing
{
	/// <summary>
	/// Specifies pens that are the user's screen element colors.
	/// </summary>
	internal class SystemPens
	{
		private static Hashtable _pens = new Hashtable();
		private static Pen GetPen(Color color)
		{
			// Checking before Add keeps one pen per colour, and repeat requests reuse it.
			if (!_pens.Contains(color))
				_pens.Add(color, new Pen(color));
			return (Pen)(_pens[color]);
		}

		internal static Pen Control
		{
			get { return GetPen(SystemColors.Control); }
		}

		internal static Pen ControlLightLight
		{
			get { return GetPen(SystemColors.ControlLightLight); }
		}

		internal static Pen ControlDark
		{
			get { return GetPen(SystemColors.ControlDark); }
		}

		internal static Pen ControlDarkDark
		{
			get { return GetPen(SystemColors.ControlDarkDark); }
		}

		internal static Pen WindowFrame
		{
			get { return GetPen(SystemColors.WindowFrame); }
		}
	}
}
