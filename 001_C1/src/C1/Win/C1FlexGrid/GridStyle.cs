using System.Drawing;
using System.Windows.Forms;
using System.Drawing.Printing;
using C1.Win.C1FlexGrid.Util.Styles;

namespace C1.Win.C1FlexGrid
{
    /// <summary>
    /// Border drawn as light gray lines along the right and bottom edges of the cell.
    /// </summary>
    internal class GridBorderDotted : Border
    {
        internal Color _color;
        /// <summary>
        /// Creates a dotted border with the specified color and insets.
        /// </summary>
        /// <param name="color">Border color.</param>
        /// <param name="horz">Horizontal insets.</param>
        /// <param name="vert">Vertical insets.</param>
        public GridBorderDotted(Color color, int horz, int vert)
        {
            _color = color;
            // The rendered line color comes from the fixed LightGray brush; _color is kept so the
            // border can be read back.
            _insets = new Margins(0, vert, 0, horz); // left, right, top, bottom
            _brush = new SolidBrush(Color.LightGray);
        }
        /// <summary>
        /// Renders the border into the given graphics with the given rectangle.
        /// </summary>
        public override void Render(Graphics g, Rectangle r)
        {
            // Only a positive inset decides whether each line is drawn, and each line is always 1
            // pixel regardless of the inset size.
            if (_insets.Bottom > 0)
                g.FillRectangle(_brush, r.X, r.Bottom - 1, r.Width, 1);
            if (_insets.Right > 0)
                g.FillRectangle(_brush, r.Right - 1, r.Y, 1, r.Height);
        }
    }

    /// <summary>
    /// Compound border composed of two insetted borders with sizes defined in the constructor.
    /// </summary>
    internal class GridBorderDouble : BorderCompound
    {
        /// <summary>
        /// Creates a compound border built from insetted borders with the specified color and sizes.
        /// </summary>
        /// <param name="color">Border color.</param>
        /// <param name="horz">Horizontal border size.</param>
        /// <param name="vert">Vertical border size.</param>
        public GridBorderDouble(Color color, int horz, int vert)
        {
            // build like an Excel border
            int nHorz = (horz > 0) ? 1 : 0;
            int nVert = (vert > 0) ? 1 : 0;
            // The outer border has 1-pixel right and bottom insets whenever the matching size is
            // positive, which separates the two parts of the border.
            _outer = new BorderEmpty(0, nVert, 0, nHorz);
            AddInner(new Border(color, vert, vert, horz, horz));
        }
    }
}
