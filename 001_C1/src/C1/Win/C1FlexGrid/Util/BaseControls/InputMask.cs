/*
 * Compiles a mask pattern into one code per displayed position and keeps a hosting WinForms
 * control's text in that shape. The Mask setter turns pattern characters into codes 1–8 for
 * editable slots and into literal text for everything else, including culture separators. The host
 * forwards key presses and text changes to this class. OnKeyPress refuses keys that don't fit the
 * slot under the caret. OnTextChanged strips literals with GetContent, re-lays the rest with
 * ApplyMask, writes the result back and moves the caret, while _updating guards against re-entry.
 * Caret handling works only when the control is a TextBox.
 */
using System;
using System.Security.Permissions;
using System.Runtime.InteropServices;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
	/// <summary>
	/// Provides the underlying text based input mask editing functionality.
	/// </summary>
    internal class InputMask
    {
        #region public members

        /* input masking elements
            Character Description
            0 Digit, required.
            9 Digit or space, optional.
            # Digit, space or sign, optional.
            L Letter, required.
            ? Letter or space, optional.
            A Letter or digit, required.
            a Letter, digit or space, optional.
            & Any character.
            C Same as &.
            . Decimal separator.
            , Thousands separator.
            / Date separator.
            : Time separator.
            > Convert all input into uppercase
            < Convert all input into lowercase
            \ Next character is taken literally
                \A Is A
            ; Next character is the placeholder
         */

        const string _specialChars = "09#L?Aa&";

        /// <summary>
        /// The Mask setter stores index-in-_specialChars plus one, so only codes 1 to 8 come from
        /// pattern characters. The methods below treat a compiled character at or below SC_ANY as
        /// an editable slot and anything above it as a literal.
        /// </summary>
        const char SC_DGT    =   (char) 1;
        const char SC_DGTSPC =   (char) 2;
        const char SC_DGTSPCSGN= (char)3;
        const char SC_LTR    =   (char) 4;
        const char SC_LTRSPC =   (char) 5;
        const char SC_LTRDGT  =  (char) 6;
        const char SC_LTRDGTSPC= (char)7;
        const char SC_ANY     =  (char) 8;
        const char SC_CHARDEC =  (char) 9;
        const char SC_CHARTHOU=  (char) 10;
        const char SC_CHARTM  =  (char) 11;
        const char SC_CHARDT  =  (char) 12;
        const char SC_LAST    =  (char) 13;

		/// <summary>
		/// Gets or sets the input mask.
		/// </summary>
        public string Mask
        {
            // Builds _mask with one character per displayed position; "(000)" gives '(' followed
            // by three SC_DGT codes and ')', with _first set to 1. Setting a mask also clears the
            // case rule and resets the placeholder to '_'.
            set
            {
                _maskString = value;
                _first = -1;
                _case = (char)0;
                _space = '_';
                _mask = null;  
                if (_maskString == null || _maskString.Length == 0) return;
                System.Globalization.NumberFormatInfo nf = System.Globalization.NumberFormatInfo.CurrentInfo;
                System.Globalization.DateTimeFormatInfo df = System.Globalization.DateTimeFormatInfo.CurrentInfo;
                _mask = "";
                for (int i = 0; i < _maskString.Length; ++i)
                {
                    char c = _maskString[i];
                    if (c == 'C') // same as '&'
                        c = '&';
                    int index = _specialChars.IndexOf(c);
                    if (index > -1)
                    {
                        // _first is a compiled index, so it can differ from the pattern index once
                        // '>' or '\\' are dropped or a separator expands to several characters.
                        if (_first < 0) _first = _mask.Length;
                        _mask = _mask + (char)(index + 1);
                        continue;
                    }
                    switch (c)
                    {
                        case '>': // make all input upper
                        case '<': // make all input lower
                            // Case markers take no position; the last one in the pattern applies
                            // to every slot in ApplyMask.
                            _case = c;
                            break;
                        case '.':
                            _mask += nf.CurrencyDecimalSeparator;
                            break;
                        case ',':
                            _mask += nf.CurrencyGroupSeparator;
                            break;
                        case ':':
                            _mask += df.TimeSeparator;
                            break;
                        case '/':
                            _mask += df.DateSeparator;
                            break;
                        case '\\':
                            // A trailing backslash has nothing to escape, so the backslash itself
                            // is kept as a literal.
                            if (i< _maskString.Length-1) ++i;
                            _mask += _maskString[i];
                            break;
                        case ';':
                            // A ';' followed by a printable character sets the placeholder and
                            // ends parsing, so nothing after it is read. Otherwise the ';' is an
                            // ordinary literal.
                            if (_maskString.Length > i+1 && _maskString[i+1] >= 32)
                            {   // we have a placeholder
                                PlaceHolder = _maskString[i+1];
                                i = _maskString.Length; // end on - current placeholder
                            }
                            else
                            {
                                _mask += c;
                            }
                            break;
                        default:
                            _mask += c;
                            break;
                    }
                }
            }
            get { return _maskString; }
        }


        /// <summary>
        /// Gets or sets the place holder character.
        /// </summary>
        public char PlaceHolder
        {
            get { return _space;}
            set 
            { 
                if (value < 32)
                {
                    throw new System.ArgumentException("PlaceHolder must be a printable character.");
                }
                _space = value;
            }
        }

        /// <summary>
        /// Maps the zero-based number of an editable slot to its display position. For compiled
        /// "00/00", index 2 skips the '/' and returns 3. An index past the last slot returns the
        /// mask length, and with no mask the index comes back unchanged.
        /// </summary>
        public int EditPosition(int index)
        {
            int len = _mask != null ? _mask.Length : 0;
            if (len == 0) return index;
            int k = 0;
            for (int i = 0; i < len; i++)
            {
                if (_mask[i] <= SC_ANY)
                {
                    if (k == index) return i;
                    k++;
                }
            }
            return len;
        }

        /// <summary>
        /// Lays the user's characters out again so the result is exactly _mask.Length long.
        /// Literals are copied. Each slot consumes input until a character fits or equals the
        /// placeholder, and unfit characters are dropped; when input runs out the slot gets the
        /// placeholder. For "00/00" and input "12a3" the result is "12/3_". Needs a non-empty
        /// _mask.
        /// </summary>
        internal string ApplyMask()
        {
            string content = "";
            int i = 0; // 0-based index for _ctl.Text
            string input = GetContent();
            for (int j = 0; j < _mask.Length; j++)
            {
                if (_mask[j] > SC_ANY)
                { // literal
                    content = content + _mask[j];
                }
                else
                {
                    bool match = false;
                    while (i < input.Length)
                    {
                        char key = input[i++];
                        match = key == _space || CharMatch(key, _mask[j]);
                        if (match)
                        {
                            if (_case == '>') key = char.ToUpper(key);
                            if (_case == '<') key = char.ToLower(key);
                            content = content + key;
                            break;
                        }
                    }		
                    if (!match) content = content + _space;
                }
            }
            return content;
        }

        internal bool IsUpdating()
        {
            return _updating;
        }

        /// <summary>
        /// Recovers the typed characters by dropping those that equal the literal at their aligned
        /// position. An edit just before the caret changes the text length, so characters from
        /// SelectionStart on are shifted by delta. Example: "12/34" with '9' typed at index 1
        /// becomes "192/34" with the caret at 2 and delta -1; the '/' now aligns with the literal
        /// and is dropped, giving "19234".
        /// </summary>
        internal string GetContent()
        {
            string content = "";
            if (_mask == null || _mask.Length == 0)
                return _ctl.Text;
            string text = _ctl.Text;
            int selStart = SelectionStart;
            int delta = _mask.Length - text.Length;
            for (int k = 0; k < text.Length; k++)
            {
                int i = k;
                // A control that isn't a TextBox reports -1 here, so every character is shifted.
                if (k >= selStart) i += delta;
                if (i < 0 || i >= _mask.Length || _mask[i] <= SC_ANY || (!CharMatch(text[k], _mask[i])))
                {
                    content = content + text[k];
                }
            }
            return content;
        }

        /// <summary>
        /// Returns null unless the text fits the mask exactly: same length, literals in place,
        /// every slot valid. A placeholder turns into a space in an optional slot (9, #, ?, a,
        /// &amp;) and gives null in a required slot or at a literal. Literals stay in the result,
        /// so "12/3_" gives "12/3 " for "00/09" and null for "00/00".
        /// </summary>
        internal string GetValidContent()
        {
            string text = _ctl.Text;
            string content = "";
            if (_mask == null || _mask.Length == 0)
                return text;
            int k = 0;
            for (int i = 0; i < _mask.Length; i++)
            {
                char mask = _mask[i];
                if (k >= text.Length) 
                    return null;
                char ch = text[k];
                if (ch == _space)
                {
                    switch(mask)
                    {
                        case SC_DGTSPC: case SC_DGTSPCSGN:
                        case SC_LTRSPC: case SC_LTRDGTSPC:
                        case SC_ANY:
                            content = content + ' ';
                            break;
                        default:
                            return null;
                    }
                    k++;
                }
                else
                {
                    if (!CharMatch(ch, mask)) return null;
                    content = content + ch;
                    k++;
                }
            }
            if (k != text.Length) 
                return null;
            return content;
        }

        /// <summary>
        /// Codes 1–8 test a character class, and any other mask character matches only itself.
        /// char.IsDigit and char.IsLetter accept any Unicode digit or letter.
        /// </summary>
        internal static bool CharMatch(char c, char mask)
        {
            switch (mask)
            {
                case SC_DGT: return char.IsDigit(c);
                case SC_DGTSPC: return char.IsDigit(c) || c == ' ';
                case SC_DGTSPCSGN: return char.IsDigit(c) || c == ' ' || c == '+' || c == '-';
                case SC_LTR: return char.IsLetter(c);
                case SC_LTRSPC: return char.IsLetter(c) || c == ' ';
                case SC_LTRDGT: return char.IsLetterOrDigit(c);
                case SC_LTRDGTSPC: return char.IsLetterOrDigit(c) || c == ' ';
                case SC_ANY: return true;
            }
            return c == mask;
        }

        internal bool OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
        {
            if (_mask == null || _mask.Length == 0) return true;
            // Backspace is recorded before control keys are let through, so OnTextChanged knows
            // not to push the caret forward.
            _backSpace = e.KeyChar == 8;
            if (char.IsControl(e.KeyChar)) return true;
            int i = SelectionStart;
            if (i < _first) i = SelectionStart = _first;
            // At a literal position only that same literal is accepted; at the end of the mask
            // every printable key is refused.
            if (i > -1 && i < _mask.Length && !CharMatch(e.KeyChar, _mask[i]))
            {
                e.Handled = true;
            }
            if (i == _mask.Length)
            {
                e.Handled = true;
            }
            return !e.Handled;
        }

        /// <summary>
        /// Returns true only when it rewrote the text; the hosts raise the base TextChanged only in
        /// that case. Writing _ctl.Text raises TextChanged again, and _updating turns that nested
        /// call into a no-op.
        /// </summary>
        internal bool OnTextChanged(System.EventArgs e)
        {
            if (_updating) return false;
            if (_mask == null || _mask.Length == 0) return true;
            string txt = ApplyMask();
            if (txt == _ctl.Text) return false;
            int i = SelectionStart;
            _updating = true;
            _ctl.Text = txt;
            if (i > -1)
            {
                if (i == 0) _backSpace = false;
                // After typing, the caret skips literals; for example, it moves from the '/' in
                // "12/3_" to index 3. After a backspace it stays where it is.
                while (i < _mask.Length-1 && _mask[i] > SC_ANY && !_backSpace)
                {
                    ++i;
                }
                if (i < _first) i = _first;
                // Reached only for a TextBox, because other controls report -1, so Select doesn't
                // throw here.
                Select(i, 0);
            }
            _updating = false;
            return true;
        }

        private char _case = (char)0;
        private char _space = '_';
        private int _first = -1;
        private bool _backSpace = false;
        private string _maskString;
        private string _mask;

        private bool _updating = false;
        private System.Windows.Forms.Control _ctl = null;

		/// <summary>
		/// Caret access only works on a TextBox; for any other control the getter returns -1 and
		/// the setter does nothing.
		/// </summary>
		internal int SelectionStart
		{
			get
			{
                System.Windows.Forms.TextBox ctl = _ctl as System.Windows.Forms.TextBox;
                if (ctl != null) return ctl.SelectionStart;
				return -1;
			}
            set
            {
                System.Windows.Forms.TextBox ctl = _ctl as System.Windows.Forms.TextBox;
                if (ctl != null) ctl.SelectionStart = value;
            }
		}
        internal void Select(int start, int length)
        {
            System.Windows.Forms.TextBox ctl = _ctl as System.Windows.Forms.TextBox;
            if (ctl != null) ctl.Select(start, length);
            else throw new Exception("Shouldn't happen!");
        }
        internal InputMask(System.Windows.Forms.Control ctl)
        {
            _ctl = ctl;
        }
        #endregion
    }
}
