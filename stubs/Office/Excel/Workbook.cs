// Stand-in for Microsoft Excel run through automation (CreateObject("Excel.Application")): workbooks of
// worksheets of cell values, only the members the CYTANIX Excel export calls. When Excel is made visible each
// workbook is written as plain text to <folder>/BookN.txt (folder: %OFFICE_STANDIN_DIR%, else the temp folder):
// per sheet a line "[name]" and then its rows, cells separated by tabs.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

namespace ExcelStandIn
{
	/// <summary>The Excel application.</summary>
	[ProgId("Excel.Application")]
	public class Application
	{
		private bool m_fVisible;

		public Workbooks Workbooks { get; } = new Workbooks();

		/// <summary>Setting it true writes every workbook to its file.</summary>
		public bool Visible
		{
			get { return m_fVisible; }
			set { m_fVisible = value; if (value) foreach (Workbook w in Workbooks.m_List) w.Write(); }
		}
	}

	/// <summary>The open workbooks, 1-based.</summary>
	public class Workbooks
	{
		internal readonly List<Workbook> m_List = new List<Workbook>();

		public int Count { get { return m_List.Count; } }

		public Workbook this[int Index] { get { return m_List[Index - 1]; } }

		/// <summary>A new workbook with one empty sheet.</summary>
		public Workbook Add()
		{
			Workbook w = new Workbook();
			m_List.Add(w);
			return w;
		}
	}

	/// <summary>A workbook.</summary>
	public class Workbook
	{
		private string m_sPath;

		internal Workbook() { Worksheets.Add(); }

		public Sheets Worksheets { get; } = new Sheets();

		internal void Write()
		{
			StringBuilder sb = new StringBuilder();
			foreach (Worksheet s in Worksheets.m_List)
			{
				sb.Append('[').Append(s.Name).Append("]\n");
				int rows = s.m_Cells.Keys.Select(k => k.Item1).DefaultIfEmpty().Max();
				for (int r = 1; r <= rows; r++)
				{
					int cols = s.m_Cells.Keys.Where(k => k.Item1 == r).Select(k => k.Item2).DefaultIfEmpty().Max();
					for (int c = 1; c <= cols; c++)
					{
						object v;
						sb.Append(c > 1 ? "\t" : "").Append(s.m_Cells.TryGetValue(Tuple.Create(r, c), out v) ? v : "");
					}
					sb.Append('\n');
				}
			}
			if (m_sPath == null)
			{
				string dir = Environment.GetEnvironmentVariable("OFFICE_STANDIN_DIR") ?? Path.GetTempPath();
				int n = 1;
				while (File.Exists(m_sPath = Path.Combine(dir, "Book" + n + ".txt"))) n++;
			}
			File.WriteAllText(m_sPath, sb.ToString());
		}
	}

	/// <summary>The sheets of a workbook, 1-based.</summary>
	public class Sheets
	{
		internal readonly List<Worksheet> m_List = new List<Worksheet>();

		public int Count { get { return m_List.Count; } }

		public Worksheet this[int Index] { get { return m_List[Index - 1]; } }

		/// <summary>A new sheet after the last one, named SheetN.</summary>
		public Worksheet Add()
		{
			Worksheet s = new Worksheet { Name = "Sheet" + (m_List.Count + 1) };
			m_List.Add(s);
			return s;
		}
	}

	/// <summary>A worksheet: its name and cell values.</summary>
	public class Worksheet
	{
		internal readonly Dictionary<Tuple<int, int>, object> m_Cells = new Dictionary<Tuple<int, int>, object>();

		public Worksheet() { Cells = new Range(this, 0, 0); }

		public string Name { get; set; }

		/// <summary>All cells; Cells[Row, Column] is one cell.</summary>
		public Range Cells { get; }
	}

	/// <summary>A cell (or all cells, row 0).</summary>
	public class Range
	{
		private readonly Worksheet m_Sheet;
		private readonly Tuple<int, int> m_Key;

		internal Range(Worksheet sheet, int row, int column) { m_Sheet = sheet; m_Key = Tuple.Create(row, column); }

		public Range this[int Row, int Column] { get { return new Range(m_Sheet, Row, Column); } }

		public object Value
		{
			get { object v; return m_Sheet.m_Cells.TryGetValue(m_Key, out v) ? v : null; }
			set { m_Sheet.m_Cells[m_Key] = value; }
		}
	}
}
