using System;

namespace C1.Win.C1FlexGrid.Util.BaseControls
{
	/// <summary>
	/// Provides an input mask masked edit control.
	/// A masked text box allows users to disallow certain text input
	/// based on a type of mask, or template, such as a date syntax mask.
	/// </summary>
	internal abstract class MaskedComboBox : System.Windows.Forms.ComboBox
	{
        InputMask _mask;
        public MaskedComboBox()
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
                // Re-applies the new mask to the current text; in DropDownList style the mask is
                // bypassed.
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
                return _mask.GetContent();
            }
        }

        /// <summary>
        /// Null from the mask means the text does not satisfy it, so the raw Text is returned
        /// instead.
        /// </summary>
        public string GetValidContent()
        {
            string content = _mask.GetValidContent();
            if (content != null) return content;
            return Text;
        }

        public bool IsValid()
        {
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
                // Refreshes the displayed text so empty positions show the new placeholder.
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
        /// A DropDownList has no editable text, so masking only applies to the editable styles.
        /// </summary>
        protected bool IsCombo()
        {
            return DropDownStyle != System.Windows.Forms.ComboBoxStyle.DropDownList;
        }

		/// <summary>
		/// Handles key-press events.
		/// </summary>
		/// <param name="e">A <see cref="KeyPressEventArgs"/> with the event arguments.</param>
		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
            // In DropDownList style every key goes straight to the base handler.
            bool ok = (!IsCombo() || _mask.OnKeyPress(e));
			if (ok) base.OnKeyPress(e);
		}

        protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
        {
            base.OnKeyDown(e);
        }

		/// <summary>
		/// Handles text-changed related events.
		/// </summary>
		/// <param name="e">An <see cref="EventArgs"/> with the event arguments.</param>
		protected override void OnTextChanged(EventArgs e)
		{
            // Mask rewriting is skipped for DropDownList, where the text comes only from the list.
            bool ok = (!IsCombo() || _mask.OnTextChanged(e));
			if (ok) base.OnTextChanged(e);
		}

        protected bool IsUpdating()
        {
            return _mask.IsUpdating();
        }
	}
}
