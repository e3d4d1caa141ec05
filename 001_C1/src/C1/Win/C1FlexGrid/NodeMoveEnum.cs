namespace C1.Win.C1FlexGrid
{
	/// <summary>Specifies how to scroll in the grid when the user presses key combinations such as CTRL + the arrow keys.</summary>
	public enum NodeMoveEnum
	{
		/// <summary>Move selection to the node's children.</summary>
		In = 0,
		/// <summary>Move selection to the node's parent.</summary>
		Out = 1,
		/// <summary>Move row up (keeping the same level).</summary>
		Up = 2,
		/// <summary>Move row down (keeping the same level).</summary>
		Down = 3,
		/// <summary>Select first row at the same level.</summary>
		First = 4,
		/// <summary>Select last row at the same level.</summary>
		Last = 5,
		/// <summary>Move selected node to be a child of another node.</summary>
		/// <remarks>In this case, the <i>target</i> parameter is required.</remarks>
		ChildOf = 6,
	}
}
