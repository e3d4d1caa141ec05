using System;
using System.Drawing;
using System.Collections;
using System.Drawing.Drawing2D;
using System.Drawing.Printing;

namespace C1.Win.C1FlexGrid.Util.Styles
{
	/// <summary>
	/// The Style class contains attributes describing how a style is rendered.
	/// It has also methods for viewing size of the contents.
	/// 
	/// Style show how to draw and measure these items:
	/// 
	///		background	fill the background with color
	///		border		draw a border around content
	///		text		write string in color with font
	///		icon		draw a icon and align it
	/// 
	/// Note: If the size of the content is not big enough the text and
	/// 	  the image may be clipped.
	/// 
	/// All the colors and fonts may inherit their value from parents
	/// using inheritance of styles.
	/// </summary>
	internal class Style
	{
		/// <summary>
		/// A style holds only its own attributes. Lookups climb _parent and end at the context's
		/// base style.
		/// </summary>
		internal StyleContext	_context;	// the style context that own us
		internal String			_name;		// style name use by applications, null if not named
		internal Style			_parent;	// parent style of inheritance, null if this is base
		internal Hashtable		_atts;		// all attributes this style define

		/// <summary>
		/// Constructor use to clone a style.
		/// </summary>
		private Style(StyleContext context, Style parent)
		{
			// A clone has no name and is not registered, so GetStyle cannot find it and
			// RemoveStyle does not reparent it.
			_context = context;
			_parent = parent;
			_atts = new Hashtable();
		}

		/// <summary>
		/// Construct a style from its name and parent.
		/// 
		/// The name must not be empty and must not be used in the context.
		/// 
		/// If the parent is null the style inherits from base style.
		/// </summary>
		public Style(StyleContext context, string name, Style parent)
		{
			if (context == null) 
				throw new ArgumentException("Invalid context");
			// Uniqueness is checked against the context table, which does not hold the base style.
			if (name == null || name.Length == 0 || context.HasStyle(name))
				throw new ArgumentException("Invalid name");
			// Parent and child must share a context.
			if (parent != null && parent.GetContext() != context)
				throw new ArgumentException("Invalid parent style");

			_context = context;
			_parent = parent;
			_atts = new Hashtable();
			_name = name;
		}

		/// <summary>
		/// Get the name of the style.
		/// 
		/// Styles created with Clone() have no name and return null.
		/// 
		/// Use GetStyle(stylename) to get styles by name.
		/// </summary>
		public string GetName()
		{
			return _name;
		}

		/// <summary>
		/// Rename the style.
		/// </summary>
		public bool SetName(string newName)
		{
			return _context.RenameStyle(this, newName);
		}

		/// <summary>
		/// Get the parent style. 
		/// 
		/// Return null for the base style.
		/// </summary>
		public Style GetParent() 
		{
			return _parent;
		}

		/// <summary>
		/// Set the parent style.
		/// 
		/// The change is immediately notified to other styles that
		/// depends on this style.
		/// 
		/// If the parent is null the style inherits from base style.
		/// </summary>
		public Style SetParent(Style parent, bool notify) 
		{
			// A parent from another context, or one that would make a cycle, is replaced by null,
			// so the style inherits from the base. Example: with A under B, B.SetParent(A) leaves
			// B with a null parent.
			parent = ValidateParent(parent);
			_parent = parent;
			if (notify) _context.NotifyChange(this);
			// allow chaining eg. foo=ctx.Style(foo).SetParent(ctx.Style(bar)).SetAttribute()...
			return this;
		}

		/// <summary>
		/// Set the parent style.
		/// 
		/// The change is immediately notified to other styles that
		/// depends on this style.
		/// </summary>
		public Style SetParent(Style parent) 
		{
			return SetParent(parent, true);
		}

		/// <summary>
		/// Test if the style have a given parent and return a valid style
		/// for given style.
		/// 
		/// If not return null.
		/// </summary>
		private Style ValidateParent(Style parent)
		{
			// missing parent
			if (parent == null)
				return null;
			// parent of different type
			if (parent.GetContext() != GetContext())
				return null;
			// cyclic dependency
			for (Style x = parent; x != null; x = x.GetParent())
				if (x == this)
					return null;
			return parent;
		}

