// Stand-in for Microsoft Word run through automation (CreateObject("Word.Application")) and for the two
// Word interop enums the report code names. Only the members the CYTANIX Word report calls. The document is
// kept as Word keeps it, a character stream with paragraph marks ('\r'), end-of-cell marks ('\a') and section
// breaks ('\f'), character formats and tab stops; ranges follow the insertions. When Word is made visible each
// document is written as plain text to <folder>/DocumentN.txt (folder: %OFFICE_STANDIN_DIR%, else the temp folder).
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Microsoft.Office.Interop.Word
{
	/// <summary>Colours the report sets.</summary>
	public enum WdColor { wdColorAutomatic = -16777216, wdColorRed = 255, wdColorGray40 = 10066329 }

	/// <summary>Alignments of a tab stop.</summary>
	public enum WdTabAlignment { wdAlignTabLeft = 0, wdAlignTabCenter = 1, wdAlignTabRight = 2 }
}

namespace WordStandIn
{
	/// <summary>The Word application.</summary>
	[ProgId("Word.Application")]
	public class Application
	{
		private bool m_fVisible;

		public Application() { Documents = new Documents(this); }

		public Documents Documents { get; }

		/// <summary>The current selection (set by Select).</summary>
		public Selection Selection { get; internal set; }

		/// <summary>Setting it true writes every document to its file.</summary>
		public bool Visible
		{
			get { return m_fVisible; }
			set { m_fVisible = value; if (value) foreach (Document d in Documents.m_List) d.Write(); }
		}

		public float CentimetersToPoints(float Centimeters) { return Centimeters * 72f / 2.54f; }
	}

	/// <summary>The open documents.</summary>
	public class Documents
	{
		internal readonly List<Document> m_List = new List<Document>();
		private readonly Application m_App;

		internal Documents(Application app) { m_App = app; }

		public int Count { get { return m_List.Count; } }

		public Document this[int Index] { get { return m_List[Index - 1]; } }

		public Document Add()
		{
			Document d = new Document(m_App);
			m_List.Add(d);
			return d;
		}
	}

	/// <summary>Character format of one character.</summary>
	internal class Fmt
	{
		public int Bold, Underline, Color = -16777216;
		public float Size = 10;
		public Fmt Copy() { return (Fmt)MemberwiseClone(); }
	}

	/// <summary>One character of the document; marks carry the paragraph's tab stops.</summary>
	internal class Ch
	{
		public char C;
		public Fmt F;
		public List<float[]> Tabs;
		public Table T;
	}

	/// <summary>A document.</summary>
	public class Document
	{
		internal const int LinesPerPage = 48;
		internal readonly Application m_App;
		internal readonly List<Ch> m_Chars = new List<Ch>();
		internal readonly List<PageSetup> m_Sections = new List<PageSetup> { new PageSetup() };
		private readonly List<WeakReference<Range>> m_Ranges = new List<WeakReference<Range>>();
		private string m_sPath;

		internal Document(Application app)
		{
			m_App = app;
			m_Chars.Add(new Ch { C = '\r', F = new Fmt(), Tabs = new List<float[]>() });
			app.Selection = new Selection(this, 0, 0);
		}

		internal static bool IsMark(char c) { return c == '\r' || c == '\a' || c == '\f'; }

		public Paragraphs Paragraphs { get { return new Paragraphs(this); } }

		public Sections Sections { get { return new Sections(this); } }

		public Range Content { get { return new Range(this, 0, m_Chars.Count); } }

		public Range Range(int Start, int End) { return new Range(this, Start, End); }

		internal void Track(Range r) { m_Ranges.Add(new WeakReference<Range>(r)); }

		/// <summary>Inserts text at p taking the format of the character there; ranges after p move.</summary>
		internal void Insert(int p, string text, Range self, Table table = null)
		{
			text = text.Replace("\r\n", "\r").Replace('\n', '\r');
			Ch at = m_Chars[p];
			int mark = p;
			while (!IsMark(m_Chars[mark].C)) mark++;
			List<float[]> tabs = m_Chars[mark].Tabs;
			int section = 0;
			for (int i = 0; i < p; i++) if (m_Chars[i].C == '\f') section++;
			for (int i = 0; i < text.Length; i++)
			{
				Ch ch = new Ch { C = text[i], F = at.F, T = table ?? at.T };
				if (IsMark(ch.C)) ch.Tabs = new List<float[]>(tabs);
				if (ch.C == '\f') m_Sections.Insert(section, m_Sections[section].Copy());
				m_Chars.Insert(p + i, ch);
			}
			m_Ranges.RemoveAll(w => !w.TryGetTarget(out _));
			foreach (WeakReference<Range> w in m_Ranges)
			{
				if (!w.TryGetTarget(out Range r)) continue;
				if (r.Start > p) r.Start += text.Length;
				if (r.End > p || (r == self && r.End == p)) r.End += text.Length;
			}
		}

