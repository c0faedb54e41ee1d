// Stands in for the Workbook and Sheets objects of Microsoft.Office.Interop.Excel (Excel COM server, not to be had
// under Mono): the ordered sheets of a workbook (worksheets and chart sheets), the active sheet, Close and SaveAs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace Microsoft.Office.Interop.Excel
{
    internal interface ISheet
    {
        string Name { get; set; }
        object Visible { get; set; }
    }

    public class Workbook
    {
        internal readonly List<ISheet> sheets = new List<ISheet>();
        private readonly Dictionary<string, int> created = new Dictionary<string, int>();

        internal Workbook(Application app, string name)
        {
            Application = app;
            Name = name;
            for (int i = 0; i < 3; i++) sheets.Add(new Worksheet(this, NextName("Sheet")));
            ActiveSheet = sheets[0];
        }

        internal string NextName(string prefix)
        {
            created.TryGetValue(prefix, out int n);
            created[prefix] = ++n;
            return prefix + n;
        }

        public Application Application { get; private set; }

        public string Name { get; private set; }

        public string FullName { get; private set; }

        public object ActiveSheet { get; internal set; }

        public Sheets Sheets { get { return new Sheets(this, null); } }

        public Sheets Worksheets { get { return new Sheets(this, typeof(Worksheet)); } }

        public Sheets Charts { get { return new Sheets(this, typeof(Chart)); } }

        // Activating a sheet also makes its workbook the active one.
        internal void Activate(ISheet sheet)
        {
            ActiveSheet = sheet;
            Application.ActiveWorkbook = this;
        }

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null)
        {
            if (SaveChanges is bool && (bool)SaveChanges) SaveAs(Filename ?? FullName);
            Application.Workbooks.Remove(this);
        }

        // Writes the worksheets (cell values, formats, widths, merged cells, hidden sheets) to the file; .xlsx as
        // Office Open XML, any other name as an Excel 97-2003 .xls. Chart sheets are not written.
        public void SaveAs(object Filename, XlSaveAsAccessMode AccessMode = XlSaveAsAccessMode.xlNoChange)
        {
            string path = Convert.ToString(Filename);
            Writer.Write(this, path);
            FullName = path;
            Name = System.IO.Path.GetFileName(path.Replace('\\', '/'));
        }
    }

    // The sheets of a workbook in tab order: all of them, or only the worksheets or only the charts.
    public class Sheets : IEnumerable
    {
        private readonly Workbook wb;
        private readonly Type kind;

        internal Sheets(Workbook wb, Type kind) { this.wb = wb; this.kind = kind; }

        private List<ISheet> List { get { return wb.sheets.Where(s => kind == null || s.GetType() == kind).ToList(); } }

        public int Count { get { return List.Count; } }

        [IndexerName("Item")]
        public object this[object Index]
        {
            get
            {
                if (!(Index is string)) return List[Convert.ToInt32(Index) - 1];
                ISheet s = List.Find(x => string.Equals(x.Name, (string)Index, StringComparison.OrdinalIgnoreCase));
                if (s == null) throw new IndexOutOfRangeException("Subscript out of range: " + Index);
                return s;
            }
        }

        // Like Excel, a new sheet goes before the active one and becomes active; a chart sheet when this is Charts.
        public object Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            ISheet s = kind == typeof(Chart) ? (ISheet)new Chart(wb, wb.NextName("Chart")) : new Worksheet(wb, wb.NextName("Sheet"));
            int at = wb.sheets.IndexOf((ISheet)wb.ActiveSheet);
            wb.sheets.Insert(at < 0 ? 0 : at, s);
            wb.Activate(s);
            return s;
        }

        public IEnumerator GetEnumerator() { return List.GetEnumerator(); }
    }
}