		/// <summary>
		/// Get the style context that own this style.
		/// </summary>
		public StyleContext GetContext() 
		{
			return _context;
		}

		/// <summary>
		/// Clone this style.
		/// 
		/// The clone is an unnamed style that inherits from this style.
		/// </summary>
		public Style Clone()
		{
			// The clone starts with no local values, so it inherits everything from this style.
			return new Style(_context, this);
		}

		//-------------------------------------------------------------
		// attributes

		/// <summary>
		/// Set an attribute to be used with this style.
		/// 
		/// If the style is the base style the type of the attribute
		/// decide what type it can be.
		/// </summary>
		public void SetAttribute(string name, object attVal)
		{
			// setting it in the base style define its type
			if (_context.GetBaseStyle() == this && !_atts.Contains(name))
			{
				_atts.Add(name, attVal);
				_context.NotifyChange(this);
				return;
			}

			// check that it is a known attribute
			object val = _context.GetBaseStyle().GetAttribute(name);
			if (val == null) 
				throw new ArgumentException("Attribute '" + name + "' not defined in base style");

			// check that the new value is the correct type
			if (attVal != null && !val.GetType().IsAssignableFrom(attVal.GetType()))
				throw new ArgumentException("Incompatible attribute value for '" + name + "'");

			// store the value
			_atts[name] = attVal;
			_context.NotifyChange(this);
		}

		/// <summary>
		/// Set an attribute to be used with this style but don't
		/// create the attribute if it already have the given value.
		/// </summary>
		public void SetAttributeIfNeeded(string name, object attVal)
		{
			// the base style must have the attribute and must be initialized
			if (_context.GetBaseStyle() == this)
			{
				SetAttribute(name, attVal);
				return;
			}

			// drop the local value so the inherited one is seen
			if (HasAttribute(name))
			{
				// Removing first lets the comparison below see the inherited value. Removal and
				// setting each raise a change notification.
				RemoveAttribute(name);
			}

			// if the parent have the same value as other do nothing
			object val = GetAttribute(name);
			if (val == null) 
				throw new ArgumentException("Attribute '" + name + "' not defined in base style");
			// When the inherited value already equals attVal, the style is left with no local
			// value.
			if (val.Equals(attVal))
				return;
			
			// otherwise create the attribute
			SetAttribute(name, attVal);
		}
		
		/// <summary>
		/// Get an attribute used by this style. If not found in
		/// this style it looks up the parents for an inherited value.
		/// </summary>
		public object GetAttribute(string name) 
		{
			object obj = _atts[name];
			// A null entry counts as absent, so lookup falls through to the parent.
			if (obj != null) return obj;
			if (_parent != null) return _parent.GetAttribute(name);
			// End of the chain: the base style's own table. For the base style itself this reads
			// its own values.
			return _context.GetBaseStyle()._atts[name];
		}

		/// <summary>
		/// Test if the style has an attribute set on itself.
		/// Set and Get makes the base style even if the style
		/// does not itself have the attribute.
		/// </summary>
		public bool HasAttribute(string name)
		{
			return _atts.Contains(name);
		}
		
		/// <summary>
		/// Remove a local attribute.
		/// </summary>
		public void RemoveAttribute(string name)
		{
			_atts.Remove(name);
			_context.NotifyChange(this);
		}

		/// <summary>
		/// Remove all local attributes.
		/// </summary>
		public void Clear()
		{
			_atts.Clear();
			_context.NotifyChange(this);
		}

		/// <summary>
		/// Test if the style does not define it's own attribute.
		/// The parent based style may still inherit value from parents.
		/// </summary>
		public bool IsEmpty()
		{
			return _atts.Count == 0;
		}

		/// <summary>
		/// Return a collection of all active attributes.
		/// </summary>
		public ICollection GetAttributes()
		{
			// Only the keys set on this style, not the inherited ones.
			return _atts.Keys;
		}

		//-------------------------------------------------------------
		// rendering + measure services
		
