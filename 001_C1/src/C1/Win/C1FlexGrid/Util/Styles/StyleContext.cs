using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Collections;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;

using C1.Win.C1FlexGrid.Util.Collections;

namespace C1.Win.C1FlexGrid.Util.Styles
{
	/// <summary>
	/// The StyleContext class contains styles and that all start with
	/// the same base style. It is also find the styles when assigning
	/// attributes.
	/// </summary>
	internal class StyleContext
	{
		protected Style			_baseStyle;
		protected Hashtable		_styles;
		protected StringFormat	_format;
		/// <summary>
		/// Shared by every context: the dark brush draws the one-pixel shadow for Raised text, and
		/// the light brush the offset copy for the other effects.
		/// </summary>
		protected static Brush	_shadowBrush = new SolidBrush(Color.DarkGray);
		protected static Brush	_lightBrush = new SolidBrush(Color.LightGray);

		// event sources
		private StyleEventHandler		l = null;

			/// <summary>
			/// Compared by reference in Render: a background whose BackColor is this same brush
			/// object is left unfilled.
			/// </summary>
			internal Brush _skipBrush;
		
		/// <summary>
		/// Adds the specified StyleEventHandler to the listener list.
		/// </summary>
		public event StyleEventHandler StyleChanged
		{
			// Synchronized locks this instance while a handler is added or removed.
			[MethodImpl(MethodImplOptions.Synchronized)] add { l += value; }
			[MethodImpl(MethodImplOptions.Synchronized)] remove { l -= value; }
		}

		/// <summary>
		/// Create a StyleContext.
		/// 
		/// After the style context is created all the access to the style
		/// is through it. If you need a style you use s=context.Style("name").
		/// 
		/// The context creates all styles it has to share them all
		/// through the same base style.
		/// </summary>
		public StyleContext()
		{
			// Cloned so the tab stops and flags changed below never touch the shared
			// GenericTypographic instance. This one format is rewritten on every measure and draw
			// call.
			_format = (StringFormat)StringFormat.GenericTypographic.Clone();
			// Tab stops start at offset 0 and repeat every 150 units, eight stops in all.
			_format.SetTabStops(0, new float[]{150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f});
			_styles = new Hashtable();
			// The base style is held apart from _styles, so Count, GetStyles and Clear never
			// include it, and the name "Base" stays free for AddStyle.
			_baseStyle = new Style(this, "Base", null);
			SetBaseAttributes();
		}

		protected Color _transparentColor = Color.Transparent;
		public Color TransparentColor { get { return _transparentColor; } set { _transparentColor = value; } }

		public void SetSkipBrush(Brush brush)
		{
			_skipBrush = brush;
		}

		//-------------------------------------------------------------
		// adds attributes used in rendering to base style

		/// <summary>
		/// Set the base attributes.
		/// Responsible the standard rendering code.
		/// </summary>
		public virtual void SetBaseAttributes()
		{
			// Writes straight into the base table with Add, with no type check and no
			// notification. A second call throws on the duplicate keys. The runtime type of each
			// value here becomes the type SetAttribute accepts for that attribute.
			Hashtable atts = _baseStyle._atts;
			atts.Add("BackColor", SystemBrushes.Window);
			atts.Add("ForeColor", SystemBrushes.WindowText);
			atts.Add("Opaque", true);	// background
			atts.Add("Font", _defaultFont);
			atts.Add("Trimming", StringTrimming.None);	// text
			atts.Add("Wrap", true);
			atts.Add("Margins", new Margins(0, 0, 0, 0));	// box
			atts.Add("Padding", new Margins(0, 0, 0, 0));
			atts.Add("Border", new Border());
			atts.Add("AlignHorz", AlignHorzEnum.General);	// content
			atts.Add("AlignVert", AlignVertEnum.Top);
			atts.Add("TextEffect", TextEffectEnum.Flat);
			atts.Add("AlignImage", AlignImageEnum.LeftCenter);
			atts.Add("Spacing", 2);
		}


