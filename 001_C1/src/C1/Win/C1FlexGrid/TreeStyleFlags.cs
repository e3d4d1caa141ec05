using System;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies how the outline tree is displayed.</summary>
	[Flags]
	public enum TreeStyleFlags
	{
		/// <summary>No outline tree.</summary>
		None = 0,
		/// <summary>Show lines connecting the nodes.</summary>
		Lines = 1,
		/// <summary>Show expand/collapse symbols.</summary>
		Symbols = 2,
		/// <summary>Show the button bar with the outline levels.</summary>
		ButtonBar = 4,
		/// <summary>Show lines to the data rows.</summary>
		Leaf = 8,
		/// <summary>Lines, symbols and button bar.</summary>
		Complete = 7,
		/// <summary>Lines and symbols.</summary>
		Simple = 3,
		/// <summary>Lines, symbols, button bar and leaf lines.</summary>
		CompleteLeaf = 15,
		/// <summary>Lines, symbols and leaf lines.</summary>
		SimpleLeaf = 11,
	}
}
