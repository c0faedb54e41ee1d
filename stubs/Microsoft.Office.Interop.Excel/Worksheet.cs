// Stands in for the Worksheet and Range objects of Microsoft.Office.Interop.Excel (Excel COM server, not to be had
// under Mono): a worksheet keeps cell values and formats in memory. A format set on whole columns, whole rows or
// the whole sheet is kept there; the latest format set wins where they meet, as in Excel.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    // A stamped value: the stamp orders formats set on the cell, its row, its column and the sheet.
    internal class Stamped
    {
        public long Seq;
        public object Value;
    }

    internal class Formats : Dictionary<string, Stamped> { }

    public class Worksheet : ISheet
    {
        internal const int MaxRows = 1048576, MaxCols = 16384;

        internal readonly Dictionary<long, object> values = new Dictionary<long, object>();
        internal readonly Dictionary<long, Formats> cellFormats = new Dictionary<long, Formats>();
        internal readonly Dictionary<int, Formats> rowFormats = new Dictionary<int, Formats>();
        internal readonly Dictionary<int, Formats> colFormats = new Dictionary<int, Formats>();
        internal readonly Formats sheetFormats = new Formats();
        internal readonly Dictionary<int, double> columnWidths = new Dictionary<int, double>();
        internal readonly HashSet<int> hiddenColumns = new HashSet<int>();
        internal readonly List<int[]> merged = new List<int[]>();
        private long seq;

        internal Worksheet(Workbook wb, string name)
        {
            Parent = wb;
            Name = name;
            Selection = new Range(this, 1, 1, 1, 1);
        }

        internal static long Key(int r, int c) { return ((long)r << 16) | (uint)c; }

        public Workbook Parent { get; private set; }

        public Application Application { get { return Parent.Application; } }

        public string Name { get; set; }

        public object Visible { get; set; } = true;

        internal Range Selection { get; set; }

        public void Select(object Replace = null) { Parent.Activate(this); }

        public void Activate() { Parent.Activate(this); }

        public Range Cells(object RowIndex = null, object ColumnIndex = null)
        {
            if (RowIndex == null) return new Range(this, 1, 1, MaxRows, MaxCols);
            // With one argument Excel counts cells across the rows to reach the nth cell, while
            // here the missing column index converts to 0, so the range lies in column 0.
            int r = Convert.ToInt32(RowIndex), c = Convert.ToInt32(ColumnIndex);
            return new Range(this, r, c, r, c);
        }

        public Range Range(object Cell1, object Cell2 = null)
        {
            Range a = Cell1 as Range ?? Parse(Convert.ToString(Cell1));
            if (Cell2 == null) return a;
            Range b = Cell2 as Range ?? Parse(Convert.ToString(Cell2));
            return new Range(this, Math.Min(a.r1, b.r1), Math.Min(a.c1, b.c1), Math.Max(a.r2, b.r2), Math.Max(a.c2, b.c2));
        }

        // "A:K", "K" or a column number.
        public Range Columns(object ColumnIndex = null)
        {
            if (ColumnIndex == null) return new Range(this, 1, 1, MaxRows, MaxCols);
            if (!(ColumnIndex is string)) return new Range(this, 1, Convert.ToInt32(ColumnIndex), MaxRows, Convert.ToInt32(ColumnIndex));
            string s = (string)ColumnIndex;
            return Parse(s.Contains(":") ? s : s + ":" + s);
        }

        // "2:7" or a row number.
        public Range Rows(object RowIndex = null)
        {
            if (RowIndex == null) return new Range(this, 1, 1, MaxRows, MaxCols, true);
            string s = Convert.ToString(RowIndex, CultureInfo.InvariantCulture);
            return Parse(s.Contains(":") ? s : s + ":" + s).Rows();
        }

        // An A1-style address: "B2", "A1:K1", "A:K" (whole columns), "2:7" (whole rows).
        private Range Parse(string address)
        {
            string[] parts = address.Replace("$", "").Split(':');
            int[] p1 = Ref(parts[0]), p2 = Ref(parts.Length > 1 ? parts[1] : parts[0]);
            int ra = p1[0], ca = p1[1], rb = p2[0], cb = p2[1];
            if (ra == 0) { ra = 1; rb = MaxRows; }
            if (ca == 0) { ca = 1; cb = MaxCols; }
            return new Range(this, ra, ca, rb, cb);
        }

        private static int[] Ref(string a)
        {
            Match m = Regex.Match(a.Trim(), "^([A-Za-z]*)([0-9]*)$");
            // An address Excel rejects raises ArgumentException here, where Excel raises a
            // COMException, and letters or row numbers past the sheet's limits are not rejected
            // here.
            if (!m.Success) throw new ArgumentException("Invalid cell reference: " + a);
            int c = 0;
            foreach (char ch in m.Groups[1].Value.ToUpperInvariant()) c = c * 26 + ch - 'A' + 1;
            int r = m.Groups[2].Value.Length > 0 ? int.Parse(m.Groups[2].Value) : 0;
            return new[] { r, c };
        }

        internal object GetValue(int r, int c)
        {
            return values.TryGetValue(Key(r, c), out object v) ? v : null;
        }

        // As typed into Excel, a text that reads as a number is kept as a number.
        internal void SetValue(int r, int c, object v)
        {
            string s = v as string;
            if (s != null && double.TryParse(s, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out double d))
                v = d;
            if (v == null || v is string && (string)v == "") values.Remove(Key(r, c));
            else values[Key(r, c)] = v;
        }

        private static void Put(Dictionary<int, Formats> d, int i, string key, Stamped st)
        {
            if (!d.TryGetValue(i, out Formats f)) d[i] = f = new Formats();
            f[key] = st;
        }

        internal void SetFormat(int r1, int c1, int r2, int c2, string key, object v)
        {
            Stamped st = new Stamped { Seq = ++seq, Value = v };
            bool allRows = r1 <= 1 && r2 >= MaxRows, allCols = c1 <= 1 && c2 >= MaxCols;
            if (allRows && allCols) sheetFormats[key] = st;
            else if (allRows) for (int c = c1; c <= c2; c++) Put(colFormats, c, key, st);
            else if (allCols) for (int r = r1; r <= r2; r++) Put(rowFormats, r, key, st);
            else
                for (int r = r1; r <= r2; r++)
                    for (int c = c1; c <= c2; c++)
                    {
                        if (!cellFormats.TryGetValue(Key(r, c), out Formats f)) cellFormats[Key(r, c)] = f = new Formats();
                        f[key] = st;
                    }
        }

        // The latest of the formats set on the cell, its row, its column and the sheet; r or c 0 leaves that level out.
        internal Stamped GetStamped(int r, int c, string key)
        {
            Stamped best = null;
            foreach (Formats f in new[] {
                cellFormats.TryGetValue(Key(r, c), out Formats a) ? a : null, rowFormats.TryGetValue(r, out Formats b) ? b : null,
                colFormats.TryGetValue(c, out Formats d) ? d : null, sheetFormats })
                if (f != null && f.TryGetValue(key, out Stamped st) && (best == null || st.Seq > best.Seq)) best = st;
            return best;
        }

        internal object GetFormat(int r, int c, string key)
        {
            Stamped st = GetStamped(r, c, key);
            return st == null ? null : st.Value;
        }

        // Merging drops the merged areas it overlaps, so the new area is merged whole; unmerging drops them only.
        internal void Merge(Range rg, bool merge)
        {
            merged.RemoveAll(m => m[0] <= rg.r2 && rg.r1 <= m[2] && m[1] <= rg.c2 && rg.c1 <= m[3]);
            // Merging keeps every cell's value here, while Excel keeps only the value of the
            // top-left cell.
            if (merge && (rg.r1 != rg.r2 || rg.c1 != rg.c2)) merged.Add(new[] { rg.r1, rg.c1, rg.r2, rg.c2 });
        }

        // Width from the longest line of text in each column within rows r1..r2 (merged cells left out), in
        // characters of the standard font, like Excel's AutoFit; hidden columns stay hidden.
        internal void AutoFitColumns(int r1, int c1, int r2, int c2)
        {
            Dictionary<int, double> widths = new Dictionary<int, double>();
            foreach (KeyValuePair<long, object> kv in values)
            {
                int r = (int)(kv.Key >> 16), c = (int)(kv.Key & 0xFFFF);
                if (c < c1 || c > c2 || r < r1 || r > r2 || merged.Any(m => m[0] <= r && r <= m[2] && m[1] <= c && c <= m[3])) continue;
                string text = Writer.Display(kv.Value, Convert.ToString(GetFormat(r, c, "NumberFormat")));
                double size = Convert.ToDouble(GetFormat(r, c, "Font.Size") ?? 10.0);
                double w = text.Split('\n').Max(l => l.Length) * size / 10.0 + 1;
                if (!widths.TryGetValue(c, out double old) || w > old) widths[c] = w;
            }
            for (int c = c1; c <= c2; c++)
            {
                if (hiddenColumns.Contains(c)) continue;
                if (widths.TryGetValue(c, out double w)) columnWidths[c] = w;
                else columnWidths.Remove(c);
            }
        }
    }

    internal interface IFormatTarget
    {
        object GetFormat(string key);
        void SetFormat(string key, object value);
    }

    // The formats of a chart element: kept as they are set.
    internal class FormatBag : Dictionary<string, object>, IFormatTarget
    {
        public object GetFormat(string key) { return TryGetValue(key, out object v) ? v : null; }

        public void SetFormat(string key, object value) { this[key] = value; }
    }

    // A rectangular block of cells r1..r2 x c1..c2 (1-based); whole columns and rows run to the sheet's limits.
    public class Range : IFormatTarget, IEnumerable
    {
        internal readonly Worksheet ws;
        internal readonly int r1, c1, r2, c2;
        private readonly bool rows;

        // rows: the range stands for its rows (Rows), not its columns, as to AutoFit.
        internal Range(Worksheet ws, int r1, int c1, int r2, int c2, bool rows = false)
        {
            this.ws = ws;
            this.r1 = r1; this.c1 = c1; this.r2 = r2; this.c2 = c2;
            this.rows = rows;
        }

        private bool WholeColumns { get { return r1 <= 1 && r2 >= Worksheet.MaxRows; } }

        public Worksheet Worksheet { get { return ws; } }

        public object Value
        {
            // Only the top-left cell's value is read, while for a block of cells Excel returns a
            // two-dimensional array.
            get { return ws.GetValue(r1, c1); }
            set
            {
                for (int r = r1; r <= r2; r++)
                    for (int c = c1; c <= c2; c++) ws.SetValue(r, c, value);
            }
        }

        public object NumberFormat { get { return GetFormat("NumberFormat"); } set { SetFormat("NumberFormat", value); } }

        public object HorizontalAlignment { get { return GetFormat("HorizontalAlignment"); } set { SetFormat("HorizontalAlignment", value); } }

        public object VerticalAlignment { get { return GetFormat("VerticalAlignment"); } set { SetFormat("VerticalAlignment", value); } }

        public object WrapText { get { return GetFormat("WrapText"); } set { SetFormat("WrapText", value); } }

        public object Orientation { get { return GetFormat("Orientation"); } set { SetFormat("Orientation", value); } }

        public object ShrinkToFit { get { return GetFormat("ShrinkToFit"); } set { SetFormat("ShrinkToFit", value); } }

        public object MergeCells
        {
            // True only when the range is exactly one merged area, while Excel also gives true for
            // a range lying wholly in merged cells and null for a mix of merged and unmerged
            // cells.
            get { return ws.merged.Any(m => m[0] == r1 && m[1] == c1 && m[2] == r2 && m[3] == c2); }
            set { ws.Merge(this, Convert.ToBoolean(value)); }
        }

        // In characters of the standard font; 0 hides the column.
        public object ColumnWidth
        {
            get
            {
                // Only the first column is read, while Excel gives null when the columns of the
                // range differ in width.
                if (ws.hiddenColumns.Contains(c1)) return 0.0;
                return ws.columnWidths.TryGetValue(c1, out double w) ? w : 8.43;
            }
            set
            {
                double w = Convert.ToDouble(value);
                for (int c = c1; c <= c2; c++)
                {
                    ws.columnWidths[c] = w;
                    if (w == 0) ws.hiddenColumns.Add(c); else ws.hiddenColumns.Remove(c);
                }
            }
        }

        public object Hidden
        {
            get { return ws.hiddenColumns.Contains(c1); }
            set
            {
                // Only columns are hidden, even for a range taken from Rows, where Excel hides the
                // rows instead.
                for (int c = c1; c <= c2; c++)
                    if (Convert.ToBoolean(value)) ws.hiddenColumns.Add(c); else ws.hiddenColumns.Remove(c);
            }
        }

        public Range EntireColumn { get { return new Range(ws, 1, c1, Worksheet.MaxRows, c2); } }

        public Font Font { get { return new Font(this); } }

        public Interior Interior { get { return new Interior(this); } }

        public Borders Borders { get { return new Borders(this); } }

        public Range Columns(object ColumnIndex = null)
        {
            int c = ColumnIndex == null ? 0 : c1 + Convert.ToInt32(ColumnIndex) - 1;
            return ColumnIndex == null ? new Range(ws, r1, c1, r2, c2) : new Range(ws, r1, c, r2, c);
        }

        public Range Rows(object RowIndex = null)
        {
            int r = RowIndex == null ? 0 : r1 + Convert.ToInt32(RowIndex) - 1;
            return RowIndex == null ? new Range(ws, r1, c1, r2, c2, true) : new Range(ws, r, c1, r, c2, true);
        }

        // Columns fit the widest text of their cells in the range; rows keep no height here, so that Excel sizes
        // them to their text when it opens the file.
        public object AutoFit()
        {
            if (!rows) ws.AutoFitColumns(r1, c1, r2, c2);
            return true;
        }

        public object Select()
        {
            ws.Activate();
            ws.Selection = this;
            return true;
        }

        public object Activate() { return Select(); }

        public object Copy(object Destination = null)
        {
            Range d = Destination as Range;
            // Only values are copied, and without a destination nothing happens, while Excel
            // copies formats too and puts the range on the clipboard.
            if (d != null)
                for (int r = r1; r <= r2; r++)
                    for (int c = c1; c <= c2; c++) d.ws.SetValue(d.r1 + r - r1, d.c1 + c - c1, ws.GetValue(r, c));
            return true;
        }

        public IEnumerator GetEnumerator()
        {
            // This always yields single cells, while Excel enumerates a range taken from Rows or
            // Columns by whole rows or whole columns.
            for (int r = r1; r <= r2; r++)
                for (int c = c1; c <= c2; c++) yield return new Range(ws, r, c, r, c);
        }

        public object GetFormat(string key)
        {
            if (key.StartsWith("Border")) key = Sides(key).First().Item5;
            // The top-left cell's format stands for the whole range, while Excel gives null when
            // the cells differ.
            return ws.GetFormat(r1, c1, key);
        }

        public void SetFormat(string key, object value)
        {
            if (!key.StartsWith("Border")) { ws.SetFormat(r1, c1, r2, c2, key, value); return; }
            foreach (Tuple<int, int, int, int, string> s in Sides(key)) ws.SetFormat(s.Item1, s.Item2, s.Item3, s.Item4, s.Item5, value);
        }

        // The cell sides a border of this range stands for: "Border<index>.<property>" becomes "<side>.<property>"
        // on the cells that carry it. Indexes 1-4 are the left/right/top/bottom of every cell, 5/6 the diagonals,
        // 7-10 the outer edges, 11/12 the inner vertical/horizontal lines.
        private IEnumerable<Tuple<int, int, int, int, string>> Sides(string key)
        {
            int dot = key.IndexOf('.');
            int index = int.Parse(key.Substring(6, dot - 6));
            string p = key.Substring(dot);
            Func<int, int, int, int, string, Tuple<int, int, int, int, string>> t = (a, b, c, d, s) => Tuple.Create(a, b, c, d, s + p);
            switch (index)
            {
                case 1: yield return t(r1, c1, r2, c2, "L"); break;
                case 2: yield return t(r1, c1, r2, c2, "R"); break;
                case 3: yield return t(r1, c1, r2, c2, "T"); break;
                case 4: yield return t(r1, c1, r2, c2, "B"); break;
                case 5: yield return t(r1, c1, r2, c2, "DD"); break;
                case 6: yield return t(r1, c1, r2, c2, "DU"); break;
                case 7: yield return t(r1, c1, r2, c1, "L"); break;
                case 8: yield return t(r1, c1, r1, c2, "T"); break;
                case 9: yield return t(r2, c1, r2, c2, "B"); break;
                case 10: yield return t(r1, c2, r2, c2, "R"); break;
                case 11:
                    if (c2 > c1) { yield return t(r1, c1, r2, c2 - 1, "R"); yield return t(r1, c1 + 1, r2, c2, "L"); }
                    break;
                case 12:
                    if (WholeColumns) { yield return t(r1, c1, r2, c2, "B"); yield return t(r1, c1, r2, c2, "T"); }
                    else if (r2 > r1) { yield return t(r1, c1, r2 - 1, c2, "B"); yield return t(r1 + 1, c1, r2, c2, "T"); }
                    break;
                default: throw new ArgumentException("Unable to get the Item property of the Borders class");
            }
        }
    }

    public class Font
    {
        private readonly IFormatTarget t;

        internal Font(IFormatTarget t) { this.t = t; }

        public object Bold { get { return t.GetFormat("Font.Bold"); } set { t.SetFormat("Font.Bold", value); } }

        public object Size { get { return t.GetFormat("Font.Size"); } set { t.SetFormat("Font.Size", value); } }

        public object ColorIndex { get { return t.GetFormat("Font.ColorIndex"); } set { t.SetFormat("Font.ColorIndex", value); } }
    }

    public class Interior
    {
        private readonly IFormatTarget t;

        internal Interior(IFormatTarget t) { this.t = t; }

        public object ColorIndex { get { return t.GetFormat("Interior.ColorIndex"); } set { t.SetFormat("Interior.ColorIndex", value); } }

        public object Pattern { get { return t.GetFormat("Interior.Pattern"); } set { t.SetFormat("Interior.Pattern", value); } }

        public object PatternColorIndex
        {
            get { return t.GetFormat("Interior.PatternColorIndex"); }
            set { t.SetFormat("Interior.PatternColorIndex", value); }
        }
    }

    public class Borders
    {
        private readonly IFormatTarget t;

        internal Borders(IFormatTarget t) { this.t = t; }

        [System.Runtime.CompilerServices.IndexerName("Item")]
        public Border this[object Index] { get { return new Border(t, Convert.ToInt32(Index)); } }
    }

    public class Border
    {
        private readonly IFormatTarget t;
        private readonly string k;

        internal Border(IFormatTarget t, int index) { this.t = t; k = "Border" + index + "."; }

        public object LineStyle { get { return t.GetFormat(k + "LineStyle"); } set { t.SetFormat(k + "LineStyle", value); } }

        public object Weight { get { return t.GetFormat(k + "Weight"); } set { t.SetFormat(k + "Weight", value); } }

        public object ColorIndex { get { return t.GetFormat(k + "ColorIndex"); } set { t.SetFormat(k + "ColorIndex", value); } }
    }
}
