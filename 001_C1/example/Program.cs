using System;
using System.IO;
using System.Windows.Forms;
using C1.Win.C1FlexGrid;

namespace C1FlexGridExample
{
	/// <summary>
	/// Puts a C1FlexGrid on a form, loads a comma-separated text file into it and shows it.
	/// Usage: mono Example.exe [file.csv]   (default: planets.csv beside the program)
	/// </summary>
	static class Program
	{
		[STAThread]
		static void Main(string[] args)
		{
			string file = args.Length > 0 ? args[0] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "planets.csv");
			C1FlexGrid grid = new C1FlexGrid();
			grid.Dock = DockStyle.Fill;
			grid.LoadGrid(file, FileFormatEnum.TextComma, true);

			Form form = new Form();
			form.Text = "C1FlexGrid example - " + Path.GetFileName(file);
			form.ClientSize = new System.Drawing.Size(240, 200);
			form.Controls.Add(grid);
			Application.Run(form);
		}
	}
}
