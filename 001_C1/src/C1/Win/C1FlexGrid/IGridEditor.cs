using System.Drawing;

namespace C1.Win.C1FlexGrid
{
	/// <summary>Interface implemented by the grid's cell editors.</summary>
	internal interface IGridEditor
	{
		/// <summary>
		/// Two entry points start editing: by mouse position with a double-click flag, or by a
		/// typed key.
		/// </summary>
		void StartEditing(int row, int col, Point pt, bool dblClick);
		void StartEditing(int row, int col, char key);
		void UpdatePosition();
		/// <summary>
		/// Whether the edited content can be committed.
		/// </summary>
		bool IsValid();
		object GetContent();
	}
}