		/// <summary>
		/// Draw the background and the border, optionally the string and
		/// an icon insde a rectangle.
		/// </summary>
		public virtual void Render(Graphics g, Rectangle rc, 
			string str, Image img, RenderFlags flags)
		{
			_context.Render(this, g, rc, str, img, flags);
		}

		/// <summary>
		/// Draw the background and the border, optionally the string and
		/// an icon insde a rectangle.
		/// </summary>
		public virtual void Render(Graphics g, Rectangle rc,
			string str, Image img)
		{
			Render(g, rc, str, img, RenderFlags.All);
		}

		/// <summary>
		/// Draw the border and the string insde a rectangle.
		/// </summary>
		public virtual void Render(Graphics g, Rectangle rc, string str)
		{
			Render(g, rc, str, null, RenderFlags.All);
		}

		/// <summary>
		/// Draw the border and the icon insde a rectangle.
		/// </summary>
		public virtual void Render(Graphics g, Rectangle rc, Image img)
		{
			Render(g, rc, null, img, RenderFlags.All);
		}

		/// <summary>
		/// Draw the content inside a rectangle.
		/// 
		/// The content do not include the background and the border.
		/// 
		/// This routine draw nothing if the context is empty of at
		/// least on of the text or the icon.
		/// </summary>
		public virtual void RenderContent(Graphics g, Rectangle rc,
			string str, Image img)
		{
			_context.RenderContent(this, g, rc, str, img);
		}

		//-------------------------------------------------------------
		// measure services
		
		/// <summary>
		/// Measure the width of text and image.
		/// <BR/>
		/// The width include the margin, the border and the padding.
		/// </summary>
		public virtual int GetWidth(Graphics g, string str, Image img)
		{
			return _context.GetWidth(this, g, str, img);
		}

		/// <summary>
		/// Measure the width of text.
		/// <BR/>
		/// The width include the margin, the border and the padding.
		/// </summary>
		public virtual int GetWidth(Graphics g, string str)
		{
			return _context.GetWidth(this, g, str, null);
		}

		/// <summary>
		/// Measure the width of an image.
		/// <BR/>
		/// The width include the margin, the border and the padding.
		/// </summary>
		public virtual int GetWidth(Graphics g, Image img)
		{
			return _context.GetWidth(this, g, null, img);
		}

		/// <summary>
		/// Measure the height of text and image when the width is given.
		/// <BR/>
		/// The height include the margin, the border and the padding.
		/// </summary>
		public virtual int GetHeight(Graphics g, int wid, string str, Image img)
		{
			return _context.GetHeight(this, g, wid, str, img);
		}

		/// <summary>
		/// Measure the height of text when the width is given.
		/// <BR/>
		/// The height include the margin, the border and the padding.
		/// </summary>
		public virtual int GetHeight(Graphics g, int wid, string str)
		{
			return _context.GetHeight(this, g, wid, str, null);
		}

		/// <summary>
		/// Measure the height of an image when the width is given.
		/// <BR/>
		/// The height include the margin, the border and the padding.
		/// </summary>
		public virtual int GetHeight(Graphics g, int wid, Image img)
		{
			return _context.GetHeight(this, g, wid, null, img);
		}

		/// <summary>
		/// Return the rectangle inset afer border size and 
		/// the inside margin are inside.
		/// </summary>
		public Rectangle GetContentRectangle(Rectangle r)
		{
			return _context.GetContentRectangle(this, r);
		}

		/// <summary>
		/// Get the size and position that an image should have.
		/// </summary>
		public Rectangle GetImageRectangle(Rectangle r, Image img)
		{
			return _context.GetImageRectangle(this, r, img);
		}

		/// <summary>
		/// Get the rectangle that a string should fit into
		/// and position.
		/// </summary>
		public Rectangle GetTextRectangle(Rectangle r, Image img)
		{
			return _context.GetTextRectangle(this, r, img);
		}			

		public override string ToString()
		{
			// An unnamed clone prints as "{Style: }".
			return "{Style: " + GetName() + "}";
		}
	}
}