		/// <summary>Page count: a new page after LinesPerPage paragraphs and at each section break.</summary>
		internal int PageCount()
		{
			int pages = 1, lines = 0;
			for (int i = 0; i < m_Chars.Count - 1; i++)
			{
				char c = m_Chars[i].C;
				if (c == '\f' || (IsMark(c) && ++lines == LinesPerPage)) { pages++; lines = 0; }
			}
			return pages;
		}

		/// <summary>Writes the text: paragraphs as lines, table rows as "| cell | cell |", section breaks as form feeds.</summary>
		internal void Write()
		{
			StringBuilder sb = new StringBuilder();
			int cell = 0;
			for (int i = 0; i < m_Chars.Count; i++)
			{
				Ch ch = m_Chars[i];
				if (ch.T != null && (i == 0 || m_Chars[i - 1].T != ch.T)) cell = 0;
				if (ch.T != null && cell % ch.T.m_nColumns == 0 && (i == 0 || m_Chars[i - 1].T != ch.T || m_Chars[i - 1].C == '\a')) sb.Append("| ");
				if (ch.C == '\a') sb.Append(++cell % ch.T.m_nColumns == 0 ? " |\n" : " | ");
				else if (ch.C == '\r') sb.Append(ch.T != null ? " / " : "\n");
				else if (ch.C == '\f') sb.Append("\f\n");
				else sb.Append(ch.C);
			}
			if (m_sPath == null)
			{
				string dir = Environment.GetEnvironmentVariable("OFFICE_STANDIN_DIR") ?? Path.GetTempPath();
				int n = 1;
				while (File.Exists(m_sPath = Path.Combine(dir, "Document" + n + ".txt"))) n++;
			}
			File.WriteAllText(m_sPath, sb.ToString());
		}
	}

	/// <summary>The paragraphs of a document, 1-based.</summary>
	public class Paragraphs
	{
		private readonly Document m_Doc;
		private readonly List<int> m_Marks = new List<int>();

		internal Paragraphs(Document doc)
		{
			m_Doc = doc;
			for (int i = 0; i < doc.m_Chars.Count; i++) if (Document.IsMark(doc.m_Chars[i].C)) m_Marks.Add(i);
		}

		public int Count { get { return m_Marks.Count; } }

		public Paragraph this[int Index] { get { return new Paragraph(new Range(m_Doc, Index > 1 ? m_Marks[Index - 2] + 1 : 0, m_Marks[Index - 1] + 1)); } }
	}

	public class Paragraph
	{
		internal Paragraph(Range r) { Range = r; }
		public Range Range { get; }
	}

	/// <summary>A live stretch of the document.</summary>
	public class Range
	{
		internal readonly Document m_Doc;

		internal Range(Document doc, int start, int end) { m_Doc = doc; Start = start; End = end; doc.Track(this); }

		public int Start { get; set; }
		public int End { get; set; }

		public Font Font { get { return new Font(this); } }
		public ParagraphFormat ParagraphFormat { get { return new ParagraphFormat(this); } }
		public Tables Tables { get { return new Tables(m_Doc); } }

		/// <summary>Inserts after the range; before the final mark or an end-of-cell mark when it ends with one.</summary>
		public void InsertAfter(string Text)
		{
			int p = End;
			if (p == m_Doc.m_Chars.Count || (p > Start && m_Doc.m_Chars[p - 1].C == '\a')) p--;
			m_Doc.Insert(p, Text, this);
		}

		public void InsertParagraphAfter() { InsertAfter("\r"); }

		/// <summary>Inserts a (section) break at the start of the range: a new section on a new page.</summary>
		public void InsertBreak(int Type) { m_Doc.Insert(Math.Min(Start, m_Doc.m_Chars.Count - 1), "\f", this); }

		public void Select() { m_Doc.m_App.Selection = new Selection(m_Doc, Start, End); }

		/// <summary>Lines (1 = wdStatisticLines): the paragraphs the range touches.</summary>
		public int ComputeStatistics(int Statistic)
		{
			int lines = 0;
			for (int i = Start; i < End; i++) if (Document.IsMark(m_Doc.m_Chars[i].C) || i == End - 1) lines++;
			return lines;
		}

		internal IEnumerable<Ch> Chars() { for (int i = Start; i < End; i++) yield return m_Doc.m_Chars[i]; }

		/// <summary>The marks of the paragraphs the range touches.</summary>
		internal IEnumerable<Ch> Marks()
		{
			int i = Start;
			do { while (!Document.IsMark(m_Doc.m_Chars[i].C)) i++; yield return m_Doc.m_Chars[i]; } while (++i < End);
		}
	}

	/// <summary>The Word selection.</summary>
	public class Selection : Range
	{
		internal Selection(Document doc, int start, int end) : base(doc, start, end) { }

		public Range Range { get { return new Range(m_Doc, Start, End); } }

		/// <summary>4 = wdNumberOfPagesInDocument.</summary>
		public object Information(int Type) { return m_Doc.PageCount(); }
	}

