using System;
using System.ComponentModel;
using System.Globalization;

namespace C1.Win.C1FlexGrid.Util
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Conversions between cell values, strings and column types.
	/// </summary>
	internal class Types
	{
		//------------------------------------------------------------------------------
		/// <summary>
		/// Converts a value to a string with its type converter (null gives "").
		/// </summary>
		internal static string ToString(object value)
		{
			if (value == null) return "";
			if (value is string) return (string)value;
			return TypeDescriptor.GetConverter(value).ConvertToString(value);
		}
		/// <summary>
		/// Converts a string to a type with the type's converter; throws when it cannot.
		/// </summary>
		internal static object FromString(string s, Type type)
		{
			if (type == null || type == typeof(string)) return s;
			return TypeDescriptor.GetConverter(type).ConvertFromString(s);
		}
		/// <summary>
		/// Gets whether a string reads as a number in the current culture.
		/// </summary>
		internal static bool IsNumeric(string s)
		{
			double d;
			return s != null && double.TryParse(s, NumberStyles.Any, CultureInfo.CurrentCulture, out d);
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Converts a value to a type. Returns the value unchanged when the type is null, and
		/// null when the value cannot be converted.
		/// </summary>
		internal static object Coerce(object value, Type type)
		{
			if (type == null || value == null || type.IsInstanceOfType(value))
				return value;
			try
			{
				if (type == typeof(string))
					return ToString(value);
				if (type.IsEnum)
					return (value is string) ? Enum.Parse(type, (string)value, true) : Enum.ToObject(type, value);
				if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(type))
					return Convert.ChangeType(value, type, CultureInfo.CurrentCulture);
				TypeConverter tc = TypeDescriptor.GetConverter(type);
				if (tc.CanConvertFrom(value.GetType()))
					return tc.ConvertFrom(null, CultureInfo.CurrentCulture, value);
			}
			catch
			{
			}
			return null;
		}
		/// <summary>
		/// Compares two values: nulls first, then values of one comparable type, then numbers,
		/// then strings.
		/// </summary>
		internal static int Compare(object o1, object o2)
		{
			bool null1 = o1 == null || o1 is DBNull;
			bool null2 = o2 == null || o2 is DBNull;
			if (null1 || null2)
				return (null1 == null2) ? 0 : (null1 ? -1 : 1);
			if (o1.GetType() == o2.GetType() && o1 is IComparable)
				return ((IComparable)o1).CompareTo(o2);
			double d1 = CoerceDouble(o1), d2 = CoerceDouble(o2);
			if (!double.IsNaN(d1) && !double.IsNaN(d2))
				return d1.CompareTo(d2);
			return string.Compare(ToString(o1), ToString(o2));
		}
		/// <summary>
		/// Gets a number or a string that reads as a number as a double; NaN for anything else.
		/// </summary>
		internal static double CoerceDouble(object value)
		{
			if (value is string)
			{
				double d;
				if (double.TryParse((string)value, NumberStyles.Any, CultureInfo.CurrentCulture, out d))
					return d;
				return double.NaN;
			}
			TypeCode tc = Convert.GetTypeCode(value);
			if (tc >= TypeCode.SByte && tc <= TypeCode.Decimal)
				return Convert.ToDouble(value, CultureInfo.CurrentCulture);
			return double.NaN;
		}
	}
}
