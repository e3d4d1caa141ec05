using System;
using System.Security.Permissions;


namespace C1.Win.C1FlexGrid.Util.BaseControls
{
	/// <summary>
	/// Provides an input mask masked edit control.
	/// A masked text box allows users to disallow certain text input
	/// based on a type of mask, or template, such as a date syntax mask.
	/// </summary>
	internal abstract class MaskedTextBox : System.Windows.Forms.TextBox
	{
        InputMask _mask;

        public MaskedTextBox()
        {
            _mask = new InputMask(this);
        }

		/// <summary>
		/// Gets or sets the input mask.
		/// </summary>
		public string Mask
		{
            get { return _mask.Mask; }
            set
            {
                _mask.Mask = value;
                // Re-applies the new mask to the current text at once; a null argument reaches the
                // base handler only if the text actually changed.
                OnTextChanged(null);
            }
		}

		/// <summary>
		/// Gets the text content with prompt and literal characters removed.
		/// </summary>
        public string Content
        {
            get
            {
                // With no mask this is the raw Text.
                return _mask.GetContent();
            }
        }

        public string GetValidContent()
        {
            // Null means the text does not fully satisfy the mask; the raw text is returned
            // instead so callers always get a string.
            string content = _mask.GetValidContent();
            if (content != null) return content;
            return Text;
        }

        public bool IsValid()
        {
            // Shares the mask test with GetValidContent, so both agree on what counts as valid.
            return _mask.GetValidContent() != null;
        }

		/// <summary>
		/// Gets or sets the place holder character.
		/// </summary>
		public char PlaceHolder
		{
            get
            {
                return _mask.PlaceHolder;
            }
            set
            {
                _mask.PlaceHolder = value;
                // Redraws the text with the new placeholder character in the empty positions.
                OnTextChanged(null);
            }
		}

		/// <summary>
		/// Return the input position based on the mask display position.
		/// </summary>
		/// <param name="index">The mask position we want to know the corresponding input position.</param>
		/// <returns>The input position of this mask.</returns>
		public int EditPosition(int index)
		{
            return _mask.EditPosition(index);
		}

		/// <summary>
		/// Handles key-press events.
		/// </summary>
		/// <param name="e">A <see cref="KeyPressEventArgs"/> with the event arguments.</param>
		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
		    // The base handler runs only for keys the mask accepts, so rejected keys stay marked
		    // handled.
		    if (_mask.OnKeyPress(e)) base.OnKeyPress(e);
		}

		/// <summary>
		/// Handles text-changed related events.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> with the event arguments.</param>
		protected override void OnTextChanged(EventArgs e)
		{
		    // Suppressed while the mask is rewriting the text or when the text is already masked,
		    // so listeners see one change per edit.
		    if (_mask.OnTextChanged(e)) base.OnTextChanged(e);
		}

        protected bool IsUpdating()
        {
            return _mask.IsUpdating();
        }
	}
}
