/*
 * Exposes a grid cell's appearance as typed properties that read and write named attributes on one
 * wrapped Style object. Colors are stored there as SolidBrush values, text alignment is split into
 * separate horizontal and vertical attributes through a lookup table, and borders are decoded into
 * and rebuilt from Border subclasses by CellBorder. BuildString writes the defined elements as
 * "Tag:value;" pairs, and ParseString reads such a string back onto the style. Equality and
 * hashing follow the wrapped Style instance, so two CellStyle objects over the same Style compare
 * equal and share all state.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Printing;
using C1.Util.Localization;
using C1.Win.C1FlexGrid.Util.Styles;

namespace C1.Win.C1FlexGrid
{
	/// <summary>
	/// Stores information about cell appearance such as background
	/// and foreground colors, font, borders, etc.
	/// 
	/// CellStyle objects are not created directly. They are obtained from 
	/// the <see cref="C1FlexGrid"/> control's Style property, which is
	/// of type <see cref="CellStyleCollection"/>.
	/// </summary>
	[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	[RefreshProperties(RefreshProperties.Repaint)]
	public class CellStyle
	{
        #region ** fields
        // args are: textAlign, textAlign-horz, textAlign-vert
        static TextAlignMap[] _taMap =
			new TextAlignMap[]
			{
				new TextAlignMap(TextAlignEnum.LeftTop,			AlignHorzEnum.Near,		AlignVertEnum.Top),
				new TextAlignMap(TextAlignEnum.LeftCenter,		AlignHorzEnum.Near,		AlignVertEnum.Center),
				new TextAlignMap(TextAlignEnum.LeftBottom,		AlignHorzEnum.Near,		AlignVertEnum.Bottom),
				new TextAlignMap(TextAlignEnum.CenterTop,		AlignHorzEnum.Center,	AlignVertEnum.Top),
				new TextAlignMap(TextAlignEnum.CenterCenter,	AlignHorzEnum.Center,	AlignVertEnum.Center),
				new TextAlignMap(TextAlignEnum.CenterBottom,	AlignHorzEnum.Center,	AlignVertEnum.Bottom),
				new TextAlignMap(TextAlignEnum.RightTop,		AlignHorzEnum.Far,		AlignVertEnum.Top),
				new TextAlignMap(TextAlignEnum.RightCenter,		AlignHorzEnum.Far,		AlignVertEnum.Center),
				new TextAlignMap(TextAlignEnum.RightBottom,		AlignHorzEnum.Far,		AlignVertEnum.Bottom),
				new TextAlignMap(TextAlignEnum.GeneralTop,		AlignHorzEnum.General,	AlignVertEnum.Top),
				new TextAlignMap(TextAlignEnum.GeneralCenter,	AlignHorzEnum.General,	AlignVertEnum.Center),
				new TextAlignMap(TextAlignEnum.GeneralBottom,	AlignHorzEnum.General,	AlignVertEnum.Bottom),
			};

        /// <summary>
        /// The only state a CellStyle holds: every property reads and writes attributes on this
        /// object, so changes made through one wrapper are seen through any other wrapper over the
        /// same Style.
        /// </summary>
        internal Style _style;
		#endregion

        #region ** ctor
        /// <summary>
        /// Callers must pass a non-null Style, since every member dereferences _style without
        /// checking it.
        /// </summary>
        internal CellStyle(Style style)
		{
			_style = style;
		}
		#endregion

		#region ** properties

        /// <summary>
        /// Gets or sets name of this style.
        /// </summary>
		[C1Description("Name", "Style name.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public string Name
		{
			get { return _style.GetName(); }
			set
			{
				// NameIsValid runs first and short-circuits, so SetName is only attempted for
				// names the collection accepts; a false result from SetName raises the same
				// exception.
				if (!CellStyleCollection.NameIsValid(value) || !_style.SetName(value))
					throw new ArgumentException("Invalid or duplicate style names.");
			}
		}

        /// <summary>
        /// Gets or sets background color to use on this style.
        /// </summary>
		[C1Description("BackColor", "Cell background color.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Browsable(true)]
		public Color BackColor
		{
			// The attribute holds a SolidBrush rather than a Color; GetColor unwraps it and
			// SetColor wraps a new value.
			get { return GetColor("BackColor"); }
			set { SetColor("BackColor", value); }
		}

        /// <summary>
        /// Gets or sets foreground color to use on this style.
        /// </summary>
		[C1Description("ForeColor", "Cell foreground color.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Browsable(true)]
		public Color ForeColor
		{
			get { return GetColor("ForeColor"); }
			set { SetColor("ForeColor", value); }
		}
        
		/// <summary>
        /// Gets or sets font to use on this style.
        /// </summary>
		[C1Description("Font", "Cell font.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Browsable(true)]
		public Font Font
		{
			get { return (Font)_style.GetAttribute("Font"); }
			set { _style.SetAttributeIfNeeded("Font", value);}
		}

        /// <summary>
        /// Gets or sets the cell text padding, in pixels.
        /// </summary>
		[C1Description("Margins", "Gets or sets the spacing between cell content and its edges, in pixels.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[Browsable(true)]
		public Margins Margins
		{
			// Margins is stored under the "Padding" attribute name, which is why DefinedElements
			// and Clear test and remove "Padding" for the Margins flag.
			get { return (Margins)_style.GetAttribute("Padding"); }
			set { _style.SetAttributeIfNeeded("Padding", value); }
		}

        /// <summary>
        /// Gets or sets a value that determines whether text wraps to the next line when the end of a cell row is reached.
        /// </summary>
        [C1Description("WordWrap", "Allow word wrapping within the cell.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DefaultValue(false)]
		[Browsable(true)]
		public bool WordWrap
		{
			// Stored under "Wrap", so the Wrap attribute backs both this property and the WordWrap
			// flag.
			get { return (bool)_style.GetAttribute("Wrap"); }
			set { _style.SetAttributeIfNeeded("Wrap", value); }
		}

        /// <summary>
        /// Gets or sets how long strings are trimmed to fit the cell.
        /// </summary>
		[C1Description("Trimming", "Controls how long strings are trimmed to fit the cell.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DefaultValue(StringTrimming.None)]
		[Browsable(true)]
		public StringTrimming Trimming
		{
			get { return (StringTrimming)_style.GetAttribute("Trimming"); }
			set { _style.SetAttributeIfNeeded("Trimming", value); }
		}

        /// <summary>
        /// Gets or sets the alignment of the text within the cell.
        /// </summary>
		[C1Description("TextAlign", "Gets or sets the text alignment in the cell.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DefaultValue(TextAlignEnum.GeneralCenter)]
		[Browsable(true)]
		public TextAlignEnum TextAlign
		{
			// Recombines the two stored halves by a linear search of _taMap; for example Far with
			// Center matches the RightCenter row.
			get
			{
				// read horizontal and vertical alignment from the style
				AlignHorzEnum ahz = (AlignHorzEnum)_style.GetAttribute("AlignHorz");
				AlignVertEnum avt = (AlignVertEnum)_style.GetAttribute("AlignVert");

				// search conversion table
				for (int i = 0; i < _taMap.Length; i++)
				{
					if (_taMap[i]._ah == ahz && _taMap[i]._av == avt)
					{
						return _taMap[i]._ta;
					}
				}
				// Reached only when the stored pair has no row in the table, which makes
				// GeneralCenter the fallback.
				return TextAlignEnum.GeneralCenter;
			}
			// Writes both halves from the matching row; a value with no row in the table leaves
			// the style unchanged and raises no error.
			set
			{
				// search conversion table
				for (int i = 0; i < _taMap.Length; i++)
				{
					if (_taMap[i]._ta == value)
					{
						// update style if needed
						_style.SetAttributeIfNeeded("AlignHorz", _taMap[i]._ah);
						_style.SetAttributeIfNeeded("AlignVert", _taMap[i]._av);
						// Each TextAlignEnum value appears in exactly one row, so the search can
						// stop at the first match.
						break;
					}
				}
			}
		}

        /// <summary>
        /// Gets or sets the text effect style to use in this style.
        /// </summary>
		[C1Description("TextEffect", "Applies 3D effects to text.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DefaultValue(TextEffectEnum.Flat)]
		[Browsable(true)]
		public TextEffectEnum TextEffect
		{
			get
			{
				// The attribute holds the styles-library enum, and the conversion goes through
				// int, so it relies on the two enums sharing numeric values.
				return (TextEffectEnum)(int)_style.GetAttribute("TextEffect");
			}
			set
			{
				_style.SetAttributeIfNeeded("TextEffect", (Util.Styles.TextEffectEnum)(int)value);
			}
		}

        /// <summary>
        /// Gets or sets the alignment of images within this style.
        /// </summary>
		[C1Description("ImageAlign", "Gets or sets the image alignment in the cell.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DefaultValue(ImageAlignEnum.LeftCenter)]
		[Browsable(true)]
		public ImageAlignEnum ImageAlign
		{
			get
			{
				// Stored under "AlignImage" as the styles-library AlignImageEnum, converted
				// through int in the same way as TextEffect.
				return (ImageAlignEnum)(int)_style.GetAttribute("AlignImage");
			}
			set
			{
				_style.SetAttributeIfNeeded("AlignImage", (Util.Styles.AlignImageEnum)(int)value);
			}
		}

        /// <summary>
        /// Gets or sets the amount of separation between text and image within cells using this style.
        /// </summary>
		[C1Description("ImageSpacing", "Space between images and text in a cell, in pixels.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DefaultValue(2)]
		[Browsable(true)]
		public int ImageSpacing
		{
			get { return (int)_style.GetAttribute("Spacing"); }
			set { _style.SetAttributeIfNeeded("Spacing", value); }
		}

        /// <summary>
        /// Gets or sets the border to render around cells using this style.
        /// </summary>
		[C1Description("Border", "Border drawn around the cell.")]
		[RefreshProperties(RefreshProperties.Repaint)]
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[Browsable(true)]
		public CellBorder Border
		{
			get
			{
				// Returns a new CellBorder on every read, decoded from the current Border
				// attribute; its setters write back, but an instance fetched earlier won't reflect
				// changes made through a later one.
				return new CellBorder(_style);
			}
		}

        /// <summary>
        /// Gets a combination of <see cref="StyleElementFlags"/> that determine 
        /// which style elements are defined by this <see cref="CellStyle"/>.
        /// </summary>
		[C1Description("DefinedElements", "Returns flags that indicate which elements are defined by this style.")]
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public StyleElementFlags DefinedElements
		{
			get
			{
				// Built from attribute presence alone; the TextAlign flag is set when either the
				// horizontal or the vertical attribute is present.
				StyleElementFlags flags = StyleElementFlags.None;
				if (_style.HasAttribute("Font")) flags |= StyleElementFlags.Font;
				if (_style.HasAttribute("BackColor")) flags |= StyleElementFlags.BackColor;
				if (_style.HasAttribute("ForeColor")) flags |= StyleElementFlags.ForeColor;
				if (_style.HasAttribute("Padding")) flags |= StyleElementFlags.Margins;
				if (_style.HasAttribute("Border")) flags |= StyleElementFlags.Border;
				if (_style.HasAttribute("AlignHorz")) flags |= StyleElementFlags.TextAlign;
				if (_style.HasAttribute("AlignVert")) flags |= StyleElementFlags.TextAlign;
				if (_style.HasAttribute("TextEffect")) flags |= StyleElementFlags.TextEffect;
				if (_style.HasAttribute("AlignImage")) flags |= StyleElementFlags.ImageAlign;
				if (_style.HasAttribute("Spacing")) flags |= StyleElementFlags.ImageSpacing;
				if (_style.HasAttribute("Trimming")) flags |= StyleElementFlags.Trimming;
				if (_style.HasAttribute("Wrap")) flags |= StyleElementFlags.WordWrap;
				return flags;
			}
			set
			{
				// Clears every element not in the assigned value, so assigning can only remove
				// elements and never defines new ones; for example Font|BackColor keeps those two,
				// if defined, and drops the rest.
				Clear(~value);
			}
		}

        /// <summary>
        /// Clears selected elements from this style.
        /// </summary>
        /// <param name="flags">Which elements to clear.</param>
        [C1Description("Style.Clear", "Clears selected elements from this style.")]
		public void Clear(StyleElementFlags flags)
		{
			// Each set flag removes its attribute; TextAlign removes both halves together so a
			// half-defined alignment can't remain.
			if ((flags & StyleElementFlags.Font) != 0) _style.RemoveAttribute("Font");
			if ((flags & StyleElementFlags.BackColor) != 0) _style.RemoveAttribute("BackColor");
			if ((flags & StyleElementFlags.ForeColor) != 0) _style.RemoveAttribute("ForeColor");
			if ((flags & StyleElementFlags.Margins) != 0) _style.RemoveAttribute("Padding");
			if ((flags & StyleElementFlags.Border) != 0) _style.RemoveAttribute("Border");
			if ((flags & StyleElementFlags.TextEffect) != 0) _style.RemoveAttribute("TextEffect");
			if ((flags & StyleElementFlags.ImageAlign) != 0) _style.RemoveAttribute("AlignImage");
			if ((flags & StyleElementFlags.ImageSpacing) != 0) _style.RemoveAttribute("Spacing");
			if ((flags & StyleElementFlags.Trimming) != 0) _style.RemoveAttribute("Trimming");
			if ((flags & StyleElementFlags.WordWrap) != 0) _style.RemoveAttribute("Wrap");
            if ((flags & StyleElementFlags.TextAlign) != 0)
            {
                _style.RemoveAttribute("AlignHorz");
                _style.RemoveAttribute("AlignVert");
            }
		}

        /// <summary>
        /// Clears all elements defined by this style.
        /// </summary>
        public void Clear()
		{
			// Passes the All flag so every element handled above is removed.
			Clear(StyleElementFlags.All);
		}

        /// <summary>
        /// Returns a string that describes this <see cref="CellStyle"/>.
        /// The returned string can be used to create another <see cref="CellStyle"/>
        /// with the same appearance as this one by calling the
        /// <see cref="CellStyle.ParseString"/>
        /// method.
        /// </summary>
        /// <returns></returns>
        public string BuildString()
		{
			// Entries are appended in a fixed order, each as "Tag:value;", and an empty string
			// results when nothing is defined; a style defining only back color and word wrap
			// yields "BackColor:…;WordWrap:…;".
			string str = "";
			StyleElementFlags flags = this.DefinedElements;
            if ((flags & StyleElementFlags.Font) != 0)
                str += string.Format("Font:{0};", Util.Types.ToString(this.Font));
            if ((flags & StyleElementFlags.BackColor) != 0)
                str += string.Format("BackColor:{0};", Util.Types.ToString(this.BackColor));
			if ((flags & StyleElementFlags.ForeColor) != 0)
				str += string.Format("ForeColor:{0};", Util.Types.ToString(this.ForeColor));
			if ((flags & StyleElementFlags.Margins) != 0)
				str += string.Format("Margins:{0};", Util.Types.ToString(this.Margins));
			if ((flags & StyleElementFlags.TextAlign) != 0)
				str += string.Format("TextAlign:{0};", Util.Types.ToString(this.TextAlign));
			if ((flags & StyleElementFlags.TextEffect) != 0)
				str += string.Format("TextEffect:{0};", Util.Types.ToString(this.TextEffect));
			if ((flags & StyleElementFlags.ImageAlign) != 0)
				str += string.Format("ImageAlign:{0};", Util.Types.ToString(this.ImageAlign));
			if ((flags & StyleElementFlags.ImageSpacing) != 0)
				str += string.Format("ImageSpacing:{0};", Util.Types.ToString(this.ImageSpacing));
			if ((flags & StyleElementFlags.Trimming) != 0)
				str += string.Format("Trimming:{0};", Util.Types.ToString(this.Trimming));
			if ((flags & StyleElementFlags.WordWrap) != 0)
				str += string.Format("WordWrap:{0};", Util.Types.ToString(this.WordWrap));
			if ((flags & StyleElementFlags.Border) != 0)
			{
				CellBorder brd = this.Border;
				// The border is packed into four comma-separated fields in the order style, width,
				// color, direction, which ParseString splits back apart.
				str += string.Format("Border:{0},{1},{2},{3};",
                    Util.Types.ToString(brd.Style), brd.Width, Util.Types.ToString(brd.Color), Util.Types.ToString(brd.Direction));
			}
			return str;
		}

        /// <summary>
        /// Compiles a <see cref="CellStyle"/> from a string.
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public bool ParseString(string str)
		{
			// Each tag is looked up on its own, and a missing tag leaves its property as it was,
			// so parsing merges into the existing style rather than replacing it.
			try
			{
				// font
				var attr = GetStyleElement(str, "Font");
				if (attr != null) Font = (Font)Util.Types.FromString(attr, typeof(Font));

				// back color
				attr = GetStyleElement(str, "BackColor");
				if (attr != null) BackColor = (Color)Util.Types.FromString(attr, typeof(Color));

				// fore color
				attr = GetStyleElement(str, "ForeColor");
				if (attr != null) ForeColor = (Color)Util.Types.FromString(attr, typeof(Color));

				// margins
				attr = GetStyleElement(str, "Margins");
				if (attr != null) Margins = (Margins)Util.Types.FromString(attr, typeof(Margins));

				// image align
				attr = GetStyleElement(str, "ImageAlign");
				if (attr != null) ImageAlign = (ImageAlignEnum)Util.Types.FromString(attr, typeof(ImageAlignEnum));

				// image spacing
				attr = GetStyleElement(str, "ImageSpacing");
				if (attr != null) ImageSpacing = (int)Util.Types.FromString(attr, typeof(int));

				// text effect
				attr = GetStyleElement(str, "TextEffect");
				if (attr != null) TextEffect = (TextEffectEnum)Util.Types.FromString(attr, typeof(TextEffectEnum));

				// text align
				attr = GetStyleElement(str, "TextAlign");
				if (attr != null) TextAlign = (TextAlignEnum)Util.Types.FromString(attr, typeof(TextAlignEnum));

				// trimming
				attr = GetStyleElement(str, "Trimming");
				if (attr != null) Trimming = (StringTrimming)Util.Types.FromString(attr, typeof(StringTrimming));

				// wordwrap
				attr = GetStyleElement(str, "Wrap");
				// GetStyleElement does a plain substring search, so the tag "Wrap" matches inside
				// the "WordWrap:" entry that BuildString writes.
				if (attr != null) WordWrap = (bool)Util.Types.FromString(attr, typeof(bool));

				// border
				attr = GetStyleElement(str, "Border");
				if (attr != null)
				{
					// A color string containing two commas splits into three parts, giving six
					// fields in total, so parts 2 to 4 are rejoined; with four fields the color is
					// part 2. Direction is always taken from the last field.
					var parts = attr.Split(',');
					string brdColor = "";
					if (parts.Length == 4) brdColor = parts[2];
					if (parts.Length == 6) brdColor = parts[2] + "," + parts[3] + "," + parts[4];
					// Each of the four assignments below calls SetBorder only when the value
					// changes, so the Border attribute may be rebuilt several times during one
					// parse.
					CellBorder brd = Border;
                    brd.Style = (BorderStyleEnum)Util.Types.FromString(parts[0], typeof(BorderStyleEnum));
                    brd.Width = (int)Util.Types.FromString(parts[1], typeof(int));
					brd.Color = (Color)Util.Types.FromString(brdColor, typeof(Color));
                    brd.Direction = (BorderDirEnum)Util.Types.FromString(parts[parts.Length - 1], typeof(BorderDirEnum));                  
				}
			}
			catch (Exception)
			{
				// Any conversion or cast failure ends the parse with false, but properties
				// assigned before the failure keep their new values.
				return false;
			}

			return true;
		}

        /// <summary>
        /// Returns the text between the first "tag:" and the next ";". For
        /// "Font:Arial;BackColor:Red;" with tag "BackColor", IndexOf gives 11, pos becomes 20 (the
        /// colon), posEnd is 24, and Substring(21, 3) gives "Red". Returns null when the tag or the
        /// closing semicolon is missing.
        /// </summary>
        internal string GetStyleElement(string str, string tag)
        {
            int pos = str.IndexOf(tag + ":");
            if (pos < 0) return null;
            pos += tag.Length;
            int posEnd = str.IndexOf(";", pos);
            if (posEnd < 0) return null;
            return str.Substring(pos + 1, posEnd - pos - 1);
        }
        #endregion

        #region ** object overrides

        /// <summary>
        /// Indicates whether two <see cref="CellStyle"/> objects are equals.
        /// </summary>
        /// <param name="o"></param>
        /// <returns></returns>
        public override bool Equals(object o)
		{
			// Compares the wrapped Style references, not the attribute values, so two styles that
			// look the same but wrap different Style objects are unequal.
			CellStyle cs = o as CellStyle;
			return cs != null && cs._style == _style;
		}

        /// <summary>
        /// Serves as a hash function for a particular type.
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
		{
			// Hashes the wrapped Style so that objects equal under Equals produce equal hash
			// codes.
			return _style.GetHashCode();
		}
		#endregion

        #region ** internal

        /// <summary>
        /// One row per TextAlignEnum value, pairing it with its horizontal and vertical halves; the
        /// TextAlign getter and setter search it in opposite directions.
        /// </summary>
        private struct TextAlignMap
		{
			internal TextAlignEnum _ta;
			internal AlignHorzEnum _ah;
			internal AlignVertEnum _av;
			internal TextAlignMap(TextAlignEnum ta, AlignHorzEnum ah, AlignVertEnum av)
			{
				_ta = ta;
				_ah = ah;
				_av = av;
			}
		}
        /// <summary>
        /// Maps the stored horizontal alignment to a TextBox alignment; s matters only for General,
        /// where Right is returned when Util.Types.IsNumeric(s) is true and Left otherwise.
        /// </summary>
        internal HorizontalAlignment GetEditorAlign(string s)
        {
            AlignHorzEnum ahz = (AlignHorzEnum)_style.GetAttribute("AlignHorz");
            switch (ahz)
            {
                case AlignHorzEnum.Near: return HorizontalAlignment.Left;
                case AlignHorzEnum.Far: return HorizontalAlignment.Right;
                case AlignHorzEnum.Center: return HorizontalAlignment.Center;
                case AlignHorzEnum.General:
                {
                    if (Util.Types.IsNumeric(s)) return HorizontalAlignment.Right;
                    else return HorizontalAlignment.Left;
                }
                default: return HorizontalAlignment.Left;
            }
        }
		internal Rectangle GetContentRectangle(Rectangle rc)
		{
			return _style.GetContentRectangle(rc);
		}
		internal Brush BackColorBrush
		{
			// The as operator yields null instead of throwing when the attribute is not a Brush.
			get { return _style.GetAttribute("BackColor") as Brush; }
		}
		internal Brush BorderBrush
		{
			get
			{
				Border brd = (Border)_style.GetAttribute("Border");
				return brd._brush;
			}
		}
		#endregion

		#region ** private stuff

		/// <summary>
		/// Requires the attribute to hold a SolidBrush; any other type fails the cast, and a null
		/// value throws on reading Color.
		/// </summary>
		private Color GetColor(string sAtt)
		{
			object val = _style.GetAttribute(sAtt);
			return ((SolidBrush)val).Color;
		}
		/// <summary>
		/// Writes a new brush only when the color differs; Color's inequality also compares
		/// named-color state, so Color.Red and an equal ARGB value count as different and still
		/// trigger a write.
		/// </summary>
		private void SetColor(string sAtt, Color newColor)
		{
			Color curColor = GetColor(sAtt);
			if (newColor != curColor)
				_style.SetAttributeIfNeeded(sAtt, new SolidBrush(newColor));
		}
        #endregion
    }

    /// <summary>
    /// Stores information about cell borders.
    /// </summary>
	[TypeConverter(typeof(System.ComponentModel.ExpandableObjectConverter))]
	public class CellBorder
	{
        #region ** fields
        /// <summary>
        /// The same Style the owning CellStyle wraps; SetBorder writes the rebuilt Border attribute
        /// here.
        /// </summary>
        internal Style _style;
        /// <summary>
        /// This and the next three fields are a decoded copy of the Border attribute, filled by
        /// GetCellBorder; the setters change one field and re-encode all four.
        /// </summary>
        internal BorderStyleEnum _borderStyle;
        internal BorderDirEnum _dir;
        internal System.Drawing.Color _color;
        internal int _width;
        #endregion

        #region ** ctor

        /// <summary>
        /// Decodes at construction, so the fields reflect the attribute as it was when the Border
        /// property was read.
        /// </summary>
        internal CellBorder(Style style)
        {
            _style = style;
            GetCellBorder();
        }
        #endregion

        #region ** public properties
        /// <summary>
        /// Gets or sets one of <see cref="BorderStyleEnum"/> to determine border style fot this CellBorder object.
        /// </summary>
        [DefaultValue(BorderStyleEnum.Flat)]
        [RefreshProperties(RefreshProperties.Repaint)]
        public BorderStyleEnum Style
        {
            get { return _borderStyle; }
            set
            {
                // Equal values return early, so SetBorder runs only on a real change and then
                // rebuilds the whole Border from all four cached fields.
                if (_borderStyle == value) return;
                _borderStyle = value;
                SetBorder();
            }
        }

        /// <summary>
        /// Gets or sets one of <see cref="BorderDirEnum"/> to determine border direction fot this CellBorder object.
        /// </summary>
        [DefaultValue(BorderDirEnum.Both)]
        [RefreshProperties(RefreshProperties.Repaint)]
        public BorderDirEnum Direction
        {
            get { return _dir; }
            set
            {
                if (_dir == value) return;
                _dir = value;
                SetBorder();
            }
        }

        /// <summary>
        /// Gets or sets <see cref="Color"/> of CellBorder object.
        /// </summary>
        [RefreshProperties(RefreshProperties.Repaint)]
        public Color Color
        {
            get { return _color; }
            set
            {
                if (_color == value) return;
                _color = value;
                SetBorder();
            }
        }

        /// <summary>
        /// Gets or sets Width of CellBorder object.
        /// </summary>
        [DefaultValue(1)]
        [RefreshProperties(RefreshProperties.Repaint)]
        public int Width
        {
            get { return _width; }
            set
            {
                if (_width == value) return;
                _width = value;
                SetBorder();
            }
        } 
        #endregion

        #region ** internal

        /// <summary>
        /// Chooses the style by type tests, and the first matching test wins; anything that matches
        /// none of the listed subclasses, including a plain Border, is read as Flat. Color starts
        /// as black and width as 1 for kinds that carry neither.
        /// </summary>
        internal void GetCellBorder()
        {
            Border brd = (Border)_style.GetAttribute("Border");
            _color = Color.Black;
            _width = 1;

            // type
            if (brd is BorderEmpty)
            {
                _borderStyle = BorderStyleEnum.None;
            }
            else if (brd is BorderRaised)
            {
                _borderStyle = BorderStyleEnum.Raised;
            }
            else if (brd is BorderInset)
            {
                _borderStyle = BorderStyleEnum.Inset;
            }
            else if (brd is BorderGroove)
            {
                _borderStyle = BorderStyleEnum.Groove;
            }
            else if (brd is BorderFillet)
            {
                _borderStyle = BorderStyleEnum.Fillet;
            }
            else if (brd is GridBorderDotted)
            {
                _borderStyle = BorderStyleEnum.Dotted;
                // The dotted color comes from its own _color field, because its brush is always
                // the light gray one used for drawing; width stays 1.
                _color = ((GridBorderDotted)brd)._color;
            }
            else if (brd is GridBorderDouble)
            {
                _borderStyle = BorderStyleEnum.Double;
                // From here on brd refers to the inner border, so the color, the width and the
                // direction read below all come from the inner insets rather than the compound.
                brd = ((GridBorderDouble)brd)._inner;
                SolidBrush sb = (SolidBrush)brd._brush;
                _color = (sb != null) ? sb.Color : Color.Black;
                // Width is the larger of the right and bottom insets, so a border drawn only on
                // one edge still reports its width.
                _width = Math.Max(brd._insets.Right, brd._insets.Bottom);
            }
            else
            {
                _borderStyle = BorderStyleEnum.Flat;
                // Assumes the Flat border's brush is a SolidBrush; any other brush type fails the
                // cast.
                _color = ((SolidBrush)brd._brush).Color;
                _width = Math.Max(brd._insets.Right, brd._insets.Bottom);
            }

            // direction            
            _dir = BorderDirEnum.Both;
            // Only a right inset gives Vertical and only a bottom inset gives Horizontal; for
            // example right 2 and bottom 0 decode as Vertical, while both set or both zero leave
            // Both.
            Margins mar = brd.GetInsets();
            if (mar.Right > 0 && mar.Bottom == 0) _dir = BorderDirEnum.Vertical;
            if (mar.Right == 0 && mar.Bottom > 0) _dir = BorderDirEnum.Horizontal;
        }
        /// <summary>
        /// Re-encodes the cached fields into a new Border. Vertical zeroes w and Horizontal zeroes
        /// h; for example width 2 with Horizontal gives w 2, h 0, nHorz 1 and nVert 0.
        /// </summary>
        internal void SetBorder()
        {
            // border width
            int w = (_dir == BorderDirEnum.Vertical) ? 0 : _width;
            int h = (_dir == BorderDirEnum.Horizontal) ? 0 : _width;

            // base inset using widths calculated
            int nHorz = (w > 0) ? 1 : 0;
            // These 0-or-1 values are all the Raised, Inset, Groove, Fillet and Dotted kinds
            // receive, so a width above 1 is kept only by Flat and Double.
            int nVert = (h > 0) ? 1 : 0;

            // modify border according to settings made on object
            Border brd = null;
            // GridBorderDotted puts nVert on the right edge and nHorz on the bottom edge, so
            // Vertical builds a right-edge-only border that GetCellBorder decodes back as
            // Vertical.
            switch (_borderStyle)
            {
                case BorderStyleEnum.None:
                    brd = new BorderEmpty();
                    break;

                case BorderStyleEnum.Flat:
                    brd = new Border(_color, 0, h, 0, w);
                    break;

                case BorderStyleEnum.Raised:
                    brd = new BorderRaised(nHorz, nVert);
                    break;

                case BorderStyleEnum.Inset:
                    brd = new BorderInset(nHorz, nVert);
                    break;

                case BorderStyleEnum.Groove:
                    brd = new BorderGroove(nHorz, nVert);
                    break;

                case BorderStyleEnum.Fillet:
                    brd = new BorderFillet(nHorz, nVert);
                    break;

                case BorderStyleEnum.Double:
                    brd = new GridBorderDouble(_color, w, h);
                    break;

                case BorderStyleEnum.Dotted:
                    brd = new GridBorderDotted(_color, nHorz, nVert);
                    break;
            }
            _style.SetAttributeIfNeeded("Border", brd);
        }
        #endregion
    }    
}
