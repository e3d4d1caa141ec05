using System;
using System.Collections;
using System.IO;
using System.Text;
using C1.Win.C1FlexGrid.Util;

namespace C1.Win.C1FlexGrid
{
	//------------------------------------------------------------------------------
	/// <summary>
	/// Saves and loads grid contents as delimited text, one row per line: TextComma uses ',' (and
	/// quotes values that need it), TextTab a tab and TextCustom the first ClipSeparators
	/// character.
	/// </summary>
	internal class GridSaveLoad
	{
		const char QUOTE = '"';

		//------------------------------------------------------------------------------
		internal static void SaveGrid(C1FlexGridBase grid, string fileName, FileFormatEnum format, bool fixedCells, Encoding encoding)
		{
			char sep = GetSeparator(grid, format);
			int r0 = fixedCells ? 0 : grid.Rows.Fixed;
			int c0 = fixedCells ? 0 : grid.Cols.Fixed;
			using (StreamWriter sw = new StreamWriter(fileName, false, encoding))
			{
				for (int r = r0; r < grid.Rows.Count; r++)
				{
					StringBuilder sb = new StringBuilder();
					for (int c = c0; c < grid.Cols.Count; c++)
					{
						if (c > c0) sb.Append(sep);
						string s = Types.ToString(grid.GetData(r, c));
						if (format == FileFormatEnum.TextComma && s.IndexOfAny(new char[] {sep, QUOTE, '\r', '\n'}) > -1)
							s = QUOTE + s.Replace("\"", "\"\"") + QUOTE;
						sb.Append(s);
					}
					sw.WriteLine(sb.ToString());
				}
			}
		}
		//------------------------------------------------------------------------------
		/// <summary>
		/// Sizes the grid to the file (keeping the fixed rows and columns when the file has no
		/// fixed cells) and stores each value, converted to the column's type.
		/// </summary>
		internal static void LoadGrid(C1FlexGridBase grid, string fileName, FileFormatEnum format, bool fixedCells, Encoding encoding)
		{
			char sep = GetSeparator(grid, format);
			ArrayList rows = new ArrayList();
			int cols = 0;
			using (StreamReader sr = new StreamReader(fileName, encoding))
			{
				for (string line = sr.ReadLine(); line != null; line = sr.ReadLine())
				{
					string[] fields = Split(line, sep, format == FileFormatEnum.TextComma);
					cols = Math.Max(cols, fields.Length);
					rows.Add(fields);
				}
			}

			int r0 = fixedCells ? 0 : grid.Rows.Fixed;
			int c0 = fixedCells ? 0 : grid.Cols.Fixed;
			bool redraw = grid.Redraw;
			grid.Redraw = false;
			try
			{
				grid.Rows.Count = r0 + rows.Count;
				grid.Cols.Count = c0 + cols;
				for (int r = 0; r < rows.Count; r++)
				{
					string[] fields = (string[])rows[r];
					for (int c = 0; c < cols; c++)
						grid.SetData(r0 + r, c0 + c, c < fields.Length ? fields[c] : null);
				}
			}
			finally
			{
				grid.Redraw = redraw;
			}
			if (grid.AutoResize)
				grid.AutoSizeCols();
		}
		//------------------------------------------------------------------------------
		static char GetSeparator(C1FlexGridBase grid, FileFormatEnum format)
		{
			switch (format)
			{
				case FileFormatEnum.TextComma:	return ',';
				case FileFormatEnum.TextTab:	return '\t';
			}
			return grid.ClipSeparators[0];
		}
		// splits a line; with quotes, "a,b" is one field and "" inside quotes is one quote
		static string[] Split(string line, char sep, bool quotes)
		{
			if (!quotes)
				return line.Split(sep);
			ArrayList list = new ArrayList();
			StringBuilder sb = new StringBuilder();
			bool quoted = false;
			for (int i = 0; i < line.Length; i++)
			{
				char ch = line[i];
				if (ch == QUOTE && quoted && i + 1 < line.Length && line[i + 1] == QUOTE)
				{
					sb.Append(QUOTE);
					i++;
				}
				else if (ch == QUOTE)
					quoted = !quoted;
				else if (ch == sep && !quoted)
				{
					list.Add(sb.ToString());
					sb.Length = 0;
				}
				else
					sb.Append(ch);
			}
			list.Add(sb.ToString());
			return (string[])list.ToArray(typeof(string));
		}
	}
}
