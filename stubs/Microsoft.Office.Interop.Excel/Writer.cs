// Part of the stand-in for Microsoft.Office.Interop.Excel (Excel COM server, not to be had under Mono): what
// Workbook.SaveAs writes, through the NPOI package: the worksheets with their values, number formats, alignment,
// fonts, fills, borders, column widths, hidden columns, merged cells and hidden sheets.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;
using NSheet = NPOI.SS.UserModel.ISheet;

namespace Microsoft.Office.Interop.Excel
{
    internal static class Writer
    {
        private static readonly string[] Keys = { "NumberFormat", "HorizontalAlignment", "VerticalAlignment", "WrapText",
            "Orientation", "ShrinkToFit", "Font.Bold", "Font.Size", "Font.ColorIndex", "Interior.ColorIndex", "Interior.Pattern" };

        /// <summary>
        /// Only the four cell sides are written, so diagonal borders set through indexes 5 and 6
        /// are lost on saving, while Excel keeps them.
        /// </summary>
        private static readonly string[] Sides = { "L", "R", "T", "B" };

        private static bool IsNumber(object v)
        {
            return v is double || v is float || v is decimal || v is int || v is short || v is long || v is byte;
        }

        // The text Excel shows for a value under a number format.
        internal static string Display(object v, string format)
        {
            if (!IsNumber(v)) return Convert.ToString(v);
            return new DataFormatter(CultureInfo.CurrentCulture).FormatRawCellContents(Convert.ToDouble(v), -1,
                string.IsNullOrEmpty(format) ? "General" : format);
        }

        internal static void Write(Workbook book, string path)
        {
            IWorkbook wb = path.EndsWith(".xlsx", StringComparison.OrdinalIgnoreCase) ? (IWorkbook)new XSSFWorkbook() : new HSSFWorkbook();
            int maxRow = wb.SpreadsheetVersion.MaxRows, maxCol = wb.SpreadsheetVersion.MaxColumns;
            Dictionary<string, ICellStyle> styles = new Dictionary<string, ICellStyle>();
            int active = -1;
            foreach (Worksheet ws in book.sheets.OfType<Worksheet>())
            {
                NSheet sh = wb.CreateSheet(ws.Name);
                int index = wb.GetSheetIndex(sh);
                if (!Convert.ToBoolean(ws.Visible)) wb.SetSheetHidden(index, SheetState.Hidden);
                else if (active < 0 || ws == book.ActiveSheet) active = index;
                foreach (int c in ws.columnWidths.Keys.Concat(ws.hiddenColumns).Concat(ws.colFormats.Keys).Distinct().Where(c => c <= maxCol))
                {
                    if (ws.columnWidths.TryGetValue(c, out double w) && w > 0) sh.SetColumnWidth(c - 1, (int)Math.Min(255 * 256, Math.Round(w * 256 + 184)));
                    if (ws.hiddenColumns.Contains(c)) sh.SetColumnHidden(c - 1, true);
                    ICellStyle cs = Style(wb, styles, ws, 0, c);
                    if (ws.colFormats.ContainsKey(c) && cs != null) sh.SetDefaultColumnStyle(c - 1, cs);
                }
                foreach (int r in ws.rowFormats.Keys.Where(r => r <= maxRow))
                {
                    ICellStyle cs = Style(wb, styles, ws, r, 0);
                    if (cs != null) Row(sh, r).RowStyle = cs;
                }
                foreach (long key in ws.values.Keys.Concat(ws.cellFormats.Keys).Distinct())
                {
                    int r = (int)(key >> 16), c = (int)(key & 0xFFFF);
                    if (r > maxRow || c > maxCol) continue;
                    ICell cell = Row(sh, r).CreateCell(c - 1);
                    object v = ws.GetValue(r, c);
                    if (IsNumber(v)) cell.SetCellValue(Convert.ToDouble(v));
                    else if (v is bool) cell.SetCellValue((bool)v);
                    else if (v is DateTime) cell.SetCellValue((DateTime)v);
                    else if (v != null) cell.SetCellValue(Convert.ToString(v));
                    ICellStyle cs = Style(wb, styles, ws, r, c);
                    if (cs != null) cell.CellStyle = cs;
                }
                foreach (int[] m in ws.merged.Where(m => m[2] <= maxRow && m[3] <= maxCol))
                    sh.AddMergedRegion(new CellRangeAddress(m[0] - 1, m[2] - 1, m[1] - 1, m[3] - 1));
            }
            if (active >= 0)
            {
                wb.SetActiveSheet(active);
                wb.SetSelectedTab(active);
                wb.FirstVisibleTab = active;
            }
            using (FileStream fs = new FileStream(path, FileMode.Create, FileAccess.Write)) wb.Write(fs);
        }

        private static IRow Row(NSheet sh, int r)
        {
            return sh.GetRow(r - 1) ?? sh.CreateRow(r - 1);
        }

        private static int? Int(object v)
        {
            return v == null ? (int?)null : Convert.ToInt32(v);
        }