	/// <summary>Character format of a range; setting a property sets it on every character.</summary>
	public class Font
	{
		private readonly Range m_Range;
		internal Font(Range r) { m_Range = r; }

		private Fmt First { get { foreach (Ch c in m_Range.Chars()) return c.F; return new Fmt(); } }

		private void Set(Action<Fmt> set)
		{
			foreach (Ch c in m_Range.Chars()) { c.F = c.F.Copy(); set(c.F); }
		}

		public int Bold { get { return First.Bold; } set { Set(f => f.Bold = value); } }
		public int Underline { get { return First.Underline; } set { Set(f => f.Underline = value); } }
		public int Color { get { return First.Color; } set { Set(f => f.Color = value); } }
		public float Size { get { return First.Size; } set { Set(f => f.Size = value); } }
	}

	public class ParagraphFormat
	{
		internal ParagraphFormat(Range r) { TabStops = new TabStops(r); }
		public TabStops TabStops { get; }
	}

	/// <summary>Tab stops of the paragraphs of a range.</summary>
	public class TabStops
	{
		private readonly Range m_Range;
		internal TabStops(Range r) { m_Range = r; }

		public int Count { get { foreach (Ch m in m_Range.Marks()) return m.Tabs.Count; return 0; } }

		public void Add(float Position, int Alignment = 0)
		{
			foreach (Ch m in m_Range.Marks()) m.Tabs = new List<float[]>(m.Tabs) { new float[] { Position, Alignment } };
		}

		public void ClearAll() { foreach (Ch m in m_Range.Marks()) m.Tabs = new List<float[]>(); }
	}

	public class Tables
	{
		private readonly Document m_Doc;
		internal Tables(Document doc) { m_Doc = doc; }

		/// <summary>Adds an empty table at the start of the range, before its paragraph.</summary>
		public Table Add(Range Range, int NumRows, int NumColumns)
		{
			Table t = new Table(m_Doc, NumColumns);
			m_Doc.Insert(Range.Start, new string('\a', NumRows * NumColumns), Range, t);
			return t;
		}
	}

	public class Table
	{
		private readonly Document m_Doc;
		internal readonly int m_nColumns;

		internal Table(Document doc, int columns) { m_Doc = doc; m_nColumns = columns; Borders = new Borders(); }

		public Borders Borders { get; }

		public Columns Columns { get { return new Columns(m_nColumns); } }

		/// <summary>Cell (Row, Column), 1-based: its text and its end-of-cell mark.</summary>
		public Cell Cell(int Row, int Column)
		{
			int k = (Row - 1) * m_nColumns + Column - 1, start = -1;
			for (int i = 0; i < m_Doc.m_Chars.Count; i++)
			{
				if (m_Doc.m_Chars[i].T != this) continue;
				if (start < 0) start = i;
				if (m_Doc.m_Chars[i].C == '\a' && k-- == 0) return new Cell(new Range(m_Doc, start, i + 1));
				if (m_Doc.m_Chars[i].C == '\a') start = i + 1;
			}
			throw new COMException("The requested member of the collection does not exist.");
		}

		public void Select()
		{
			int start = m_Doc.m_Chars.FindIndex(c => c.T == this), end = m_Doc.m_Chars.FindLastIndex(c => c.T == this);
			m_Doc.m_App.Selection = new Selection(m_Doc, start, end + 1);
		}
	}

	public class Cell
	{
		internal Cell(Range r) { Range = r; }
		public Range Range { get; }
	}

	/// <summary>Columns of a table sharing the 16 cm text width.</summary>
	public class Columns
	{
		private readonly int m_nColumns;
		internal Columns(int columns) { m_nColumns = columns; }
		public Column this[int Index] { get { return new Column { Width = 16 * 72f / 2.54f / m_nColumns }; } }
	}

	public class Column
	{
		public float Width { get; internal set; }
	}

	/// <summary>Border settings of a table (kept, not drawn).</summary>
	public class Borders
	{
		public int InsideLineStyle { get; set; }
		public int InsideLineWidth { get; set; }
		public int OutsideLineStyle { get; set; }
		public int OutsideLineWidth { get; set; }
	}

	/// <summary>The sections of a document, 1-based.</summary>
	public class Sections
	{
		private readonly Document m_Doc;
		internal Sections(Document doc) { m_Doc = doc; }
		public int Count { get { return m_Doc.m_Sections.Count; } }
		public Section this[int Index] { get { return new Section(m_Doc.m_Sections[Index - 1]); } }
	}

	public class Section
	{
		internal Section(PageSetup p) { PageSetup = p; }
		public PageSetup PageSetup { get; }
	}

	/// <summary>Page settings of a section: Orientation 0 portrait, 1 landscape.</summary>
	public class PageSetup
	{
		public int Orientation { get; set; }
		internal PageSetup Copy() { return (PageSetup)MemberwiseClone(); }
	}
}
