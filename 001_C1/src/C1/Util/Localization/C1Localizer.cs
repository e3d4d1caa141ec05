using System.Collections;
using System.Resources;

namespace C1.Util.Localization
{
	/// <summary>
	/// A class to encapsulate localization of string resources for C1 components.
	/// </summary>
	internal class C1Localizer
	{
		/// <summary>
		/// Gets the localized resource string for the specified string.  If no localized string
		/// exists for the specified resource string the value of <EM>s</EM> is returned.
		/// </summary>
		/// <param name="s">The string to retrieve a localized string value for.</param>
		/// <returns>A localized string or <EM>s</EM> if no localized string has been defined.</returns>
		internal static string GetString(string s)
		{
			string	str;

			// The Hashtable indexer returns null for a missing key, which the next check treats as
			// having no translation.
			str = (string)_htGetStr[s];

			if (str != null)
				return str;

			// With no entry, the caller's text comes back unchanged, so untranslated messages
			// still show in English.
			return s;
		}
		static C1Localizer() 
		{
			// The key must match the licence message text exactly, including punctuation, or the
			// lookup falls back to English.
			_htGetStr = new Hashtable();
			
			// Language : Japanese
			_htGetStr.Add("{0} does not have a valid license. Please recompile the program with a licensed version of this product.", "{0} は有効なライセンスを持っていません。製品の正規ライセンス版にてプログラムをリコンパイルしてください。");
		}

		private static Hashtable _htGetStr;
	}
}