        // Excel's palette index 1-56 is the file palette's index 8-63.
        private static short? Color(object ci)
        {
            int? i = Int(ci);
            return i >= 1 && i <= 56 ? (short)(i + 7) : (short?)null;
        }

        private static BorderStyle Line(Worksheet ws, int r, int c, string side)
        {
            Stamped ls = ws.GetStamped(r, c, side + ".LineStyle"), wt = ws.GetStamped(r, c, side + ".Weight");
            int style = ls == null ? 1 : Convert.ToInt32(ls.Value), weight = wt == null ? 2 : Convert.ToInt32(wt.Value);
            // A weight set after the line was taken away draws it again, as a continuous line.
            if (ls == null && wt == null || (style == -4142 || style == 0) && (wt == null || wt.Seq < ls.Seq)) return BorderStyle.None;
            switch (style)
            {
                case -4115: return weight == -4138 ? BorderStyle.MediumDashed : BorderStyle.Dashed;
                case -4118: return BorderStyle.Dotted;
                case -4119: return BorderStyle.Double;
                case 4: return BorderStyle.DashDot;
                case 5: return BorderStyle.DashDotDot;
                case 13: return BorderStyle.SlantedDashDot;
            }
            return weight == 1 ? BorderStyle.Hair : weight == -4138 ? BorderStyle.Medium : weight == 4 ? BorderStyle.Thick : BorderStyle.Thin;
        }

        // The style of cell (r, c), of column c when r is 0, of row r when c is 0; null when nothing is set.
        private static ICellStyle Style(IWorkbook wb, Dictionary<string, ICellStyle> styles, Worksheet ws, int r, int c)
        {
            object[] v = Keys.Select(k => ws.GetFormat(r, c, k)).ToArray();
            BorderStyle[] lines = Sides.Select(s => Line(ws, r, c, s)).ToArray();
            short?[] lineColors = Sides.Select(s => Color(ws.GetFormat(r, c, s + ".ColorIndex"))).ToArray();
            if (v.All(x => x == null) && lines.All(l => l == BorderStyle.None)) return null;
            string sig = string.Join("|", v.Select(x => Convert.ToString(x, CultureInfo.InvariantCulture)).Concat(lines.Select(l => l.ToString()))
                .Concat(lineColors.Select(x => Convert.ToString(x))));
            if (styles.TryGetValue(sig, out ICellStyle st)) return st;
            styles[sig] = st = wb.CreateCellStyle();
            string format = Convert.ToString(v[0]);
            if (format != "" && format != "General") st.DataFormat = wb.CreateDataFormat().GetFormat(format);
            switch (Int(v[1]))
            {
                case -4108: st.Alignment = HorizontalAlignment.Center; break;
                case -4131: st.Alignment = HorizontalAlignment.Left; break;
                case -4152: st.Alignment = HorizontalAlignment.Right; break;
                case -4130: st.Alignment = HorizontalAlignment.Justify; break;
                case 7: st.Alignment = HorizontalAlignment.CenterSelection; break;
            }
            switch (Int(v[2]))
            {
                case -4108: st.VerticalAlignment = VerticalAlignment.Center; break;
                case -4160: st.VerticalAlignment = VerticalAlignment.Top; break;
                case -4107: st.VerticalAlignment = VerticalAlignment.Bottom; break;
                case -4130: st.VerticalAlignment = VerticalAlignment.Justify; break;
            }
            if (v[3] != null) st.WrapText = Convert.ToBoolean(v[3]);
            // Orientation values outside -90..90 are not written, while Excel also saves its named
            // orientations such as vertical text.
            if (Int(v[4]) >= -90 && Int(v[4]) <= 90) st.Rotation = (short)Int(v[4]);
            if (v[5] != null) st.ShrinkToFit = Convert.ToBoolean(v[5]);
            if (v[6] != null || v[7] != null || Color(v[8]) != null)
            {
                IFont f = wb.CreateFont();
                if (v[6] != null) f.IsBold = Convert.ToBoolean(v[6]);
                if (v[7] != null) f.FontHeightInPoints = Convert.ToDouble(v[7]);
                if (Color(v[8]) != null) f.Color = Color(v[8]).Value;
                st.SetFont(f);
            }
            int? pattern = Int(v[10]);
            // A fill is written only when the pattern is solid or not set, so other patterns and
            // any pattern color are dropped, while Excel keeps them.
            if (Color(v[9]) != null && (pattern == null || pattern == 1))
            {
                st.FillForegroundColor = Color(v[9]).Value;
                st.FillPattern = FillPattern.SolidForeground;
            }
            st.BorderLeft = lines[0];
            st.BorderRight = lines[1];
            st.BorderTop = lines[2];
            st.BorderBottom = lines[3];
            if (lineColors[0] != null) st.LeftBorderColor = lineColors[0].Value;
            if (lineColors[1] != null) st.RightBorderColor = lineColors[1].Value;
            if (lineColors[2] != null) st.TopBorderColor = lineColors[2].Value;
            if (lineColors[3] != null) st.BottomBorderColor = lineColors[3].Value;
            return st;
        }
    }
}
