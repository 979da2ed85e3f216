// Stand-in for Excel's automation objects (the COM server of ProgId Excel.Application, namespace Excel), the
// members that 372_VeldeLix's print templates call (FormPTool, Cls_SetRpt, Cls_QuatatixRpt). No COM, no window:
// a workbook is one sheet of cells (value, formula, comment), its names and page breaks, kept in memory and
// saved as XML under the file name given (SaveAs, Save), read back by Workbooks.Open. The printer: PrintOut
// appends the sheet's values to the file <workbook>.prn, a row a line (cells by tab), a form feed after each copy.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;

namespace Excel
{
    public enum XlPasteType { xlPasteAll = -4104 }
    public enum XlPasteSpecialOperation { xlPasteSpecialOperationNone = -4142 }

    public class Application
    {
        public bool DisplayAlerts = true;
        public bool Visible;
        public object CutCopyMode;
        public Workbooks Workbooks { get; }
        internal Range Clipboard;
        internal Range Selection;
        public Application() { Workbooks = new Workbooks(this); }
        public Worksheet ActiveSheet => Workbooks.Last?.Worksheets[1];
        /// <summary>The cell selected last (Select), else A1 of the active sheet.</summary>
        public Range ActiveCell => Selection != null ? Selection.Cells[1, 1] : ActiveSheet?.Range("A1");
        public void Quit() { Workbooks.Clear(); }
    }

    /// <summary>What the code creates with New Excel.ApplicationClass.</summary>
    public class ApplicationClass : Application { }

    public class Workbooks
    {
        readonly Application _app; readonly List<Workbook> _books = new List<Workbook>();
        internal Workbooks(Application app) { _app = app; }
        internal Workbook Last => _books.LastOrDefault();
        internal void Clear() { _books.Clear(); }
        public Workbook Add() { var b = new Workbook(_app, null); _books.Add(b); return b; }
        /// <summary>A workbook saved by this stand-in; any other file fails, as a damaged workbook does.</summary>
        public Workbook Open(string Filename)
        {
            var b = new Workbook(_app, System.IO.Path.GetFullPath(Filename.Replace('\\', '/')));
            b.Load(XDocument.Load(b.FullName).Root);
            _books.Add(b); return b;
        }
    }

    public delegate void WorkbookEvents_BeforeCloseEventHandler(ref bool Cancel);

    public class Workbook
    {
        internal readonly Application App;
        internal readonly Dictionary<string, Range> Names = new Dictionary<string, Range>();
        public Sheets Worksheets { get; }
        public string FullName { get; private set; }
        public event WorkbookEvents_BeforeCloseEventHandler BeforeClose;
        internal Workbook(Application app, string fullName) { App = app; FullName = fullName; Worksheets = new Sheets(new Worksheet(this)); }
        public void SaveAs(string Filename) { FullName = System.IO.Path.GetFullPath(Filename.Replace('\\', '/')); Save(); }
        public void Save()
        {
            var ws = Worksheets[1];
            var root = new XElement("workbook",
                Names.Select(n => new XElement("name", new XAttribute("n", n.Key), new XAttribute("ref", n.Value.Address))),
                ws.CellMap.Select(c => new XElement("c", new XAttribute("r", c.Key.Item1), new XAttribute("col", c.Key.Item2),
                    c.Value.Formula == null ? null : new XAttribute("f", c.Value.Formula),
                    c.Value.Value == null ? null : new XAttribute("t", c.Value.Value.GetType().FullName),
                    c.Value.Value == null ? null : new XAttribute("v", Convert.ToString(c.Value.Value, CultureInfo.InvariantCulture)),
                    c.Value.Comment == null ? null : new XAttribute("note", c.Value.Comment.Value))));
            new XDocument(root).Save(FullName);
        }
        internal void Load(XElement root)
        {
            var ws = Worksheets[1];
            foreach (var c in root.Elements("c"))
            {
                var cell = ws.Cell((int)c.Attribute("r"), (int)c.Attribute("col"));
                cell.Formula = (string)c.Attribute("f");
                if (c.Attribute("t") != null) cell.Value = Convert.ChangeType((string)c.Attribute("v"), Type.GetType((string)c.Attribute("t")), CultureInfo.InvariantCulture);
                if (c.Attribute("note") != null) cell.Comment = new Comment { Value = (string)c.Attribute("note") };
            }
            foreach (var n in root.Elements("name")) Names[(string)n.Attribute("n")] = ws.Range((string)n.Attribute("ref"));
        }
        public void Close()
        {
            bool cancel = false;
            BeforeClose?.Invoke(ref cancel);
        }
    }

