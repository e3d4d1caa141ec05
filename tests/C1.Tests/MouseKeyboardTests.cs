using System.Drawing;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using Xunit;

namespace C1.Tests
{
	public class MouseKeyboardTests
	{
		// the grid as a form drives it: mouse and key events go in through the On* methods
		class Grid : C1FlexGrid
		{
			public Grid()
			{
				Size = new Size(400, 300);
			}
			public void Down(int x, int y)	{ OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
			public void Move(int x, int y)	{ OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x, y, 0)); }
			public void Up(int x, int y)	{ OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
			public void Drag(int x1, int y1, int x2, int y2)	{ Down(x1, y1); Move(x2, y2); Up(x2, y2); }
			public void Key(Keys k)			{ OnKeyDown(new KeyEventArgs(k)); }
			public void Release(Keys k)		{ OnKeyUp(new KeyEventArgs(k)); }
			public void Type(char c)		{ OnKeyPress(new KeyPressEventArgs(c)); }
		}

		// default cells are 75 x 17: column c spans x 75c..75c+75, row r spans y 17r..17r+17

		[Fact]
		public void HitTestFindsParts()
		{
			Grid grid = new Grid();
			HitTestInfo hit = grid.HitTest(190, 45);
			Assert.Equal(HitTestTypeEnum.Cell, hit.Type);
			Assert.Equal(2, hit.Row);
			Assert.Equal(2, hit.Column);
			Assert.Equal(HitTestTypeEnum.ColumnHeader, grid.HitTest(110, 8).Type);
			Assert.Equal(HitTestTypeEnum.RowHeader, grid.HitTest(30, 45).Type);
			hit = grid.HitTest(149, 8);
			Assert.Equal(HitTestTypeEnum.ColumnResize, hit.Type);
			Assert.Equal(1, hit.Column);
			Assert.Equal(HitTestTypeEnum.None, grid.HitTest(500, 45).Type);
		}

		[Fact]
		public void ClickAndDragSelect()
		{
			Grid grid = new Grid();
			grid.SelectionMode = SelectionModeEnum.CellRange;
			grid.Drag(100, 25, 190, 60);
			Assert.Equal(1, grid.Row);
			Assert.Equal(1, grid.Col);
			Assert.Equal(3, grid.RowSel);
			Assert.Equal(2, grid.ColSel);
		}

		// a resize is announced before (and can be cancelled) and after
		[Fact]
		public void ColumnResizeByHeaderEdge()
		{
			Grid grid = new Grid();
			int after = 0;
			grid.AfterResizeColumn += (s, e) => after += e.Col;
			grid.Drag(149, 8, 169, 8);
			Assert.Equal(95, grid.Cols[1].Width);
			Assert.Equal(1, after);

			grid = new Grid();
			grid.BeforeResizeColumn += (s, e) => e.Cancel = true;
			grid.AfterResizeColumn += (s, e) => after++;
			grid.Drag(149, 8, 169, 8);
			Assert.Equal(75, grid.Cols[1].WidthDisplay);
			Assert.Equal(1, after);
		}

		[Fact]
		public void ArrowKeysAndEnterAction()
		{
			Grid grid = new Grid();
			grid.Select(1, 1);
			grid.Key(Keys.Down);
			grid.Key(Keys.Right);
			Assert.Equal(2, grid.Row);
			Assert.Equal(2, grid.Col);
			grid.Key(Keys.Enter);
			Assert.Equal(3, grid.Row);
			grid.KeyActionEnter = KeyActionEnum.MoveAcross;
			grid.Key(Keys.Enter);
			Assert.Equal(3, grid.Col);
			grid.KeyActionEnter = KeyActionEnum.None;
			grid.Key(Keys.Enter);
			Assert.Equal(3, grid.Row);
			Assert.Equal(3, grid.Col);
			// a released key reaches the grid's KeyUp subscribers
			Keys released = Keys.None;
			grid.KeyUp += (s, e) => released = e.KeyCode;
			grid.Release(Keys.Enter);
			Assert.Equal(Keys.Enter, released);
		}

		// typing finds rows by their display text; Backspace goes back to the shorter match
		[Fact]
		public void AutoSearchFindsTypedText()
		{
			Grid grid = new Grid();
			string[] items = { "apple", "Banana", "blueberry", "cherry" };
			for (int i = 0; i < items.Length; i++)
				grid[i + 1, 1] = items[i];
			grid.AutoSearch = AutoSearchEnum.FromTop;
			grid.Select(4, 1);
			grid.Type('b');
			Assert.Equal(2, grid.Row);
			grid.Type('l');
			Assert.Equal(3, grid.Row);
			grid.Type('x');
			Assert.Equal(3, grid.Row);
			grid.Type('\b');
			Assert.Equal(2, grid.Row);
			Assert.Null(grid.Editor);
		}

		[Fact]
		public void HeaderClickSortsAndDragMovesColumn()
		{
			Grid grid = new Grid();
			grid.Rows.Count = 3;
			grid[1, 1] = "b";
			grid[2, 1] = "a";
			grid.Down(110, 8);
			grid.Up(110, 8);
			Assert.Equal("a", grid[1, 1]);

			grid[1, 2] = "x";
			grid.Drag(190, 8, 250, 8);
			Assert.Equal("x", grid[1, 3]);
		}

		// a double-click on a header edge fits the column to its text unless cancelled
		[Fact]
		public void DoubleClickEdgeAutosizes()
		{
			Grid grid = new Grid();
			grid[1, 1] = "a rather long piece of text for the column";
			grid.Down(149, 8);
			grid.Down(149, 8);
			grid.Up(149, 8);
			Assert.True(grid.Cols[1].Width > 75);
		}

		// freezing: dragging the edge after the fixed column right by one column freezes it
		[Fact]
		public void DragFrozenEdgeFreezes()
		{
			Grid grid = new Grid();
			grid.AllowFreezing = AllowFreezingEnum.Columns;
			Assert.Equal(HitTestTypeEnum.ColumnFreeze, grid.HitTest(75, 45).Type);
			grid.Drag(75, 45, 148, 45);
			Assert.Equal(1, grid.Cols.Frozen);
		}
	}
}
