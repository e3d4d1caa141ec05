using System.Collections;
using System.Data;
using C1.Win.C1FlexGrid;
using Xunit;

namespace C1.Tests
{
	public class DataBindingTests
	{
		public class Stats
		{
			public Stats(string make, string model) { this.make = make; this.model = model; }
			public string make { get; set; }
			public string model { get; set; }
		}

		static DataTable Table()
		{
			DataTable t = new DataTable("T");
			t.Columns.Add("Name");
			t.Columns.Add("Value", typeof(int));
			t.Rows.Add("b", 1);
			t.Rows.Add("a", 2);
			return t;
		}

		// a table's columns follow the fixed column; writes are coerced into the row
		[Fact]
		public void BindsDataTable()
		{
			C1FlexGrid grid = new C1FlexGrid();
			DataTable t = Table();
			grid.DataSource = t;
			Assert.Equal(3, grid.Rows.Count);
			Assert.Equal(3, grid.Cols.Count);
			Assert.Equal("Value", grid.Cols[2].Name);
			Assert.Equal("Value", grid[0, 2]);
			Assert.Equal("a", grid[2, 1]);
			Assert.True(grid.SetData(1, 2, "7"));
			Assert.Equal(7, t.Rows[0]["Value"]);
			Assert.False(grid.SetData(1, 2, "x"));
		}

		// the program's ArrayList of objects: column 1 make, column 2 model, written through
		[Fact]
		public void BindsObjectListAndWritesThrough()
		{
			C1FlexGrid grid = new C1FlexGrid();
			ArrayList list = new ArrayList();
			list.Add(new Stats("0", "5"));
			list.Add(new Stats("1", "6"));
			grid.DataSource = list;
			Assert.Equal(3, grid.Rows.Count);
			Assert.Equal("make", grid.Cols[1].Name);
			Assert.Equal("6", grid[2, 2]);
			grid.SetData(1, 2, "9");
			Assert.Equal("9", ((Stats)list[0]).model);

			// unbind, grow the list, bind again: the rows follow the list
			grid.DataSource = null;
			Assert.Null(grid[1, 2]);
			list.Add(new Stats("2", "0"));
			grid.DataSource = list;
			Assert.Equal(4, grid.Rows.Count);
			Assert.Equal("2", grid[3, 1]);
		}

		// sorting a bound grid sorts the data view and shows its order
		[Fact]
		public void SortsBoundView()
		{
			C1FlexGrid grid = new C1FlexGrid();
			DataTable t = Table();
			grid.SetDataBinding(t, "");
			grid.Sort(SortFlags.Ascending, 1);
			Assert.Equal("[Name] ASC", t.DefaultView.Sort);
			Assert.Equal("a", grid[1, 1]);
			Assert.Equal(2, grid[1, 2]);
		}
	}
}
