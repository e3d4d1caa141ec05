using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using Xunit;

namespace C1.Tests
{
	public class EditingTests
	{
		// text box: ValidateEdit can keep the editor open, a commit stores the text and raises AfterEdit
		[Fact]
		public void TextEditValidatesThenCommits()
		{
			C1FlexGrid grid = new C1FlexGrid();
			grid[1, 1] = "a";
			int after = 0;
			grid.ValidateEdit += (s, e) => e.Cancel = grid.Editor.Text == "bad";
			grid.AfterEdit += (s, e) => after++;

			Assert.True(grid.StartEditing(1, 1));
			Assert.IsAssignableFrom<TextBox>(grid.Editor);
			Assert.Equal("a", grid.Editor.Text);
			grid.Editor.Text = "bad";
			Assert.False(grid.FinishEditing());
			Assert.NotNull(grid.Editor);
			Assert.Equal("a", grid[1, 1]);

			grid.Editor.Text = "good";
			Assert.True(grid.FinishEditing());
			Assert.Null(grid.Editor);
			Assert.Equal("good", grid[1, 1]);
			Assert.Equal(1, after);
		}

		// cancelling drops the typed text and raises no AfterEdit
		[Fact]
		public void CancelKeepsValue()
		{
			C1FlexGrid grid = new C1FlexGrid();
			grid[1, 1] = "a";
			grid.AfterEdit += (s, e) => Assert.True(false);
			grid.StartEditing(1, 1, 'x');
			Assert.Equal("x", grid.Editor.Text);
			Assert.True(grid.FinishEditing(true));
			Assert.Equal("a", grid[1, 1]);
		}

		// a combo list gives a drop-down list of its items
		[Fact]
		public void ComboListPicksItem()
		{
			C1FlexGrid grid = new C1FlexGrid();
			grid.Cols[1].ComboList = "x|y|z";
			grid[1, 1] = "y";
			Assert.True(grid.StartEditing(1, 1));
			ComboBox cb = Assert.IsAssignableFrom<ComboBox>(grid.Editor);
			Assert.Equal(ComboBoxStyle.DropDownList, cb.DropDownStyle);
			Assert.Equal(1, cb.SelectedIndex);
			cb.SelectedIndex = 2;
			Assert.True(grid.FinishEditing());
			Assert.Equal("z", grid[1, 1]);
		}

		// an incomplete mask fails validation; a complete one is stored with its literals
		[Fact]
		public void EditMaskNeedsCompleteText()
		{
			C1FlexGrid grid = new C1FlexGrid();
			grid.Cols[1].EditMask = "00-00";
			Assert.True(grid.StartEditing(1, 1, '1'));
			Assert.Equal("1_-__", grid.Editor.Text);
			Assert.False(grid.FinishEditing());
			grid.Editor.Text = "1234";
			Assert.Equal("12-34", grid.Editor.Text);
			Assert.True(grid.FinishEditing());
			Assert.Equal("12-34", grid[1, 1]);
		}

		// space toggles a bool cell's check box through ValidateEdit (which sees the new state)
		[Fact]
		public void SpaceTogglesCheckBox()
		{
			C1FlexGrid grid = new C1FlexGrid();
			grid.Cols[1].DataType = typeof(bool);
			grid[1, 1] = false;
			CheckEnum seen = CheckEnum.None;
			grid.ValidateEdit += (s, e) => seen = e.Checkbox;
			Assert.True(grid.StartEditing(1, 1, ' '));
			Assert.Null(grid.Editor);
			Assert.Equal(true, grid[1, 1]);
			Assert.Equal(CheckEnum.Checked, seen);
		}
	}
}