		/// <summary>
		/// Notify all the listens on change.
		/// </summary>
		public virtual void OnStyleChanged(StyleEventArgs e)
		{
			if (l != null) l(this, e);
		}

		/// <summary>
		/// Notify all the listens on change.
		/// </summary>
		public virtual void NotifyChange(Style s)
		{
			OnStyleChanged(new StyleEventArgs(s));
		}

		//-------------------------------------------------------------
		// style management

		/// <summary>
		/// Add a new style with a given name.
		/// 
		/// If the name is null a unique name is generated for the style.
		/// </summary>
		public Style AddStyle(string name, Style parent)
		{
			// auto name
			if (name == null) name = CreateUniqueStyleName();

			// make the new style 
			Style s = new Style(this, name, parent);
			// The Style constructor already rejects a name in use, so this Add does not see a
			// duplicate.
			_styles.Add(name, s);
			return s;
		}

		/// <summary>
		/// Add a new style with a given name and a given parent.
		/// 
		/// The parent is the name of the style that is parent.
		/// 
		/// If the name is null a unique name is generated for the style.
		/// </summary>
		public Style AddStyle(string name, string parent)
		{
			// GetStyle throws for an unknown parent name, so no style is created in that case.
			Style p = GetStyle(parent);
			return AddStyle(name, p);
		}

		/// <summary>
		/// Add a new named style that inherits from the base style.
		/// </summary>
		public Style AddStyle(string name)
		{
			return AddStyle(name, (Style)null);
		}

		/// <summary>
		/// Add a new anonymous style that use the base style.
		/// 
		/// The new style have a system generated name.
		/// </summary>
		public Style AddStyle()
		{
			return AddStyle((string)null, (Style)null);
		}

		/// <summary>
		/// Delete a style.
		/// 
		/// Styles? that have this style as a parent is made dependent on
		/// instead the parent of this style.
		/// </summary>
		public void RemoveStyle(string name)
		{
			RemoveStyle(GetStyle(name));
		}

		/// <summary>
		/// Delete a style.
		/// 
		/// Styles? that have this style as a parent is made dependent on
		/// instead the parent of this style.
		/// </summary>
		public void RemoveStyle(Style s)
		{
			Style p = s.GetParent();

			// Children are reparented before the removal, while the table is only read. Anonymous
			// clones are not in the table and keep pointing at the removed style.
			foreach (Style x in GetStyles())
				if (x.GetParent() == s)
					x.SetParent(p);
			_styles.Remove(s.GetName());
			NotifyChange(null);
		}

		/// <summary>
		/// Rename a style.
		/// 
		/// Return false if the style can't be renamed.
		/// 
		/// This can also be done with the style method SetName.
		/// </summary>
		public bool RenameStyle(Style s, string newName)
		{
			// is it ok to rename
			Style x = (Style)_styles[newName];
			// Renaming a style to its current name is allowed and returns true.
			if (x != null && x != s) return false;

			// rename
			_styles.Remove(s.GetName());
			// Written directly, with no change notification.
			s._name = newName;
			_styles.Add(newName, s);

			// do it
			return true;
		}

		/// <summary>
		/// Remove all styles.
		/// 
		/// Both named and anonymous styles are removed.
		/// The context is reset and will contain only the base style.
		/// </summary>
		public void Clear()
		{
			// The base style survives because it is not stored in the table.
			_styles.Clear();
			NotifyChange(null);
		}

		/// <summary>
		/// Return the number of styles.
		/// </summary>
		public int Count()
		{
			return _styles.Count;
		}

		/// <summary>
		/// Return the base style.
		/// 
		/// The base style is the top of the inheritance and contains
		/// all style attributes.
		/// </summary>
		public Style GetBaseStyle()
		{
			return _baseStyle;
		}

		/// <summary>
		/// Return a style by name.
		/// 
		/// The style should exist in the context. If it don't 
		/// it is a error otherwise use HasStyle to test.
		/// </summary>
		public Style GetStyle(string name)
		{
			// The Hashtable indexer returns null for a missing key, so the null test is the lookup
			// failure.
			Style s = (Style)_styles[name];
			if (s == null)
				throw new ArgumentException("Style '" + name + "' not defined");
			return (Style)_styles[name];
		}

