#region Using directives

using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;

using C1.Win.C1FlexGrid.Util.Styles;

#endregion

namespace C1.Win.C1FlexGrid
{
	/// <summary>
	/// Represents a collection of <see cref="CellStyle"/> objects.
	/// </summary>
	public class CellStyleCollection : IEnumerable
	{
		internal GridModel _grid;
		internal StyleContext _styleCtx;
		internal ArrayList _styles; //keep index of grid styles

		//--------------------------------------------------------------------
		#region Construction/Destruciton

		internal CellStyleCollection(GridModel grid)
		{
			CreateStyleContext();
			Attach(grid);
		}
		/// <summary>
		/// Initializes a new instance of the<see cref="CellStyleCollection"/> class.
		/// </summary>
		/// <param name="str">The string to parse into the collection's styles.</param>
		public CellStyleCollection(string str)
		{
			CreateStyleContext();
			ParseString(str);
		}
		#endregion

		//--------------------------------------------------------------------
		#region IEnumerable Members
		IEnumerator IEnumerable.GetEnumerator() 
		{
			return new CellStyleEnumerator(_styles); 
		}
		#endregion

		//--------------------------------------------------------------------
		#region Public properties

		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Normal		{ get { return this[CellStyleEnum.Normal]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Alternate	{ get { return this[CellStyleEnum.Alternate]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Fixed		{ get { return this[CellStyleEnum.Fixed]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Highlight	{ get { return this[CellStyleEnum.Highlight]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Focus		{ get { return this[CellStyleEnum.Focus]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Search		{ get { return this[CellStyleEnum.Search]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle Frozen		{ get { return this[CellStyleEnum.Frozen]; }}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public CellStyle EmptyArea	{ get { return this[CellStyleEnum.EmptyArea]; }}

		/// <summary>
		/// Gets the <see cref="CellStyle"/> object at the index specified.
		/// </summary>
		public CellStyle this[int index]			
		{
			get 
			{ 
				// Each access wraps the stored Style in a new CellStyle, so two reads give
				// different wrapper objects over the same style.
				return new CellStyle((Style)_styles[index]);
			}
		}
		/// <summary>
		/// Gets the <see cref="CellStyle"/> object at the index specified.
		/// </summary>
		public CellStyle this[CellStyleEnum index]	{ get { return this[(int)index]; }}
		/// <summary>
		/// Gets the <see cref="CellStyle"/> object with the name specified.
		/// </summary>
		public CellStyle this[string name]			
		{
			get
			{
				if (Find(name) < 0)
					return null;
				// The lookup goes through the style context, but the Find check limits the result
				// to styles held in this collection.
				return new CellStyle(_styleCtx.GetStyle(name));
			}
		}
		/// <summary>
		/// Gets the number of <see cref="CellStyle"/> objects in the collection.
		/// </summary>
		[Browsable(false)]
		public int Count							
		{
			get { return _styles.Count; }
		}

		#endregion

		//--------------------------------------------------------------------
		#region Public methods

		/// <summary>
		/// Creates a new <see cref="CellStyle"/> and adds it to the collection. 
		/// </summary>
		/// <param name="name">The name of the new <see cref="CellStyle"/>.</param>
		/// <param name="basedOn">The <see cref="CellStyle"/> from which to inherit style attributes.</param>
		/// <returns>The new <see cref="CellStyle"/> object.</returns>
		public CellStyle Add(string name, CellStyle basedOn)
		{
			// Find ignores case, so Add("normal") returns the existing Normal style instead of
			// creating a second one.
			int i = Find(name);
			if (i >= 0)
				return this[i];

			if (!NameIsValid(name))
				throw new ArgumentException("Invalid syle name.");
			
			// New styles always have Normal as their parent; basedOn only supplies a copy of its
			// own attribute table, not a parent link.
			Style newStyle = _styleCtx.AddStyle(name, Normal._style);
			_styles.Add(newStyle);
			
			if (basedOn != null)
				newStyle._atts = (Hashtable)basedOn._style._atts.Clone();

			return new CellStyle(newStyle);
		}
		/// <summary>
		/// Creates a new <see cref="CellStyle"/> and adds it to the collection.
		/// </summary>
		/// <param name="name">The name of the new <see cref="CellStyle"/>.</param>
		/// <returns>The new <see cref="CellStyle"/> object.</returns>
		public CellStyle Add(string name)
		{
			return Add(name, null);
		}
		/// <summary>
		/// Removes the <see cref="CellStyle"/> at the specified index from the collection.
		/// </summary>
		/// <param name="index">The zero-based index of the <see cref="CellStyle"/> to remove.</param>
		public void Remove(int index)
		{
			// The 15 built-in styles are the nine named ones (Normal through GrandTotal) plus
			// Subtotal0 to Subtotal5, created in that order by CreateStyleContext, so indexes 0 to
			// 14 are always built-ins.
			int stdStyles = (int)CellStyleEnum.FirstCustomStyle;
			if (index < stdStyles) 
				throw new IndexOutOfRangeException("Can't remove built-in styles.");

			Style style = (Style)_styles[index];

			// reset references to this style
			if (_grid != null)
			{
				for (int r = 0; r < _grid._rows.Count; r++)	// rows
					if (_grid._rows[r]._style == style) _grid._rows[r]._style = null;
				for (int c = 0; c < _grid._cols.Count; c++)	// cols
					if (_grid._cols[c]._style == style) _grid._cols[c]._style = null;
				// Every cell is visited, so the cost grows with rows times columns.
				for (int r = 0; r < _grid._rows.Count; r++)	// cells
					for (int c = 0; c < _grid._cols.Count; c++)
						if (_grid.GetCellStyle(r,c) == style) 
							_grid.SetCellStyle(r, c, null);
			}

			// free style and remove from collection
			_styleCtx.RemoveStyle((Style)_styles[index]);
			_styles.RemoveAt(index);
		}
		/// <summary>
		/// Removes the <see cref="CellStyle"/> with the name specified 
		/// from a collection.
		/// </summary>
		/// <param name="name">The name of the <see cref="CellStyle"/> to remove.</param>
		public void Remove(string name)
		{
			int index = Find(name);
			if (index < 0) throw new IndexOutOfRangeException("Style not found in Collection.");
			Remove(index);
		}
		/// <summary>
		/// Removes the <see cref="CellStyle"/> from the <see cref="CellStyleCollection"/>.
		/// </summary>
		/// <param name="style">The style to remove.</param>
		public void Remove(CellStyle style)
		{
			int index = IndexOf(style);
			if (index < 0)
				throw new IndexOutOfRangeException("Style not found in Collection.");
			Remove(index);
		}
		/// <summary>
		/// Removes all custom <see cref="CellStyle"/> objects from the collection.
		/// </summary>
		public void Clear()
		{
			int stdStyles = (int)CellStyleEnum.FirstCustomStyle;
			// Removing at index 15 each time shifts the next custom style down into that slot, so
			// this empties the custom range from the front.
			while (Count > stdStyles)
				Remove(stdStyles);

			// remove any custom styles created with AddInternal
			bool done = false;
			while (!done)
			{
				done = true;
				// Removing a style changes the collection being enumerated, so the foreach breaks
				// after each removal and the scan restarts until a full pass removes nothing.
				foreach (Style s in _styleCtx.GetStyles())
				{
					string name = s.GetName();
					// Context styles whose names are not in _styles were created outside this
					// list, such as the unnamed row and column styles from AddInternal, and are
					// removed here as well.
					if (!Contains(name))
					{
						_styleCtx.RemoveStyle(name);
						done = false;
						break;
					}
				}
			}

			// restore built-in styles
			InitializeBuiltIns();
		}
		/// <summary>
		/// Determines if the collection contains a<see cref="CellStyle"/> object with 
		/// the specified name.
		/// </summary>
		/// <param name="name">The name of the <see cref="CellStyle"/> to search for in the collection. </param>
		/// <returns>true, if the <see cref="CellStyle"/> is found; otherwise false.</returns>
		public bool Contains(string name)
		{
			return (Find(name) >= 0);
		}
		/// <summary>
		/// Determines the index of a specific <see cref="CellStyle"/> in the collection.
		/// </summary>
		/// <param name="style">The <see cref="CellStyle"/> to locate in the collection. </param>
		/// <returns>The index of <see cref="CellStyle"/> in the collection, if found; otherwise, -1.</returns>
		public int IndexOf(CellStyle style)
		{
			// Comparison is on the wrapped Style, so any wrapper over the same style gives the
			// same index.
			return _styles.IndexOf(style._style);
		}

		/// <summary>
		/// Gets or sets the transparent color for images.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Color TransparentColor 
		{
			get { return _styleCtx.TransparentColor; }
			set { _styleCtx.TransparentColor = value; }
		}

		/// <summary>
		/// Returns the string representation of the styles in the collection.
		/// </summary>
		/// <param name="includeEmpty">If set to true, style empty styles will also be included in the result.</param>
		/// <returns>The representation of the styles in the collection in a string.</returns>
		public string BuildString(bool includeEmpty)
		{
			string result = "";
			for (int i = 0; i < Count; i++)
			{
				string name = this[i].Name;
				// Unnamed styles are skipped because they cannot be found by name again when the
				// string is parsed.
				if (name != null && name.Length > 0)
				{
					string str = this[i].BuildString();
					if (includeEmpty || str.Length > 0)
						result += name + "{" + str + "}\t";
				}
			}
			return result;
		}
		/// <summary>
		/// Lets the style collection parse the string representation of the styles.
		/// </summary>
		/// <param name="str">The string to parse.</param>
		/// <returns>True on success.</returns>
		public bool ParseString(string str)
		{
			while (true)
			{
				// Each pass takes one name{attributes} block from the front of the string and
				// drops it, so "A{x}\tB{y}\t" is read as A then B; the loop ends when no complete
				// pair of braces is left.
				int a = str.IndexOf('{');
				int b = str.IndexOf('}');
				if (a < 0 || b < 0)
					break;
				
				string name = str.Substring(0, a).Trim();
				string att = str.Substring(a + 1, b - a - 1).Trim();

				CellStyle cs = _styles.Contains(name) ? this[name] : Add(name);
				// Existing attributes are cleared first, so a parsed block replaces the style's
				// settings rather than merging with them.
				cs.Clear();
				cs.ParseString(att);

				str = str.Substring(b + 1);
			}
			return true;
		}
		#endregion

		//--------------------------------------------------------------------
		#region Internal methods

		// find index of style in _styles array, case insensitive
		internal int Find(string name)
		{
			for (int i = 0; i < _styles.Count; i++)
			{
				Style style = ((Style)_styles[i]);
				if (string.Compare(name, style.GetName(), true) == 0)
					return i;
			}
			return -1;
		}
		// get base style (for environment properties)
		internal CellStyle Base
		{
			get { return new CellStyle(_styleCtx.GetBaseStyle());}
		}
		// create an unnamed style, for row/col styles
		internal Style AddInternal()
		{
			return _styleCtx.AddStyle(null, Normal._style);
		}
		// create default style context and built-in styles
		internal void CreateStyleContext()
		{
			_styleCtx = new StyleContext();

			// create styles array (must happen after StyleContext)
			_styles = new ArrayList();

			// Attributes set on the base style are inherited by Normal and, through it, by every
			// other built-in style.
			Style style = _styleCtx.GetBaseStyle();
			style.SetAttribute("Wrap", false);
			style.SetAttribute("Padding", new System.Drawing.Printing.Margins(2, 2, 0, 0));
			style.SetAttribute("AlignVert", AlignVertEnum.Center);
			style.SetAttribute("Border", new Border(SystemBrushes.Control, 0, 1, 0, 1));

			// Normal is created first so the other built-ins can name it as their parent.
			Style s1 = _styleCtx.AddStyle("Normal");
			_styles.Add(s1);	// Normal

			style = _styleCtx.AddStyle("Alternate", s1);	// Alternate
			_styles.Add(style);	

			style = _styleCtx.AddStyle("Fixed", s1);		// Fixed
			_styles.Add(style);	

			style = _styleCtx.AddStyle("Highlight", s1);	// Highlight
			_styles.Add(style);

			style = _styleCtx.AddStyle("Focus", s1);		// Focus
			_styles.Add(style);	

			style = _styleCtx.AddStyle("Search", s1);		// Search
			_styles.Add(style);	

			style = _styleCtx.AddStyle("Frozen", s1);		// Frozen
			_styles.Add(style);	

			style = _styleCtx.AddStyle("EmptyArea", s1);	// EmptyArea
			_styles.Add(style);	

			style = _styleCtx.AddStyle("GrandTotal", s1);	// GrandTotal
			_styles.Add(style);

			// Subtotal0 to Subtotal5 fill indexes 9 to 14, matching CellStyleEnum.Subtotal0 + i.
			for (int i = 0; i <= 5; i++)					// Subtotals
			{
				style = _styleCtx.AddStyle("Subtotal" + i, s1);	
				_styles.Add(style);	
			}

			// set initial settings for built-in styles
			InitializeBuiltIns();
		}
		// set initial settings for built-in styles
		internal void InitializeBuiltIns()
		{
			this.Fixed.BackColor = SystemColors.Control;
			this.Fixed.ForeColor = SystemColors.ControlText;
			this.Fixed.Border.Color = SystemColors.ControlDark;

			this.Highlight.BackColor = SystemColors.Highlight;
			this.Highlight.ForeColor = SystemColors.HighlightText;

			this.Search.BackColor = SystemColors.Highlight;
			this.Search.ForeColor = SystemColors.HighlightText;

			this.Frozen.BackColor = Color.Beige;

			this.EmptyArea.BackColor = SystemColors.AppWorkspace;
			this.EmptyArea.Border.Color = SystemColors.ControlDarkDark;

			CellStyle cs = this[CellStyleEnum.GrandTotal];
			cs.BackColor = Color.Black;
			cs.ForeColor = Color.White;

			for (int i = 0; i <= 5; i++)
			{
                cs = this[CellStyleEnum.Subtotal0 + i];
				cs.BackColor = SystemColors.ControlDarkDark;
				cs.ForeColor = Color.White;
			}
		}
		// attach style collection to grid
		internal void Attach(GridModel grid)
		{
			// The handler is detached from the old grid before the switch, so a reattached
			// collection never notifies two grids.
			if (_grid != null && _styleCtx != null)
			    _styleCtx.StyleChanged -= new StyleEventHandler(_grid.OnStyleChanged);
			
			_grid = grid;

			if (_grid != null && _styleCtx != null)
			{
			    _styleCtx.StyleChanged += new StyleEventHandler(_grid.OnStyleChanged);
				// A repaint is requested because the new grid may now be showing different styles.
				_grid.NotifyViews(GridChangedTypeEnum.RepaintGrid);
			}
		}
		// check style name
		internal static bool NameIsValid(string name)
		{
			char[] badChars = { '{', '}' };
			// Braces are rejected because they mark the start and end of a style in the text form.
			return (name.Length > 0 && name.IndexOfAny(badChars) < 0);
		}
		#endregion
	}
	internal class CellStyleEnumerator : IEnumerator
	{
		private ArrayList	_styles;
		private int			_index;

		internal CellStyleEnumerator(ArrayList styles)
		{
			_styles = styles;
			_index = -1;
		}

		/// <summary>
		/// Current is only valid after MoveNext has returned true; at index -1 the list access
		/// throws.
		/// </summary>
		object IEnumerator.Current { get	{ return new CellStyle((Style)_styles[_index]); } }
	    bool IEnumerator.MoveNext() { _index++; return _index < _styles.Count; }
		void IEnumerator.Reset()	{ _index = -1; }
	}
}
