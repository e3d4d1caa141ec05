using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;
using Xunit;

namespace C1.Tests
{
	public class GridViewTests
	{
		// BeforeSelChange still sees the old RowSel/ColSel and can cancel; then SelChange and
		// AfterSelChange follow
		[Fact]
		public void SelectionEventsAndCancel()
		{
			C1FlexGrid g = new C1FlexGrid();
			List<string> log = new List<string>();
			bool cancel = false;
			g.BeforeSelChange += delegate(object s, RangeEventArgs e) { log.Add("before " + g.RowSel + "," + g.ColSel); e.Cancel = cancel; };
			g.SelChange += delegate { log.Add("sel"); };
			g.AfterSelChange += delegate(object s, RangeEventArgs e) { log.Add("after " + g.RowSel + "," + g.ColSel); };

			g.Select(1, 2);
			Assert.Equal(new string[] { "before 1,1", "sel", "after 1,2" }, log.ToArray());

			log.Clear();
			cancel = true;
			g.Select(3, 3);
			Assert.Equal(new string[] { "before 1,2" }, log.ToArray());
			Assert.Equal(1, g.Row);
			Assert.Equal(2, g.Col);
		}

		// TopRow and ShowCell scroll with Before/AfterScroll; a cancelled scroll goes back
		[Fact]
		public void ScrollingEvents()
		{
			C1FlexGrid g = new C1FlexGrid();
			g.Size = new Size(200, 120);
			int before = 0, after = 0;
			bool cancel = false;
			g.BeforeScroll += delegate(object s, RangeEventArgs e) { before++; e.Cancel = cancel; };
			g.AfterScroll += delegate { after++; };

			g.TopRow = 10;
			Assert.Equal(10, g.TopRow);
			Assert.True(before > 0 && after > 0);

			g.ShowCell(40, 1);
			Assert.True(g.TopRow <= 40 && g.BottomRow >= 40);

			cancel = true;
			int top = g.TopRow;
			g.TopRow = 2;
			Assert.Equal(top, g.TopRow);
		}

		// painting draws the cells (the first paint also shows the licence message)
		[Fact]
		public void PaintDrawsCells()
		{
			using (DialogHelper.AutoDismiss())
			{
				C1FlexGrid g = new C1FlexGrid();
				g.Size = new Size(200, 120);
				g[1, 1] = "XXXX";
				g.Styles.Normal.BackColor = Color.White;
				using (Bitmap bmp = new Bitmap(200, 120))
				{
					g.DrawToBitmap(bmp, new Rectangle(0, 0, 200, 120));
					Rectangle rc = g.GetCellRect(1, 1);
					int dark = 0;
					for (int x = rc.Left; x < rc.Right; x++)
						for (int y = rc.Top; y < rc.Bottom; y++)
							if (bmp.GetPixel(x, y).GetBrightness() < 0.5f) dark++;
					Assert.True(dark > 5);
				}
			}
			Assert.Contains("About C1FlexGrid", DialogHelper.Dismissed);
		}

		// moving rows or columns in code repaints a shown grid, as a drag with the mouse does
		[Fact]
		public void MoveRepaints()
		{
			using (DialogHelper.AutoDismiss())
			using (Form f = new Form())
			{
				C1FlexGrid g = new C1FlexGrid();
				f.Controls.Add(g);
				f.Show();
				Application.DoEvents();
				int invalidated = 0;
				g.Invalidated += delegate { invalidated++; };
				g.Cols.Move(1, 3);
				Assert.True(invalidated > 0);
				invalidated = 0;
				g.Rows.Move(1, 3);
				Assert.True(invalidated > 0);
				invalidated = 0;
				g.Cols.MoveRange(1, 2, 3);
				Assert.True(invalidated > 0);
				invalidated = 0;
				g.Rows.MoveRange(1, 2, 3);
				Assert.True(invalidated > 0);
			}
		}

		// the licence check never accepts and says so once per process, however often it runs
		[Fact]
		public void LicenceMessageShownOnce()
		{
			using (DialogHelper.AutoDismiss())
			{
				C1FlexGrid g = new C1FlexGrid();
				g.SupportInfo = "a";
				g.SupportInfo = "b";
				using (Bitmap bmp = new Bitmap(50, 50))
					g.DrawToBitmap(bmp, new Rectangle(0, 0, 50, 50));
			}
			Assert.Single(DialogHelper.Dismissed.FindAll(t => t == "About C1FlexGrid"));
		}
	}
}