		/// <summary>
		/// Return true if a style exists.
		/// 
		/// If it returns false the style is not defined.
		/// 
		/// If you are using a style that should be defined, 
		/// use GetStyle instead (it fails with an exception when the style 
		/// is not defined.)
		/// </summary>
		public bool HasStyle(string name)
		{
			return _styles.Contains(name);
		}

		/// <summary>
		/// Return an iterator over all styles.
		/// </summary>
		public ICollection GetStyles()
		{
			return _styles.Values;
		}

		//-------------------------------------------------------------
		// rendering + measure services

		/// <summary>
		/// Render a style into a rectangle.
		/// 
		/// Optionally add a string and an image to the rendering.
		/// 
		/// flags control what items are rendered.
		/// </summary>
		public virtual void Render(Style s, Graphics g, Rectangle r
			, string str, Image img, RenderFlags flags)
		{
			// do the extents of the background first
			if ((flags & RenderFlags.Background) != 0
				&& (bool)s.GetAttribute("Opaque"))
			{
				Brush b = (Brush)s.GetAttribute("BackColor");
				if (b != _skipBrush) g.FillRectangle(b, r);
			}

			// then outside the border
			Margins outside = (Margins)s.GetAttribute("Margins");
			// The background covers the full rectangle, margins included. The border is drawn
			// inside the margins, and the content goes inside the border and the padding.
			r = InnerRect(r, outside);

			// draw the border
			Border border = (Border)s.GetAttribute("Border");
			if ((flags & RenderFlags.Border) != 0)
				border.Render(g, r);

			// place the rectangle inside the border
			r = border.InnerRect(r);

			// add padding, the distance between the content and the border
			Margins padding = (Margins)s.GetAttribute("Padding");
			r = InnerRect(r, padding);

			// finally flags the contents
			if ((flags & RenderFlags.Content) != 0)
				RenderContent(s, g, r, str, img);
		}

		/// <summary>
		/// Measure the width of text and image render with a given style.
		/// </summary>
		public virtual int GetWidth(Style s, Graphics g, string str, Image img)
		{						  
			Rectangle r = new Rectangle(0, 0, 0, 0);
			r = GetContentRectangle(s, r); 
			Margins padding = (Margins)s.GetAttribute("Padding");
			r = InnerRect(r, padding);
			// Measuring an empty rectangle makes every inset negative. Example: margins 2+2,
			// border 1+1 and padding 3+3 give r.Width = -12, so wid starts at 12.
			int wid = -r.Width;
			int wid1 = 0;
			if (str != null && str.Length > 0)
			{
				Font f = (Font)s.GetAttribute("Font");
				// The +1 makes up for the fraction lost when the float width is truncated.
				wid1 = (int)g.MeasureString(str, f).Width + 1;
				wid += wid1;
			}
			if (img != null)
			{
				AlignImageEnum ai = (AlignImageEnum)s.GetAttribute("AlignImage");
				if (ImageOnLeft(ai) || ImageOnRight(ai))
				{
					// A side image adds its width plus spacing. A top or bottom image adds only
					// the amount by which it is wider than the text.
					wid += img.Width + (int)s.GetAttribute("Spacing");
				}
				else if (ImageOnTop(ai) || ImageOnBottom(ai))
				{
					if (img.Width > wid1)
						wid += img.Width - wid1;
				}
			}
			return wid;
		}

