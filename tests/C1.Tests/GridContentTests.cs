using System;
using System.IO;
using System.Text;
using C1.Win.C1FlexGrid;
using Xunit;

namespace C1.Tests
{
	public class GridContentTests
	{
		// typed columns coerce; a failed coercion keeps the value and reports a handled GridError
		[Fact]
		public void CellsCoerceAndClip()
		{
			C1FlexGrid g = new C1FlexGrid();
			g.SelectionMode = SelectionModeEnum.CellRange;
			g.Cols[1].DataType = typeof(int);
			Assert.True(g.SetData(1, 1, "12"));
			Assert.Equal(12, g[1, 1]);

			GridErrorEventArgs err = null;
			g.GridError += delegate(object s, GridErrorEventArgs e) { err = e; };
			Assert.False(g.SetData(1, 1, "abc"));
			Assert.True(err != null && err.Handled);
			Assert.Equal(12, g[1, 1]);

			g[1, 2] = "x";
			g[2, 1] = 3;
			g[2, 2] = "y";
			g.Select(1, 1, 2, 2);
			Assert.Equal("12\tx\r3\ty", g.Clip);
			g.Select(3, 1, 3, 2);
			g.Clip = "7\tz";
			Assert.Equal(7, g[3, 1]);
			Assert.Equal("z", g[3, 2]);

			// a format that holds braces is used as it is, not wrapped again
			g.Cols[1].Format = "[{0}]";
			Assert.Equal("[7]", g.GetDataDisplay(3, 1));
		}

		// counts grow and shrink, insert/remove shift rows, a removed column's data goes with it
		[Fact]
		public void RowsAndColumnsChange()
		{
			C1FlexGrid g = new C1FlexGrid();
			g.Rows.Count = 3;
			g[2, 1] = "last";
			g.Rows.Insert(1);
			Assert.Equal(4, g.Rows.Count);
			Assert.Equal("last", g[3, 1]);
			Assert.Equal(3, g.Rows[3].Index);
			g.Rows.Remove(1);
			Assert.Equal("last", g[2, 1]);

			g.Cols[2].Name = "b";
			g[1, "b"] = "v";
			g.Cols.Remove(1);
			Assert.Equal(1, g.Cols["b"].Index);
			Assert.Equal("v", g[1, 1]);
			g[1, 2] = "w";
			g.Cols.Count = 2;
			g.Cols.Count = 3;
			Assert.Null(g[1, 2]);

			// the cursor stays inside a shrinking grid
			g.Select(2, 2);
			g.Rows.Count = 2;
			Assert.Equal(1, g.Row);

			// a row's caption is its cell in the fixed column; with none, no data cell is written
			g.Cols.Fixed = 0;
			g[1, 0] = "data";
			g.Rows[1].Caption = "caption";
			Assert.Equal("data", g[1, 0]);
		}

		// sorting moves whole rows and keeps equal keys in their order
		[Fact]
		public void SortIsStable()
		{
			C1FlexGrid g = new C1FlexGrid();
			g.Rows.Count = 4;
			g.Cols[1].DataType = typeof(int);
			object[][] rows = { new object[] { 2, "a" }, new object[] { 1, "b" }, new object[] { 2, "c" } };
			for (int r = 0; r < 3; r++)
			{
				g[r + 1, 1] = rows[r][0];
				g[r + 1, 2] = rows[r][1];
			}
			g.Sort(SortFlags.Ascending, 1);
			Assert.Equal("b a c", g[1, 2] + " " + g[2, 2] + " " + g[3, 2]);
			g.Sort(SortFlags.Descending, 1);
			Assert.Equal("a c b", g[1, 2] + " " + g[2, 2] + " " + g[3, 2]);
		}

		// subtotal rows above each group; collapsing hides the group and can be cancelled
		[Fact]
		public void SubtotalsAndCollapse()
		{
			C1FlexGrid g = new C1FlexGrid();
			g.Rows.Count = 5;
			g.Cols.Count = 3;
			string[] groups = { "A", "A", "B", "B" };
			for (int r = 1; r <= 4; r++)
			{
				g[r, 1] = groups[r - 1];
				g[r, 2] = r;
			}
			g.Tree.Column = 1;
			g.Subtotal(AggregateEnum.Sum, 0, 1, 2, "Total {0}");

			Assert.Equal(7, g.Rows.Count);
			Assert.Equal("Total A", g[1, 1]);
			Assert.Equal(3.0, g[1, 2]);
			Assert.Equal("Total B", g[4, 1]);
			Assert.Equal(7.0, g[4, 2]);
			Node a = g.Rows[1].Node;
			Assert.Equal(4, a.GetNode(NodeTypeEnum.NextSibling).Row.Index);
			Assert.Equal(3, a.GetCellRange().BottomRow);

			string log = "";
			bool cancel = true;
			g.BeforeCollapse += delegate(object s, RowColEventArgs e) { log += "before" + e.Row + " "; e.Cancel = cancel; };
			g.AfterCollapse += delegate(object s, RowColEventArgs e) { log += "after" + e.Row; };
			a.Collapsed = true;
			Assert.False(a.Collapsed);
			cancel = false;
			a.Collapsed = true;
			Assert.Equal("before1 before1 after1", log);
			Assert.False(g.Rows[2].Visible || g.Rows[3].Visible);
			Assert.True(g.Rows[4].Visible);
			a.Collapsed = false;
			Assert.True(g.Rows[3].Visible);

			// below the data, an outer level's total goes below the inner level's total
			C1FlexGrid b = new C1FlexGrid();
			b.SubtotalPosition = SubtotalPositionEnum.BelowData;
			b.Rows.Count = 4;
			b.Cols.Count = 3;
			for (int r = 1; r <= 3; r++)
			{
				b[r, 1] = groups[r - 1];
				b[r, 2] = r;
			}
			b.Tree.Column = 1;
			b.Subtotal(AggregateEnum.Sum, 2, 1, 2, "Inner {0}");
			b.Subtotal(AggregateEnum.Sum, 1, 1, 2, "Outer {0}");
			string order = "";
			for (int r = 1; r < b.Rows.Count; r++)
				order += b[r, 1] + " ";
			Assert.Equal("A A Inner A Outer A B Inner B Outer B ", order);
		}

		// each text format saves and loads back the same cells, quotes and separators included
		[Fact]
		public void SaveLoadRoundTrip()
		{
			string path = Path.GetTempFileName();
			try
			{
				foreach (FileFormatEnum format in new FileFormatEnum[] { FileFormatEnum.TextComma, FileFormatEnum.TextTab, FileFormatEnum.TextCustom })
				{
					C1FlexGrid g = new C1FlexGrid();
					g.Rows.Count = 3;
					g.Cols.Count = 3;
					g[0, 1] = "head";
					g[1, 1] = "a,b";
					g[1, 2] = "say \"hi\"";
					g[2, 1] = "c";
					g.SaveGrid(path, format, true, Encoding.UTF8);

					C1FlexGrid g2 = new C1FlexGrid();
					g2.LoadGrid(path, format, true, Encoding.UTF8);
					Assert.Equal(3, g2.Rows.Count);
					Assert.Equal(3, g2.Cols.Count);
					Assert.Equal("head", g2[0, 1]);
					Assert.Equal("a,b", g2[1, 1]);
					Assert.Equal("say \"hi\"", g2[1, 2]);
					Assert.Equal("", g2[2, 2]);
				}
			}
			finally
			{
				File.Delete(path);
			}
		}
	}
}
