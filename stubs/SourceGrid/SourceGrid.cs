// Stand-in for the SourceGrid grid control (not served on NuGet): only the members that
// ZendaDor/SourceGridExtended uses (SourceGridData snapshots a grid's cells, spans, row
// heights and column widths and restores them). The grid keeps its cells in a plain array and
// draws each cell's value as text in its row and column, a header cell on a grey ground.
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using SourceGrid.Cells;

namespace SourceGrid.Cells.Views
{
    /// <summary>
    /// Grid keeps what SourceGrid's grid exposes to SourceGridData but none of its interaction.
    /// SourceGrid scrolls, selects and edits cells through its controllers and editors. This
    /// control takes no input and has no scroll bars, so cells beyond its client area are painted
    /// off the edge and never seen. A cell's view only lends its StringFormatFlags to the text
    /// drawing.
    /// </summary>
    public interface IView { }

    public class GDITextView : IView
    {
        public StringFormatFlags FormatFlags { get; set; }
    }
}

namespace SourceGrid.Cells
{
    public interface ICell
    {
        object Value { get; set; }
        Views.IView View { get; set; }
        object Tag { get; set; }
        int RowSpan { get; set; }
        int ColumnSpan { get; set; }
    }

    public class Cell : ICell
    {
        public object Value { get; set; }
        public Views.IView View { get; set; }
        public object Tag { get; set; }
        public int RowSpan { get; set; } = 1;
        public int ColumnSpan { get; set; } = 1;
        public Cell() { }
        public Cell(object value) { Value = value; }
    }

    public class Header : Cell
    {
        public Header() { }
        public Header(object value) : base(value) { }
    }

    public class ColumnHeader : Header
    {
        public IComparer SortComparer { get; set; }
        public ColumnHeader() { }
        public ColumnHeader(object value) : base(value) { }
    }

    public class RowHeader : Header
    {
        public RowHeader() { }
        public RowHeader(object value) : base(value) { }
    }
}

namespace SourceGrid
{
    public struct Range
    {
        public int StartRow, StartColumn, EndRow, EndColumn;
        public Range(int startRow, int startColumn, int endRow, int endColumn)
        { StartRow = startRow; StartColumn = startColumn; EndRow = endRow; EndColumn = endColumn; }
    }

    public class RangeRegion
    {
        public List<Range> Ranges { get; } = new List<Range>();
        public RangeRegion(Range range) { Ranges.Add(range); }
    }

    public class RowInfo { public int Height { get; set; } = 20; }
    public class ColumnInfo { public int Width { get; set; } = 80; }

    public class Grid : Control
    {
        private ICell[,] cells = new ICell[0, 0];
        public List<RowInfo> Rows { get; } = new List<RowInfo>();
        public ColumnInfoCollection Columns { get; }

        public class ColumnInfoCollection : List<ColumnInfo>
        {
            private readonly Grid grid;
            internal ColumnInfoCollection(Grid grid) { this.grid = grid; }
            /// <summary>Removing the columns leaves the grid with no cells.</summary>
            public new void Clear() { base.Clear(); grid.Redim(grid.RowsCount, 0); }
        }

        public Grid()
        {
            Columns = new ColumnInfoCollection(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
        }

        public int RowsCount { get { return cells.GetLength(0); } }
        public int ColumnsCount { get { return cells.GetLength(1); } }
        public Range CompleteRange { get { return new Range(0, 0, RowsCount - 1, ColumnsCount - 1); } }

        public ICell this[int row, int column]
        {
            get { return cells[row, column]; }
            set { cells[row, column] = value; Invalidate(); }
        }

        /// <summary>Resizes the grid, keeping the cells that still fit.</summary>
        public void Redim(int rows, int columns)
        {
            var n = new ICell[rows, columns];
            for (int r = 0; r < System.Math.Min(rows, RowsCount); r++)
                for (int c = 0; c < System.Math.Min(columns, ColumnsCount); c++) n[r, c] = cells[r, c];
            cells = n;
            while (Rows.Count < rows) Rows.Add(new RowInfo());
            if (Rows.Count > rows) Rows.RemoveRange(rows, Rows.Count - rows);
            while (Columns.Count < columns) Columns.Add(new ColumnInfo());
            if (Columns.Count > columns) Columns.RemoveRange(columns, Columns.Count - columns);
            Invalidate();
        }

        public void ClearValues(RangeRegion region)
        {
            foreach (var range in region.Ranges)
                for (int r = System.Math.Max(0, range.StartRow); r <= System.Math.Min(range.EndRow, RowsCount - 1); r++)
                    for (int c = System.Math.Max(0, range.StartColumn); c <= System.Math.Min(range.EndColumn, ColumnsCount - 1); c++)
                        if (cells[r, c] != null) cells[r, c].Value = null;
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int y = 0;
            for (int r = 0; r < RowsCount; r++)
            {
                int x = 0;
                for (int c = 0; c < ColumnsCount; c++)
                {
                    var cell = cells[r, c];
                    if (cell != null)
                    {
                        int w = 0, h = 0;
                        for (int i = c; i < System.Math.Min(ColumnsCount, c + cell.ColumnSpan); i++) w += Columns[i].Width;
                        for (int i = r; i < System.Math.Min(RowsCount, r + cell.RowSpan); i++) h += Rows[i].Height;
                        var rect = new Rectangle(x, y, w - 1, h - 1);
                        if (cell is Header) e.Graphics.FillRectangle(SystemBrushes.Control, rect);
                        e.Graphics.DrawRectangle(Pens.LightGray, rect);
                        var fmt = new StringFormat((cell.View as Cells.Views.GDITextView)?.FormatFlags ?? 0) { LineAlignment = StringAlignment.Center };
                        e.Graphics.DrawString(cell.Value?.ToString() ?? "", Font, SystemBrushes.ControlText, rect, fmt);
                    }
                    x += Columns[c].Width;
                }
                y += Rows[r].Height;
            }
        }
    }
}