		/// <summary>
		/// Measure the height of text and image render with a given style.
		/// </summary>
		public virtual int GetHeight(Style s, Graphics g, int wid, string str, Image img)
		{
			Rectangle r = new Rectangle(0, 0, wid, 0);
			r = GetContentRectangle(s, r); 
			Margins padding = (Margins)s.GetAttribute("Padding");
			r = InnerRect(r, padding);
			// Same inset trick as GetWidth, applied to height. The remaining width is the wrap
			// width for the text.
			int hgt = -r.Height;
			wid = r.Width;
			int hgt1 = 0;
			if (str != null && str.Length > 0)
			{
				UpdateStringFormat(s, str, false);
				Font f = (Font)s.GetAttribute("Font");
				// Uses the line-breaking MeasureString, so the height follows the wrapping done
				// when drawing.
				hgt1 = (int)MeasureString(g, str, f, wid, _format).Height + 1;
				hgt += hgt1;
			}
			if (img != null)
			{
				AlignImageEnum ai = (AlignImageEnum)s.GetAttribute("AlignImage");
				if (ImageOnTop(ai) || ImageOnBottom(ai))
				{
					// A top or bottom image adds its height plus spacing. A side image adds only
					// its extra height over the text.
					hgt += img.Height + (int)s.GetAttribute("Spacing");
				}
				else if (ImageOnLeft(ai) || ImageOnRight(ai))
				{
					if (img.Height > hgt1)
						hgt += img.Height - hgt1;
				}
			}
			return hgt;
		}

		/// <summary>
		/// Get the content rectangle based on the margin and border
		/// insets defined in the style.
		/// </summary>
		public virtual Rectangle GetContentRectangle(Style s, Rectangle r)
		{
			// outside margin
			Margins m = (Margins)s.GetAttribute("Margins");
			r = InnerRect(r, m);
			// the border
			Border border = (Border)s.GetAttribute("Border");
			m = border.GetInsets();
			r = InnerRect(r, m);
			return r;
		}

		/// <summary>
		/// Draw the contentio of a string and a image using the rules defined.
		/// </summary>
		public virtual void RenderContent(Style s, Graphics g, Rectangle r
			, string str, Image img)
		{
			// empty should not happen
			if (r.Width <= 0 || r.Height <= 0) return;

			// something to render ?
			bool hasImage = img != null;
			bool hasString = str != null && str.Length > 0;
			if (!hasImage && !hasString) return;

			// the image?
			if (hasImage)
				RenderImage(s, g, r, img);

			if (hasImage)
			{
				// The text gets the space left beside or below the image, reduced by the image
				// size plus spacing.
				if (hasString) r = GetTextRectangle(s, r, img);
			}

			// draw the text inside rectangle
			if (hasString)
				RenderString(s, g, r, str);
		}

		/// <summary>
		/// Draw the icon using the rules defined in the style.
		/// </summary>
		public virtual void RenderImage(Style s, Graphics g, Rectangle r, Image img)
		{
			AlignImageEnum ai = (AlignImageEnum)s.GetAttribute("AlignImage");
			if (ai == AlignImageEnum.Stretch)
			{
				// Stretch fills the whole rectangle. GetTextRectangle leaves the text over the
				// full area in this case.
				DrawImage(g, img, r);
				return;
			}
			if (ai == AlignImageEnum.Hide) return;
			Rectangle rimg = GetImageRectangle(s, r, img);
			if (rimg.Width > 0 && rimg.Height > 0)
			{
				if (ai == AlignImageEnum.Scale)
				{
					DrawImage(g, img, rimg);
					return;
				}
				// The source rectangle matches the fitted size, so an image larger than the cell
				// is cropped from its top-left corner, not scaled.
				Rectangle rs = new Rectangle(0, 0, rimg.Width, rimg.Height);
				DrawImage(g, img, rimg, rs);
			}
		}

