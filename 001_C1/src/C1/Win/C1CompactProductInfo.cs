/*
 * Holds message templates whose {0} and {1} placeholders take a type or product name, plus three
 * static product fields that start empty. The private constructor leaves only the static members
 * usable.
 */
namespace C1.Win
{
	/// <summary>
	/// Summary description for C1CompactProductInfo.
	/// </summary>
	internal class C1CompactProductInfo
	{
		internal const string msg1 = "The {0} class does not implement {1} interface.";
		internal const string msg2 = "{0} is not a descendant of the System.Windows.Forms.Control class.";
		internal const string msg3 = "{0} does not have a valid license. Please recompile the program with a licensed version of this product.";
		internal const string msg4 = "About {0}";
		internal const string msg5 = "instance";

		internal static string	Code = "";
		internal static string	Title = "";
		internal static string	Name = "";

		private C1CompactProductInfo()
		{
		}
	}
}
