/*
 * Declares the delegate types for the grid's events. Each one takes the sending object and its own
 * event-arguments type, so an event and its subscriber methods share one signature per kind of
 * notification: mouse, dragging, changes, errors, editor keys, owner drawing, ranges, rows and
 * columns, sorting and edit validation.
 */
namespace C1.Win.C1FlexGrid
{
	public delegate void BeforeMouseDownEventHandler(object sender, BeforeMouseDownEventArgs e);
	public delegate void DragRowColEventHandler(object sender, DragRowColEventArgs e);
	public delegate void GridChangedEventHandler(object sender, GridChangedEventArgs e);
	public delegate void GridErrorEventHandler(object sender, GridErrorEventArgs e);
	public delegate void KeyEditEventHandler(object sender, KeyEditEventArgs e);
	public delegate void KeyPressEditEventHandler(object sender, KeyPressEditEventArgs e);
	public delegate void OwnerDrawCellEventHandler(object sender, OwnerDrawCellEventArgs e);
	public delegate void RangeEventHandler(object sender, RangeEventArgs e);
	public delegate void RowColEventHandler(object sender, RowColEventArgs e);
	public delegate void SortColEventHandler(object sender, SortColEventArgs e);
	public delegate void ValidateEditEventHandler(object sender, ValidateEditEventArgs e);
}
