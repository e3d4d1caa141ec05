using System;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Describes the part of the grid found at a point: see <see cref="C1FlexGridBase.HitTest"/>.
	/// </summary>
	public class HitTestInfo
	{
		internal HitTestTypeEnum	_type;
		internal int				_row;
		internal int				_col;

		//------------------------------------------------------------------------------
		internal HitTestInfo(HitTestTypeEnum type, int row, int col)
		{
			_type = type;
			_row = row;
			_col = col;
		}
		/// <summary>
		/// Gets the part of the grid at the point.
		/// </summary>
		public HitTestTypeEnum Type		{ get { return _type; } }
		/// <summary>
		/// Gets the row at the point (-1 if none).
		/// </summary>
		public int Row					{ get { return _row; } }
		/// <summary>
		/// Gets the column at the point (-1 if none).
		/// </summary>
		public int Column				{ get { return _col; } }
	}
}