		/// <summary>
		/// Draw the string in the rectangle using the rules defined in the style.
		/// </summary>
		public virtual void RenderString(Style s, Graphics g, Rectangle r, string str)
		{
			if (str.Length == 0 || r.Width <= 0 || r.Height <= 0) return;

			Font f = (Font)s.GetAttribute("Font");
			Brush b = (Brush)s.GetAttribute("ForeColor");
			// The font size is compared with a pixel height. A box no taller than the font is
			// treated as single-line; see UpdateStringFormat.
			bool shortBox = r.Height <= f.Size;
			UpdateStringFormat(s, str, shortBox);

			// draw the text
			TextEffectEnum te = (TextEffectEnum)s.GetAttribute("TextEffect");
			if (te != TextEffectEnum.Flat)
			{
				// Raised draws a dark copy one pixel down-right. Other effects draw a light copy
				// one pixel up-left. The main text is then painted on top.
				int j = te == TextEffectEnum.Raised ? 1 : -1; // offset and deep
				Brush b1 = te == TextEffectEnum.Raised ? _shadowBrush : _lightBrush;
				r.Offset(j, j);
				DrawString(g, str, f, b1, r, _format);
				r.Offset(-j, -j);
			}

			DrawString(g, str, f, b, r, _format);
		}

		/// <summary>
		/// Test if the image is on the left
		/// </summary>
		protected virtual bool ImageOnLeft(AlignImageEnum ai)
		{
			switch (ai)
			{
				case AlignImageEnum.LeftTop:
				case AlignImageEnum.LeftCenter:
				case AlignImageEnum.LeftBottom:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Test if the image is on the right
		/// </summary>
		protected virtual bool ImageOnRight(AlignImageEnum ai)
		{
			switch (ai)
			{
				case AlignImageEnum.RightTop:
				case AlignImageEnum.RightCenter:
				case AlignImageEnum.RightBottom:
					return true;
			}
			return false;
		}

		/// <summary>
		/// Test if the image is on the top
		/// </summary>
		protected virtual bool ImageOnTop(AlignImageEnum ai)
		{
			// Only CenterTop counts as top. CenterCenter is none of the four sides, so it neither
			// shrinks the text rectangle nor adds to the measured size.
			return ai == AlignImageEnum.CenterTop;
		}

		/// <summary>
		/// Test if the image is on the bottom
		/// </summary>
		protected virtual bool ImageOnBottom(AlignImageEnum ai)
		{
			return ai == AlignImageEnum.CenterBottom;
		}

		//-------------------------------------------------------------
		// misc
		
		/// <summary>
		/// Create a unique style name.
		/// </summary>
		protected virtual string CreateUniqueStyleName()
		{
			// Probes Style1, Style2 and so on, and returns the first name not in the table.
			int n = 1;
			for (;;)
			{
				string name = "Style" + n;
				if (!HasStyle(name)) return name;
				n++;
			}
		}

		/// <summary>
		/// Get the rectangle for the icon insisde the rectangle
		/// R and align it correctly.
		/// 
		/// May return an empty rectangle if it don't fit inside.
		/// </summary>
		public virtual Rectangle GetImageRectangle(Style s, Rectangle r, Image img)
		{
			AlignImageEnum ai = (AlignImageEnum)s.GetAttribute("AlignImage");
			if (ai == AlignImageEnum.Hide || ai == AlignImageEnum.Stretch || ai == AlignImageEnum.Tile)
			{
				return r;
			}
			Rectangle rimg = r;
			Size si = img.Size;
			// The image is clamped to the rectangle and never enlarged.
			if (si.Width < rimg.Width)
				rimg.Width = si.Width;
			if (si.Height < rimg.Height)
				rimg.Height = si.Height;
			int dy = r.Height - rimg.Height;
			int dx = r.Width - rimg.Width;
			switch (ai)
			{
				case AlignImageEnum.LeftCenter:
					rimg.Offset(0, dy / 2);
					break;
				case AlignImageEnum.LeftBottom:
					rimg.Offset(0, dy);
					break;
				case AlignImageEnum.RightTop:
					rimg.Offset(dx, 0);
					break;
				case AlignImageEnum.RightCenter:
					rimg.Offset(dx, dy / 2);
					break;
				case AlignImageEnum.RightBottom:
					rimg.Offset(dx, dy);
					break;
				case AlignImageEnum.CenterTop:
					rimg.Offset(dx / 2, 0);
					break;
				case AlignImageEnum.CenterCenter:
					rimg.Offset(dx / 2, dy / 2);
					break;
				case AlignImageEnum.CenterBottom:
					rimg.Offset(dx / 2, dy);
					break;
				case AlignImageEnum.Scale:
					rimg = r;
					// Cross-multiplying compares the aspect ratios without division. Example: r
					// 100x50 and image 40x40 give 5000 > 2000, so the width becomes 50*40/40 = 50
					// and the image is centred with dx = 50, offset 25.
					if (rimg.Width * si.Height > rimg.Height * si.Width)
						rimg.Width = rimg.Height * si.Width / si.Height;
					else
						rimg.Height = rimg.Width * si.Height / si.Width;
					dy = r.Height - rimg.Height;
					dx = r.Width - rimg.Width;
					rimg.Offset(dx / 2, dy / 2);
					break;
				// LeftTop stays at the rectangle's origin.
				case AlignImageEnum.LeftTop:
					break;
			}
			return rimg;
		}

		/// <summary>
		/// Modify text rectangle R depending on image size.
		/// </summary>
		public virtual Rectangle GetTextRectangle(Style s, Rectangle r, Image img)
		{
			AlignImageEnum ai = (AlignImageEnum)s.GetAttribute("AlignImage");

			// shrink the rectangle if there is an image
			if (ai == AlignImageEnum.Stretch || ai == AlignImageEnum.Tile || img == null)
				return r;
			
			int pw = (int)s.GetAttribute("Spacing");
			int wid = img.Width + pw;
			int hgt = img.Height + pw;

			if (ImageOnLeft(ai))
			{
				// An image on the left pushes the text right and narrows it.
				r.X += wid;
				r.Width -= wid;
			}
			else if (ImageOnRight(ai))
			{
				// An image on the right only narrows the text; its X is unchanged.
				r.Width -= wid;
			}
			else if (ImageOnTop(ai))
			{
				r.Y += hgt;
				r.Height -= hgt;
			}
			else if (ImageOnBottom(ai))
			{
				r.Height -= hgt;
			}

			return r;
		}

		//-------------------------------------------------------------
		// internals

		/// <summary>
		/// Update the string format used in DrawString.
		/// </summary>
		protected virtual void UpdateStringFormat(Style s, string str, 
			bool shortBox)
		{
			// alignment
			_format.Trimming = (StringTrimming)s.GetAttribute("Trimming");
			// NoWrap is the inverse of the Wrap attribute. The NoWrap flag also selects the
			// single-call path in DrawString and MeasureString.
			SetFormatFlag(StringFormatFlags.NoWrap, !(bool)s.GetAttribute("Wrap"));

			AlignHorzEnum ah = (AlignHorzEnum)s.GetAttribute("AlignHorz");
			switch (ah)
			{
				case AlignHorzEnum.Near: 
					_format.Alignment = StringAlignment.Near; 
					break;
				case AlignHorzEnum.Far: 
					_format.Alignment = StringAlignment.Far; 
					break;
				case AlignHorzEnum.Center: 
					_format.Alignment = StringAlignment.Center; 
					break;
				case AlignHorzEnum.Justify: 
					// Justify is drawn as Near.
					_format.Alignment = StringAlignment.Near; 
					break;
				case AlignHorzEnum.General:
					// With General alignment, numeric text goes to the far side and all other text
					// to the near side.
					_format.Alignment = GetGeneralAlignment(str);
					break;
			}
			if (shortBox)
			{
				// For a short box, line limit and clipping are off and text is top-aligned, so a
				// line taller than the box still shows partly.
				SetFormatFlag(StringFormatFlags.LineLimit, false);
				SetFormatFlag(StringFormatFlags.NoClip, false);
				_format.LineAlignment = StringAlignment.Near;	// vertical, text can't be centered
			}
			else
			{
				SetFormatFlag(StringFormatFlags.LineLimit, true);
				// Clipping is turned off only when trimming is set.
				SetFormatFlag(StringFormatFlags.NoClip, _format.Trimming != StringTrimming.None);
				AlignVertEnum av = (AlignVertEnum)s.GetAttribute("AlignVert");
				switch (av)
				{
					case AlignVertEnum.Top: 
						_format.LineAlignment = StringAlignment.Near;
						break;
					case AlignVertEnum.Center: 
						_format.LineAlignment = StringAlignment.Center;
						break;
					case AlignVertEnum.Bottom: 
						_format.LineAlignment = StringAlignment.Far;
						break;
				}
			}
		}

		private void SetFormatFlag(StringFormatFlags f, bool value)
		{
			if (value)
				_format.FormatFlags |= f;
			else
				_format.FormatFlags &= ~f;
		}

		/// <summary>
		/// Convert a general string alignment to an integer identifing
		/// what alignment should be used.
		/// </summary>
		protected virtual StringAlignment GetGeneralAlignment(string s)
		{
			if (Types.IsNumeric(s))
				return StringAlignment.Far;
			else
				return StringAlignment.Near;
		}

		//-------------------------------------------------------------
		// internals

		/// <summary>
		/// Return rectangle translated by a margin.
		/// </summary>
		static public Rectangle InnerRect(Rectangle r, Margins m)
		{
			r.X += m.Left;
			r.Y += m.Top;
			// Width or height may go negative when the insets exceed the rectangle. The render
			// paths return early when a size is not positive.
			r.Width -= m.Left + m.Right;
			r.Height -= m.Top + m.Bottom;
			return r;
		}

		/// <summary>
		/// Convert a color into a color that can be used in a pen.
		/// 
		/// This routine map empty to black.
		/// </summary>
		internal static Color ValidColor(Color clr)
		{
			// ARGB 0 is fully transparent black, which includes Color.Empty. It becomes opaque
			// black.
			if (clr.ToArgb() == 0) /* Empty */ return Color.Black;
			return clr;
		}

		//-------------------------------------------------------------
		// wrappers (because Compact Framework has no transparent colors in images)
		private void DrawImage(Graphics g, Image img, Rectangle r)
		{
			C1.Util.CFGraphics.DrawImage(g, img, r, TransparentColor);
		}
		private void DrawImage(Graphics g, Image img, Rectangle rimg, Rectangle rsrc)
		{
			C1.Util.CFGraphics.DrawImage(g, img, rimg, rsrc, TransparentColor);
		}
		static internal Font _defaultFont = C1.Util.SystemInformation.DefaultFont;
		//-------------------------------------------------------------
		// wrappers also (because Compact Framework DrawString doesn't support many options)
		private void DrawString(Graphics g, string str, Font f, Brush b, Rectangle r, StringFormat sf)
		{
			// http://support.microsoft.com/default.aspx?scid=KB;en-us;817147
			if ((sf.FormatFlags & StringFormatFlags.NoWrap) != 0 && str.IndexOf("\n") < 0)
			{
				// Single-line text that does not wrap is drawn in one call.
				C1.Util.CFGraphics.DrawString(g, str, f, b, r, sf);
				return;
			}
			Rectangle rc = r;
			// Each line must be drawn with Near alignment. The caller's value is restored at the
			// end because _format is shared.
			StringAlignment alignOld = sf.LineAlignment;
		
			// vertical-align the cell: if VAlignment is not Near, then
			// we have to pre-compute extent before using DrawString.
			if (sf.LineAlignment != StringAlignment.Near)
			{
				SizeF sz = MeasureString(g, str, f, rc.Width, sf);
				// When the text is taller than the box, dy is not positive and the text stays
				// top-aligned.
				int dy = (int)(r.Height - sz.Height);
				if (dy > 0)
				{
					switch (sf.LineAlignment)
					{
						case StringAlignment.Center:
							rc.Y = r.Y + dy / 2;
							break;
						case StringAlignment.Far:
							rc.Y = r.Y + dy;
							break;
					}
				}
				sf.LineAlignment = StringAlignment.Near;
			}
			// Every line uses the height of one measured "A".
			rc.Height = (int)C1.Util.CFGraphics.MeasureString(g, "A", f, 1000, sf).Height;

			// draw line by line for multi-line text
			foreach (string str1 in BreakLines(g, str, f, r, sf))
			{
				C1.Util.CFGraphics.DrawString(g, str1, f, b, rc, sf);
				rc.Offset(0, rc.Height);
				// Lines stop once the next one would start below the box. A line that straddles
				// the bottom edge is still drawn.
				if (rc.Y > r.Bottom)
					break;
			}
			sf.LineAlignment = alignOld;
		}
		
		private static SizeF MeasureString(Graphics g, string str, Font f, int wid, StringFormat sf)
		{
			// http://support.microsoft.com/default.aspx?scid=KB;en-us;817147
			if ((sf.FormatFlags & StringFormatFlags.NoWrap) != 0 && str.IndexOf("\n") < 0)
			{
				return C1.Util.CFGraphics.MeasureString(g, str, f, wid, sf);
			}

			SizeF szText = new SizeF(0, 0);
			SizeF szLine;
			// make big enough, but must leave enough space to measure (someday) as width * height
			RectangleF rc = new RectangleF(0, 0, wid, 10000);
			foreach (string str1 in BreakLines(g, str, f, rc, sf))
			{
				szLine = C1.Util.CFGraphics.MeasureString(g, str1, f, wid, sf);
				// Line heights add up; the widest line sets the width.
				szText.Height += szLine.Height;
				szText.Width = Math.Max(szText.Width, szLine.Width);
			}
			return szText;
		}
		
		protected static string[] BreakLines(Graphics g, string text, Font font, RectangleF rc, StringFormat sf)
		{
			string[] parts = text.Split('\n');
			// Without wrapping, lines are split only at '\n'.
			if ((sf.FormatFlags & StringFormatFlags.NoWrap) != 0) return parts;

			ArrayList lines = new ArrayList();
			for (int i = 0; i < parts.Length; i += 1)
			{
				var str = parts[i];
				do
				{
					int len = FindBreak(g, str, font, rc.Width);
					// Trailing blanks at a break are dropped. FindBreak returns at least 1 for
					// non-empty text, so each pass consumes characters and the loop ends. An empty
					// part gives one empty line.
					lines.Add(str.Substring(0, len).TrimEnd());
					str = str.Substring(len);
				}
				while (str.Length != 0);
			}
			return (string[])lines.ToArray(typeof(string));
		}

		private static char[] _breakChars = new char[]{' ', '\t', '-'};

		protected static int FindBreak(Graphics g, string line, Font font, float width)
		{
			// A line that fits whole, or an empty one, is returned whole.
			if (line.Length == 0 || g.MeasureString(line, font).Width <= width) return line.Length;

			// start from the first found break character
			int lastBreak = -1;
			int nextBreak;

			// while width still ok
			for (;;)
			{
				// Searches for the next space, tab or hyphen after the last break that fitted. The
				// break character stays on the current line.
				nextBreak = line.IndexOfAny(_breakChars, lastBreak + 1);
				if (nextBreak < 0)
				{
					// out of breaks: return the last working substring
					if (lastBreak > 0) return lastBreak + 1;

					// didn't even fit 1 word (overlong string): chop it
					float wl = g.MeasureString(line, font).Width;
					if (wl <= width) return line.Length;

					// A single word wider than the box is cut at the longest prefix that fits,
					// never shorter than one character.
					for (int i = line.Length - 1; i >= 1; i--)
					{
						wl = g.MeasureString(line.Substring(0, i), font).Width;
						if (wl <= width) return i;
					}
					return line.Length;
				}

				// measure up to nextBreak
				float w = g.MeasureString(line.Substring(0, nextBreak + 1), font).Width;
				// Written as !(w <= width) so a NaN width also ends the scan.
				if (!(w <= width))
					break;

				// still fits, it's our new working point for width+1
				lastBreak = nextBreak;
			}

			// overflow: return the last working substring
			if (lastBreak <= 0) return nextBreak + 1;
			return lastBreak + 1;
		}
	}
}