    public class Sheets
    {
        readonly Worksheet _sheet;
        internal Sheets(Worksheet sheet) { _sheet = sheet; }
        public Worksheet this[object Index] => _sheet;
    }

    internal class CellData { public object Value; public string Formula; public Comment Comment; }

    public class Worksheet
    {
        internal readonly Workbook Book;
        internal readonly Dictionary<Tuple<int, int>, CellData> CellMap = new Dictionary<Tuple<int, int>, CellData>();
        public HPageBreaks HPageBreaks { get; } = new HPageBreaks();
        public PageSetup PageSetup { get; } = new PageSetup();
        internal Worksheet(Workbook book) { Book = book; }
        public Application Application => Book.App;
        internal CellData Cell(int r, int c)
        {
            var k = Tuple.Create(r, c);
            if (!CellMap.TryGetValue(k, out var d)) CellMap[k] = d = new CellData();
            return d;
        }
        /// <summary>An address (A1, A1:H40, 1:3) or a name of the workbook; else Excel's error 0x800A03EC.</summary>
        public Range Range(object Cell1)
        {
            var s = Convert.ToString(Cell1);
            if (Book.Names.TryGetValue(s, out var named)) return named;
            if (!System.Text.RegularExpressions.Regex.IsMatch(s, @"^\$?[A-Za-z]*\$?\d*(:\$?[A-Za-z]*\$?\d*)?$")) throw new System.Runtime.InteropServices.COMException("Exception from HRESULT: 0x800A03EC", unchecked((int)0x800A03EC));
            return Excel.Range.Parse(this, s, 1, 1);
        }
        public Range Cells => new Range(this, 1, 1, 65536, 256);
        public Range Rows => new Range(this, 1, 1, 65536, 256, Excel.Range.Kind.Rows);
        /// <summary>The range copied last, at the cell selected.</summary>
        public void Paste() { Application.ActiveCell.PasteSpecial(); }
        /// <summary>The sheet's values, as the header comment says.</summary>
        public void PrintOut(object Copies = null, object Collate = null)
        {
            var rows = CellMap.Where(c => c.Value.Value != null).GroupBy(c => c.Key.Item1).OrderBy(g => g.Key)
                .Select(g => string.Join("\t", Enumerable.Range(1, g.Max(c => c.Key.Item2)).Select(col =>
                    CellMap.TryGetValue(Tuple.Create(g.Key, col), out var d) ? Convert.ToString(d.Value, CultureInfo.InvariantCulture) : "")));
            for (int i = 0; i < Convert.ToInt32(Copies ?? 1); i++)
                System.IO.File.AppendAllText(Book.FullName + ".prn", string.Join("\n", rows) + "\n\f");
        }
    }

    public class HPageBreaks
    {
        public readonly List<Range> Breaks = new List<Range>();
        public Range Add(Range Before) { Breaks.Add(Before); return Before; }
    }

    public class PageSetup { public string PrintTitleRows; }
    public class Interior { public object ColorIndex; }
    public class Font { public object FontStyle; }
    public class Border { public object LineStyle, Weight, ColorIndex; }

    public class Comment
    {
        internal string Value = "";
        /// <summary>The note's text; with an argument the text is set to it first.</summary>
        public string Text(string Text = null, object Start = null, object Overwrite = null)
        {
            if (Text != null) Value = Text;
            return Value;
        }
    }

