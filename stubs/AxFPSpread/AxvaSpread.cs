// Stands in for AxFPSpread.AxvaSpread, the Windows Forms wrapper of the FarPoint Spread ActiveX grid (a COM control,
// not to be had under Mono): a grid of 1-based rows and columns holding cell texts, addressed through Row/Col (and
// the block Row..Row2, Col..Col2 when BlockMode is on), shown and edited in a DataGridView; raises Advance when the
// user moves past the last cell or before the first one.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AxFPSpread
{
    public delegate void _DSpreadEvents_AdvanceEventHandler(object sender, _DSpreadEvents_AdvanceEvent e);

    public class _DSpreadEvents_AdvanceEvent
    {
        public bool advanceNext;

        public _DSpreadEvents_AdvanceEvent(bool advanceNext) { this.advanceNext = advanceNext; }
    }

    public class AxvaSpread : UserControl, ISupportInitialize
    {
        // The control's own defaults for MaxRows/MaxCols (the saved OcxState that would change them holds none).
        private const int MaxRows = 500, MaxCols = 500;

        private readonly Dictionary<Point, string> cells = new Dictionary<Point, string>();
        private readonly SpreadGrid grid;

        public event _DSpreadEvents_AdvanceEventHandler Advance;

        public AxvaSpread()
        {
            grid = new SpreadGrid(this)
            {
                Dock = DockStyle.Fill, VirtualMode = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false, ColumnCount = MaxCols, RowCount = MaxRows, RowHeadersWidth = 40
            };
            for (int c = 0; c < MaxCols; c++)
            {
                grid.Columns[c].HeaderText = ColumnLetters(c + 1);
                grid.Columns[c].SortMode = DataGridViewColumnSortMode.NotSortable;
                grid.Columns[c].Width = 64;
            }
            grid.CellValueNeeded += (s, e) => e.Value = Cell(e.ColumnIndex + 1, e.RowIndex + 1);
            grid.CellValuePushed += (s, e) => SetCell(e.ColumnIndex + 1, e.RowIndex + 1, Convert.ToString(e.Value));
            grid.RowPostPaint += (s, e) => TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), grid.Font,
                new Rectangle(e.RowBounds.Left, e.RowBounds.Top, grid.RowHeadersWidth, e.RowBounds.Height), grid.ForeColor);
            Controls.Add(grid);
        }

        private static string ColumnLetters(int c)
        {
            string s = "";
            for (; c > 0; c = (c - 1) / 26) s = (char)('A' + (c - 1) % 26) + s;
            return s;
        }

        public void BeginInit() { }

        public void EndInit() { }

        public AxHost.State OcxState { get; set; }

        public int Row { get; set; } = 1;

        public int Col { get; set; } = 1;

        public int Row2 { get; set; } = 1;

        public int Col2 { get; set; } = 1;

        public bool BlockMode { get; set; }

        public bool RetainSelBlock { get; set; }

        private string Cell(int c, int r)
        {
            return cells.TryGetValue(new Point(c, r), out string v) ? v : "";
        }

        private void SetCell(int c, int r, string v)
        {
            if (string.IsNullOrEmpty(v)) cells.Remove(new Point(c, r));
            else cells[new Point(c, r)] = v;
            if (c <= MaxCols && r <= MaxRows) grid.InvalidateCell(c - 1, r - 1);
        }

        // The text of the cell at Row/Col; with BlockMode on, setting it fills the whole block.
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public override string Text
        {
            get { return Cell(Col, Row); }
            set
            {
                if (!BlockMode) { SetCell(Col, Row, value); return; }
                for (int r = Math.Min(Row, Row2); r <= Math.Max(Row, Row2); r++)
                    for (int c = Math.Min(Col, Col2); c <= Math.Max(Col, Col2); c++) SetCell(c, r, value);
            }
        }

        // SelStart/SelLength make the cell at Row/Col the active one and select characters of its text in the editor.
        public int SelStart
        {
            get { return Editor() == null ? 0 : Editor().SelectionStart; }
            set { TextBox t = Editor(); if (t != null) t.SelectionStart = value; }
        }

        public int SelLength
        {
            get { return Editor() == null ? 0 : Editor().SelectionLength; }
            set { TextBox t = Editor(); if (t != null) t.SelectionLength = value; }
        }

        private TextBox Editor()
        {
            DataGridViewCell cell = grid[Col - 1, Row - 1];
            if (grid.CurrentCell != cell) grid.CurrentCell = cell;
            if (!grid.IsCurrentCellInEditMode) grid.BeginEdit(false);
            return grid.EditingControl as TextBox;
        }

        protected virtual void OnAdvance(bool advanceNext)
        {
            Advance?.Invoke(this, new _DSpreadEvents_AdvanceEvent(advanceNext));
        }

        private class SpreadGrid : DataGridView
        {
            private readonly AxvaSpread owner;

            public SpreadGrid(AxvaSpread owner) { this.owner = owner; }

            private bool Advanced(Keys keyData)
            {
                if ((keyData & Keys.KeyCode) != Keys.Tab && (keyData & Keys.KeyCode) != Keys.Enter || CurrentCell == null) return false;
                bool back = (keyData & Keys.Shift) != 0;
                bool edge = back ? CurrentCell.RowIndex == 0 && CurrentCell.ColumnIndex == 0
                    : CurrentCell.RowIndex == RowCount - 1 && CurrentCell.ColumnIndex == ColumnCount - 1;
                if (edge) owner.OnAdvance(!back);
                return edge;
            }

            protected override bool ProcessDialogKey(Keys keyData)
            {
                return Advanced(keyData) || base.ProcessDialogKey(keyData);
            }

            protected override bool ProcessDataGridViewKey(KeyEventArgs e)
            {
                return Advanced(e.KeyData) || base.ProcessDataGridViewKey(e);
            }
        }
    }
}
