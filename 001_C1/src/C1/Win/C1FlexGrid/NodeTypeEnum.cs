namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies the relationship of one node to another.</summary>
	/// <remarks>Node types provide information about how the node uses the grid's data.</remarks>
	public enum NodeTypeEnum
	{
		/// <summary>The node is the top node with level -1. </summary>
		Root = 0,
		/// <summary>The parent of the node.</summary>
		Parent = 1,
		/// <summary>The first child of the node.</summary>
		FirstChild = 2,
		/// <summary>The last child of the node.</summary>
		LastChild = 3,
		/// <summary>The first sibling of the node.</summary>
		FirstSibling = 4,
		/// <summary>The last sibling of the node.</summary>
		LastSibling = 5,
		/// <summary>The next sibling of the node.</summary>
		NextSibling = 6,
		/// <summary>The previous sibling of the node.</summary>
		PreviousSibling = 7,
	}

}
