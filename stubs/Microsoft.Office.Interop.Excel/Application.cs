// Stands in for Microsoft.Office.Interop.Excel (the Excel COM server and its interop assembly, not to be had under
// Mono): the application with its workbooks, the active sheet, the selection and the Range/Cells/Rows/Columns of
// the active sheet. Everything lives in memory; Workbook.SaveAs writes the file (see Workbook.cs). Window calls
// (Visible, DisplayAlerts, Quit) are kept plain: there is no Excel window to show.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlSaveAsAccessMode { xlNoChange = 1 }

    // Holds the Application property, which a C# class cannot declare under its own name.
    public abstract class _Application
    {
        public Application Application { get { return (Application)this; } }
    }

    public class Application : _Application
    {
        public Application() { Workbooks = new Workbooks(this); }

        public Workbooks Workbooks { get; private set; }

        public Workbook ActiveWorkbook { get; internal set; }

        public object ActiveSheet { get { return ActiveWorkbook.ActiveSheet; } }

        public Chart ActiveChart { get { return ActiveSheet as Chart; } }

        // What the last Select() on the active sheet chose: a Range on a worksheet, a chart element on a chart.
        public object Selection
        {
            get { return ActiveSheet is Chart ? ((Chart)ActiveSheet).Selection : ((Worksheet)ActiveSheet).Selection; }
        }

        public Sheets Sheets { get { return ActiveWorkbook.Sheets; } }

        public Sheets Worksheets { get { return ActiveWorkbook.Worksheets; } }

        public Sheets Charts { get { return ActiveWorkbook.Charts; } }

        public Range Range(object Cell1, object Cell2 = null) { return ((Worksheet)ActiveSheet).Range(Cell1, Cell2); }

        public Range Cells(object RowIndex = null, object ColumnIndex = null)
        {
            return ((Worksheet)ActiveSheet).Cells(RowIndex, ColumnIndex);
        }

        public Range Rows(object RowIndex = null) { return ((Worksheet)ActiveSheet).Rows(RowIndex); }

        public Range Columns(object ColumnIndex = null) { return ((Worksheet)ActiveSheet).Columns(ColumnIndex); }

        public bool Visible { get; set; }

        public bool DisplayAlerts { get; set; } = true;

        public void Quit()
        {
            Workbooks.Clear();
            ActiveWorkbook = null;
        }
    }

    public class ApplicationClass : Application { }

    public class Workbooks : IEnumerable
    {
        private readonly Application app;
        private readonly List<Workbook> books = new List<Workbook>();

        internal Workbooks(Application app) { this.app = app; }

        // A new workbook has three empty worksheets, the first one active.
        public Workbook Add(object Template = null)
        {
            Workbook wb = new Workbook(app, "Book" + (books.Count + 1));
            books.Add(wb);
            app.ActiveWorkbook = wb;
            return wb;
        }

        public int Count { get { return books.Count; } }

        [IndexerName("Item")]
        public Workbook this[object Index]
        {
            get { return Index is string ? books.Find(b => b.Name == (string)Index) : books[Convert.ToInt32(Index) - 1]; }
        }

        internal void Remove(Workbook wb)
        {
            books.Remove(wb);
            if (app.ActiveWorkbook == wb) app.ActiveWorkbook = books.Count > 0 ? books[books.Count - 1] : null;
        }

        internal void Clear() { books.Clear(); }

        public IEnumerator GetEnumerator() { return books.GetEnumerator(); }
    }
}