    public class Range
    {
        internal enum Kind { Cells, Rows, Columns }
        readonly Worksheet _ws; readonly int _r1, _c1, _r2, _c2; readonly Kind _kind;
        readonly Dictionary<int, Border> _borders = new Dictionary<int, Border>();
        internal Range(Worksheet ws, int r1, int c1, int r2, int c2, Kind kind = Kind.Cells)
        { _ws = ws; _r1 = r1; _c1 = c1; _r2 = r2; _c2 = c2; _kind = kind; }

        static int Col(string letters) => letters.Aggregate(0, (n, ch) => n * 26 + char.ToUpperInvariant(ch) - 'A' + 1);
        static string Letters(int col) { var s = ""; for (; col > 0; col = (col - 1) / 26) s = (char)('A' + (col - 1) % 26) + s; return s; }

        /// <summary>A1, A1:H40 (cells) or 1:3 (rows), relative to row r0, column c0.</summary>
        internal static Range Parse(Worksheet ws, string address, int r0, int c0)
        {
            var parts = address.Replace("$", "").Split(':');
            Tuple<int, int> At(string p)
            {
                var letters = new string(p.TakeWhile(char.IsLetter).ToArray());
                var digits = p.Substring(letters.Length);
                return Tuple.Create(digits == "" ? 0 : int.Parse(digits), letters == "" ? 0 : Col(letters));
            }
            var a = At(parts[0]); var b = At(parts[parts.Length - 1]);
            if (a.Item2 == 0) return new Range(ws, r0 + a.Item1 - 1, c0, r0 + b.Item1 - 1, c0 + 255, Kind.Rows);
            return new Range(ws, r0 + a.Item1 - 1, c0 + a.Item2 - 1, r0 + b.Item1 - 1, c0 + b.Item2 - 1);
        }

        public Application Application => _ws.Application;
        public int Row => _r1;
        public int Column => _c1;
        public string Address => _kind == Kind.Rows ? $"${_r1}:${_r2}" : $"${Letters(_c1)}${_r1}:${Letters(_c2)}${_r2}";
        public int Count => _kind == Kind.Rows ? _r2 - _r1 + 1 : _kind == Kind.Columns ? _c2 - _c1 + 1 : (_r2 - _r1 + 1) * (_c2 - _c1 + 1);
        public Range Rows => new Range(_ws, _r1, _c1, _r2, _c2, Kind.Rows);
        public Range Columns => new Range(_ws, _r1, _c1, _r2, _c2, Kind.Columns);
        public Range Cells => new Range(_ws, _r1, _c1, _r2, _c2);
        internal Range Sub(object Cell1) => Parse(_ws, Convert.ToString(Cell1), _r1, _c1);

        /// <summary>Rows: a row number or "n:m"; else the cell at (row, column) from the top left.</summary>
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                if (_kind == Kind.Rows)
                {
                    var s = Convert.ToString(RowIndex);
                    return s.Contains(":") ? Parse(_ws, s, _r1, _c1) : new Range(_ws, _r1 + int.Parse(s) - 1, _c1, _r1 + int.Parse(s) - 1, _c2, Kind.Rows);
                }
                int r = _r1 + Convert.ToInt32(RowIndex) - 1, c = _c1 + Convert.ToInt32(ColumnIndex ?? 1) - 1;
                return new Range(_ws, r, c, r, c);
            }
        }

        public string Name
        {
            get => _ws.Book.Names.FirstOrDefault(n => n.Value.Address == Address).Key;
            set => _ws.Book.Names[value] = this;
        }

        IEnumerable<CellData> Each() { for (int r = _r1; r <= _r2; r++) for (int c = _c1; c <= _c2; c++) yield return _ws.Cell(r, c); }
        CellData First => _ws.Cell(_r1, _c1);

        public object Value { get => First.Value; set { foreach (var d in Each()) { d.Value = value; d.Formula = null; } } }
        /// <summary>Set from a two-dimensional array: one element a cell, from the top left.</summary>
        public object Value2
        {
            get => Value;
            set
            {
                if (!(value is Array a) || a.Rank != 2) { Value = value; return; }
                for (int i = 0; i <= a.GetUpperBound(0) - a.GetLowerBound(0) && _r1 + i <= _r2; i++)
                    for (int j = 0; j <= a.GetUpperBound(1) - a.GetLowerBound(1) && _c1 + j <= _c2; j++)
                    {
                        var d = _ws.Cell(_r1 + i, _c1 + j);
                        d.Value = a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j); d.Formula = null;
                    }
            }
        }
        public void ClearContents() { foreach (var k in _ws.CellMap.Keys.Where(k => k.Item1 >= _r1 && k.Item1 <= _r2 && k.Item2 >= _c1 && k.Item2 <= _c2)) { _ws.CellMap[k].Value = null; _ws.CellMap[k].Formula = null; } }
        /// <summary>One cell: its formula or value as text; several: a 1-based array of them.</summary>
        public object Formula
        {
            get
            {
                string F(CellData d) => d.Formula ?? Convert.ToString(d.Value, CultureInfo.InvariantCulture) ?? "";
                if (_r1 == _r2 && _c1 == _c2) return F(First);
                var a = Array.CreateInstance(typeof(object), new[] { _r2 - _r1 + 1, _c2 - _c1 + 1 }, new[] { 1, 1 });
                for (int r = _r1; r <= _r2; r++) for (int c = _c1; c <= _c2; c++) a.SetValue(F(_ws.Cell(r, c)), r - _r1 + 1, c - _c1 + 1);
                return a;
            }
            set { foreach (var d in Each()) { d.Formula = Convert.ToString(value); d.Value = null; } }
        }
        public Comment Comment => First.Comment;
        public Comment AddComment(string Text = null) { First.Comment = new Comment(); First.Comment.Text(Text); return First.Comment; }
        public void ClearComments() { foreach (var k in _ws.CellMap.Keys.Where(k => k.Item1 >= _r1 && k.Item1 <= _r2 && k.Item2 >= _c1 && k.Item2 <= _c2)) _ws.CellMap[k].Comment = null; }

        public Interior Interior { get; } = new Interior();
        public Font Font { get; } = new Font();
        public object WrapText;
        public object RowHeight;
        public Border Borders(int Index) { if (!_borders.TryGetValue(Index, out var b)) _borders[Index] = b = new Border(); return b; }

        public object Select() { Application.Selection = this; return true; }
        public object Copy() { Application.Clipboard = this; return true; }
        /// <summary>The cells copied last (values, formulas, notes) put here, from this range's top left.</summary>
        public object PasteSpecial(XlPasteType Paste = XlPasteType.xlPasteAll, XlPasteSpecialOperation Operation = XlPasteSpecialOperation.xlPasteSpecialOperationNone)
        {
            var src = Application.Clipboard;
            if (src == null) return false;
            var copy = new List<Tuple<int, int, CellData>>();
            for (int r = src._r1; r <= src._r2; r++)
                for (int c = src._c1; c <= src._c2; c++)
                    if (src._ws.CellMap.TryGetValue(Tuple.Create(r, c), out var d))
                        copy.Add(Tuple.Create(r - src._r1, c - src._c1, d));
            foreach (var t in copy)
            {
                var d = _ws.Cell(_r1 + t.Item1, src._c1 + t.Item2);
                d.Value = t.Item3.Value; d.Formula = t.Item3.Formula;
                d.Comment = t.Item3.Comment == null ? null : new Comment { Value = t.Item3.Comment.Value };
            }
            return true;
        }
    }
}

/// <summary>Range.Range (an address relative to the range), which C# can't declare on Range itself; in the
/// global namespace so that VB finds it without an import.</summary>
public static class ExcelRangeExtensions
{
    public static Excel.Range Range(this Excel.Range range, object Cell1) => range.Sub(Cell1);
}
