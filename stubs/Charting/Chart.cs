// Stand-in for System.Windows.Forms.DataVisualization.Charting. The framework's Chart throws
// NotImplementedException under Mono (ChartAreas.Add), so ZendaDor references this instead. Only the
// members frmAnalysis_TLE and ctrlPFDDownlinkLimit_ByArrivalAngle use: one chart area whose series
// are drawn as lines and/or point markers on two linear axes (X as dates for DateTime series), an
// optional legend, drag-selection zoom, hit testing and PNG export. Drawing is plain GDI+.
using System.Collections.ObjectModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum ChartColorPalette { None, EarthTones, Excel }
    public enum SeriesChartType { Point, Line }
    public enum MarkerStyle { None, Square, Circle }
    public enum ChartValueType { Auto, Double, DateTime }
    public enum Docking { Top, Right, Bottom, Left }
    public enum PointSortOrder { Ascending, Descending }
    public enum ChartImageFormat { Png, Bmp, Jpeg }
    public enum ChartElementType { Nothing, DataPoint, PlottingArea }

    public interface INamed { string Name { get; set; } }

    /// <summary>A list of chart elements that can be added by name; any change repaints the chart.</summary>
    public class NamedCollection<T> : Collection<T> where T : class, INamed, new()
    {
        private readonly Chart owner;
        internal NamedCollection(Chart owner) { this.owner = owner; }
        /// <summary>
        /// Repeated names are accepted here and [string] then returns the first match, whereas the
        /// real chart collections throw ArgumentException when a second element gets a name already
        /// in use.
        /// </summary>
        public T Add(string name) { var item = new T { Name = name }; Add(item); return item; }
        /// <summary>
        /// An unknown name gives null here, like FindByName, while the real collection indexer
        /// throws ArgumentException for a name that is not found.
        /// </summary>
        public T this[string name] { get { return this.FirstOrDefault(i => i.Name == name); } }
        public T FindByName(string name) { return this[name]; }
        protected override void InsertItem(int index, T item) { base.InsertItem(index, item); owner.Invalidate(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); owner.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); owner.Invalidate(); }
    }

    public class DataPoint
    {
        public double XValue { get; set; }
        public double[] YValues { get; set; } = new double[] { 0 };
        public object Tag { get; set; }
        public DataPoint() { }
        public DataPoint(double xValue, double yValue) { XValue = xValue; YValues = new[] { yValue }; }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        public DataPoint AddXY(double x, double y) { var p = new DataPoint(x, y); Add(p); return p; }
    }

    public class Series : INamed
    {
        public string Name { get; set; }
        /// <summary>
        /// Defaults to Line, whereas the real Series defaults to SeriesChartType.Column.
        /// </summary>
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Line;
        public MarkerStyle MarkerStyle { get; set; } = MarkerStyle.None;
        public ChartValueType XValueType { get; set; } = ChartValueType.Auto;
        /// <summary>
        /// Never read in this stub, so Y labels are always numbers; only a DateTime XValueType on
        /// any series changes the X labels to dates.
        /// </summary>
        public ChartValueType YValueType { get; set; } = ChartValueType.Auto;
        public int BorderWidth { get; set; } = 1;
        public Color Color { get; set; } = Color.Empty;
        public DataPointCollection Points { get; } = new DataPointCollection();

        /// <summary>Sorts the points by "X" or by their first Y value.</summary>
        public void Sort(PointSortOrder order, string sortBy)
        {
            // Only "X" is recognised: every other string, "Y2" included, sorts by YValues[0],
            // whereas the real Sort picks the value that sortBy names.
            Func<DataPoint, double> key = p => sortBy == "X" ? p.XValue : p.YValues[0];
            var sorted = (order == PointSortOrder.Ascending ? Points.OrderBy(key) : Points.OrderByDescending(key)).ToList();
            Points.Clear();
            foreach (var p in sorted) Points.Add(p);
        }
    }

    public class LabelStyle
    {
        public Font Font { get; set; }
        public bool IsStaggered { get; set; }
    }

    public class AxisScaleView
    {
        public bool Zoomable { get; set; } = true;
        public double ViewMinimum { get; internal set; } = double.NaN;
        public double ViewMaximum { get; internal set; } = double.NaN;
        public bool IsZoomed { get { return !double.IsNaN(ViewMinimum); } }
        internal Chart Owner;
        public void Zoom(double min, double max) { ViewMinimum = Math.Min(min, max); ViewMaximum = Math.Max(min, max); Owner?.Invalidate(); }
        public void ZoomReset() { ViewMinimum = double.NaN; ViewMaximum = double.NaN; Owner?.Invalidate(); }
    }

    public class Axis
    {
        public string Title { get; set; } = "";
        public Font TitleFont { get; set; }
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public AxisScaleView ScaleView { get; } = new AxisScaleView();
        public bool IsStartedFromZero { get; set; } = true;
        /// <summary>NaN means the range is taken from the data.</summary>
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;

        internal bool IsX;
        internal double Min = 0, Max = 1;          // range in use at the last layout
        internal float PixelFrom, PixelTo;          // pixel position of Min and Max

        public double PixelPositionToValue(double position)
        {
            if (PixelTo == PixelFrom) return Min;
            return Min + (position - PixelFrom) / (PixelTo - PixelFrom) * (Max - Min);
        }

        public double ValueToPixelPosition(double value)
        {
            if (Max == Min) return PixelFrom;
            return PixelFrom + (value - Min) / (Max - Min) * (PixelTo - PixelFrom);
        }
    }

    public class Cursor
    {
        /// <summary>
        /// Never read in this stub, so no cursor line is drawn on click, unlike the real Chart,
        /// which shows one at the clicked position when this is set.
        /// </summary>
        public bool IsUserEnabled { get; set; }
        public bool IsUserSelectionEnabled { get; set; }
        /// <summary>
        /// Ignored here: zoom bounds come straight from the dragged pixels, whereas the real chart
        /// rounds selection and cursor positions to this interval.
        /// </summary>
        public double Interval { get; set; } = 1;
    }

    public class ChartArea : INamed
    {
        public string Name { get; set; }
        public Axis AxisX { get; } = new Axis { IsX = true };
        public Axis AxisY { get; } = new Axis();
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
    }

    public class Legend : INamed
    {
        public string Name { get; set; }
        public Font Font { get; set; }
        /// <summary>
        /// Ignored in this stub: the legend always takes a band at the chart's outer edge given by
        /// Docking, rather than sitting inside the named chart area as in the real Chart.
        /// </summary>
        public string DockedToChartArea { get; set; } = "";
        public Docking Docking { get; set; } = Docking.Right;
        public StringAlignment Alignment { get; set; } = StringAlignment.Near;
    }

    public class HitTestResult
    {
        public ChartElementType ChartElementType { get; internal set; } = ChartElementType.Nothing;
        public Series Series { get; internal set; }
        public int PointIndex { get; internal set; } = -1;
        public object Object { get; internal set; }
    }

    public class Chart : Control
    {
        /// <summary>
        /// Defaults to None, whereas the real Chart defaults to BrightPastel; in this stub None and
        /// EarthTones both colour series from the EarthTones list.
        /// </summary>
        public ChartColorPalette Palette { get; set; } = ChartColorPalette.None;
        public NamedCollection<ChartArea> ChartAreas { get; }
        public NamedCollection<Legend> Legends { get; }
        public NamedCollection<Series> Series { get; }

        private static readonly Color[] EarthTones = { Color.FromArgb(204, 102, 0), Color.FromArgb(102, 102, 51), Color.FromArgb(153, 51, 0), Color.FromArgb(85, 107, 47), Color.FromArgb(184, 134, 11), Color.FromArgb(139, 69, 19), Color.FromArgb(46, 139, 87), Color.FromArgb(160, 82, 45) };
        private static readonly Color[] Excel = { Color.FromArgb(68, 114, 196), Color.FromArgb(237, 125, 49), Color.FromArgb(112, 173, 71), Color.FromArgb(255, 192, 0), Color.FromArgb(91, 155, 213), Color.FromArgb(165, 165, 165), Color.FromArgb(38, 68, 120), Color.FromArgb(158, 72, 14) };

        private Rectangle plotRect;
        private Point? dragStart;
        private Point dragNow;

        public Chart()
        {
            ChartAreas = new NamedCollection<ChartArea>(this);
            Legends = new NamedCollection<Legend>(this);
            Series = new NamedCollection<Series>(this);
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
        }

        private Color SeriesColor(int i)
        {
            if (Series[i].Color != Color.Empty) return Series[i].Color;
            var pal = Palette == ChartColorPalette.Excel ? Excel : EarthTones;
            return pal[i % pal.Length];
        }

        public void SaveImage(Stream imageStream, ChartImageFormat format)
        {
            using (var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height)))
            {
                using (var g = Graphics.FromImage(bmp)) Draw(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
                bmp.Save(imageStream, format == ChartImageFormat.Bmp ? ImageFormat.Bmp : format == ChartImageFormat.Jpeg ? ImageFormat.Jpeg : ImageFormat.Png);
            }
        }

        /// <summary>The data point within 6 pixels of (x, y), else the plotting area or nothing.</summary>
        public HitTestResult HitTest(int x, int y)
        {
            var r = new HitTestResult();
            if (ChartAreas.Count == 0) return r;
            var area = ChartAreas[0];
            double best = 36;
            for (int s = 0; s < Series.Count; s++)
                for (int i = 0; i < Series[s].Points.Count; i++)
                {
                    var p = Series[s].Points[i];
                    double dx = area.AxisX.ValueToPixelPosition(p.XValue) - x, dy = area.AxisY.ValueToPixelPosition(p.YValues[0]) - y;
                    if (dx * dx + dy * dy <= best) { best = dx * dx + dy * dy; r.ChartElementType = ChartElementType.DataPoint; r.Series = Series[s]; r.PointIndex = i; r.Object = p; }
                }
            // Only data points and the plotting area are ever reported; the real HitTest also
            // returns element types such as LegendItem, Axis and AxisLabels.
            if (r.ChartElementType == ChartElementType.Nothing && plotRect.Contains(x, y)) r.ChartElementType = ChartElementType.PlottingArea;
            return r;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
            if (dragStart.HasValue)
                using (var pen = new Pen(Color.Gray) { DashStyle = DashStyle.Dash })
                {
                    var a = dragStart.Value;
                    e.Graphics.DrawRectangle(pen, Math.Min(a.X, dragNow.X), Math.Min(a.Y, dragNow.Y), Math.Abs(a.X - dragNow.X), Math.Abs(a.Y - dragNow.Y));
                }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button == MouseButtons.Left && ChartAreas.Count > 0 && plotRect.Contains(e.Location)) { dragStart = e.Location; dragNow = e.Location; }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (dragStart.HasValue) { dragNow = e.Location; Invalidate(); }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (!dragStart.HasValue) return;
            var a = dragStart.Value;
            dragStart = null;
            var area = ChartAreas[0];
            if (Math.Abs(a.X - e.X) > 4 && area.CursorX.IsUserSelectionEnabled && area.AxisX.ScaleView.Zoomable)
                area.AxisX.ScaleView.Zoom(area.AxisX.PixelPositionToValue(a.X), area.AxisX.PixelPositionToValue(e.X));
            if (Math.Abs(a.Y - e.Y) > 4 && area.CursorY.IsUserSelectionEnabled && area.AxisY.ScaleView.Zoomable)
                area.AxisY.ScaleView.Zoom(area.AxisY.PixelPositionToValue(a.Y), area.AxisY.PixelPositionToValue(e.Y));
            Invalidate();
        }

        private void Range(Axis axis, Func<DataPoint, double> value)
        {
            axis.ScaleView.Owner = this;
            var values = Series.SelectMany(s => s.Points).Select(value).Where(v => !double.IsNaN(v) && !double.IsInfinity(v)).ToList();
            double min = values.Count > 0 ? values.Min() : 0, max = values.Count > 0 ? values.Max() : 1;
            if (axis.IsStartedFromZero && !axis.IsX && double.IsNaN(axis.Minimum)) { min = Math.Min(min, 0); max = Math.Max(max, 0); }
            if (!double.IsNaN(axis.Minimum)) min = axis.Minimum;
            if (!double.IsNaN(axis.Maximum)) max = axis.Maximum;
            if (axis.ScaleView.IsZoomed) { min = axis.ScaleView.ViewMinimum; max = axis.ScaleView.ViewMaximum; }
            if (max <= min) { max = min + 1; min -= 1; }
            axis.Min = min; axis.Max = max;
        }

        private static double Step(double range)
        {
            double raw = range / 6, mag = Math.Pow(10, Math.Floor(Math.Log10(raw))), f = raw / mag;
            return (f < 1.5 ? 1 : f < 3 ? 2 : f < 7 ? 5 : 10) * mag;
        }

        private string Label(double v, bool date, double step)
        {
            if (date) return DateTime.FromOADate(v).ToString(step < 1 ? "g" : "d");
            return Math.Round(v, 10).ToString("G6");
        }

        private void Draw(Graphics g, Rectangle bounds)
        {
            g.Clear(BackColor);
            if (ChartAreas.Count == 0) return;
            g.SmoothingMode = SmoothingMode.AntiAlias;
            var area = ChartAreas[0];
            Font font = Font;
            bool dateX = Series.Any(s => s.XValueType == ChartValueType.DateTime);

            // Legend band on its docked side.
            Rectangle inner = bounds;
            Legend legend = Legends.Count > 0 && Series.Count > 0 ? Legends[0] : null;
            Font lf = legend?.Font ?? font;
            int row = (int)lf.GetHeight(g) + 4;
            if (legend != null)
            {
                int w = (int)Series.Max(s => g.MeasureString(s.Name ?? "", lf).Width) + 30;
                switch (legend.Docking)
                {
                    case Docking.Left: DrawLegend(g, legend, lf, new Rectangle(inner.X, inner.Y, w, inner.Height), row, true); inner = new Rectangle(inner.X + w, inner.Y, inner.Width - w, inner.Height); break;
                    case Docking.Right: DrawLegend(g, legend, lf, new Rectangle(inner.Right - w, inner.Y, w, inner.Height), row, true); inner = new Rectangle(inner.X, inner.Y, inner.Width - w, inner.Height); break;
                    case Docking.Top: DrawLegend(g, legend, lf, new Rectangle(inner.X, inner.Y, inner.Width, row + 4), row, false); inner = new Rectangle(inner.X, inner.Y + row + 4, inner.Width, inner.Height - row - 4); break;
                    default: DrawLegend(g, legend, lf, new Rectangle(inner.X, inner.Bottom - row - 4, inner.Width, row + 4), row, false); inner = new Rectangle(inner.X, inner.Y, inner.Width, inner.Height - row - 4); break;
                }
            }

            Range(area.AxisX, p => p.XValue);
            Range(area.AxisY, p => p.YValues.Length > 0 ? p.YValues[0] : double.NaN);
            Font xf = area.AxisX.LabelStyle.Font ?? font, yf = area.AxisY.LabelStyle.Font ?? font;
            Font xtf = area.AxisX.TitleFont ?? font, ytf = area.AxisY.TitleFont ?? font;
            double sx = Step(area.AxisX.Max - area.AxisX.Min), sy = Step(area.AxisY.Max - area.AxisY.Min);
            int yLabelW = 0;
            for (double v = Math.Ceiling(area.AxisY.Min / sy) * sy; v <= area.AxisY.Max + sy * 1e-9; v += sy)
                yLabelW = Math.Max(yLabelW, (int)g.MeasureString(Label(v, false, sy), yf).Width);
            int left = yLabelW + 8 + (area.AxisY.Title.Length > 0 ? (int)ytf.GetHeight(g) + 6 : 0);
            int xRows = area.AxisX.LabelStyle.IsStaggered ? 2 : 1;
            int bottom = (int)xf.GetHeight(g) * xRows + 8 + (area.AxisX.Title.Length > 0 ? (int)xtf.GetHeight(g) + 6 : 0);
            plotRect = new Rectangle(inner.X + left, inner.Y + 10, Math.Max(1, inner.Width - left - 20), Math.Max(1, inner.Height - bottom - 10));
            area.AxisX.PixelFrom = plotRect.Left; area.AxisX.PixelTo = plotRect.Right;
            area.AxisY.PixelFrom = plotRect.Bottom; area.AxisY.PixelTo = plotRect.Top;

            // Grid and labels.
            using (var grid = new Pen(Color.Gainsboro))
            using (var text = new SolidBrush(ForeColor))
            {
                int k = 0;
                for (double v = Math.Ceiling(area.AxisX.Min / sx) * sx; v <= area.AxisX.Max + sx * 1e-9; v += sx, k++)
                {
                    float px = (float)area.AxisX.ValueToPixelPosition(v);
                    g.DrawLine(grid, px, plotRect.Top, px, plotRect.Bottom);
                    string s = Label(v, dateX, sx);
                    var sz = g.MeasureString(s, xf);
                    float py = plotRect.Bottom + 4 + (area.AxisX.LabelStyle.IsStaggered && k % 2 == 1 ? xf.GetHeight(g) : 0);
                    g.DrawString(s, xf, text, px - sz.Width / 2, py);
                }
                for (double v = Math.Ceiling(area.AxisY.Min / sy) * sy; v <= area.AxisY.Max + sy * 1e-9; v += sy)
                {
                    float py = (float)area.AxisY.ValueToPixelPosition(v);
                    g.DrawLine(grid, plotRect.Left, py, plotRect.Right, py);
                    string s = Label(v, false, sy);
                    var sz = g.MeasureString(s, yf);
                    g.DrawString(s, yf, text, plotRect.Left - sz.Width - 4, py - sz.Height / 2);
                }
                g.DrawRectangle(Pens.Black, plotRect);
                if (area.AxisX.Title.Length > 0)
                {
                    var sz = g.MeasureString(area.AxisX.Title, xtf);
                    g.DrawString(area.AxisX.Title, xtf, text, plotRect.Left + (plotRect.Width - sz.Width) / 2, inner.Bottom - sz.Height - 2);
                }
                if (area.AxisY.Title.Length > 0)
                {
                    var sz = g.MeasureString(area.AxisY.Title, ytf);
                    var state = g.Save();
                    g.TranslateTransform(inner.X + 2, plotRect.Top + (plotRect.Height + sz.Width) / 2);
                    g.RotateTransform(-90);
                    g.DrawString(area.AxisY.Title, ytf, text, 0, 0);
                    g.Restore(state);
                }
            }

            // Series.
            var clip = g.Clip;
            g.SetClip(plotRect);
            for (int s = 0; s < Series.Count; s++)
            {
                var pts = Series[s].Points.Select(p => new PointF((float)area.AxisX.ValueToPixelPosition(p.XValue), (float)area.AxisY.ValueToPixelPosition(p.YValues[0]))).ToArray();
                var color = SeriesColor(s);
                if (Series[s].ChartType == SeriesChartType.Line && pts.Length > 1)
                    using (var pen = new Pen(color, Math.Max(1, Series[s].BorderWidth))) g.DrawLines(pen, pts);
                var marker = Series[s].ChartType == SeriesChartType.Point && Series[s].MarkerStyle == MarkerStyle.None ? MarkerStyle.Circle : Series[s].MarkerStyle;
                if (marker != MarkerStyle.None)
                    using (var brush = new SolidBrush(color))
                        foreach (var p in pts)
                            if (marker == MarkerStyle.Circle) g.FillEllipse(brush, p.X - 3, p.Y - 3, 6, 6); else g.FillRectangle(brush, p.X - 3, p.Y - 3, 6, 6);
            }
            g.Clip = clip;
        }

        private void DrawLegend(Graphics g, Legend legend, Font font, Rectangle r, int row, bool vertical)
        {
            var widths = Series.Select(s => g.MeasureString(s.Name ?? "", font).Width + 30).ToList();
            float total = vertical ? row * Series.Count : widths.Sum();
            float span = vertical ? r.Height : r.Width;
            float pos = legend.Alignment == StringAlignment.Center ? (span - total) / 2 : legend.Alignment == StringAlignment.Far ? span - total - 4 : 4;
            pos = Math.Max(0, pos);
            using (var text = new SolidBrush(ForeColor))
                for (int i = 0; i < Series.Count; i++)
                {
                    float x = vertical ? r.X + 4 : r.X + pos, y = vertical ? r.Y + pos : r.Y + 2;
                    using (var brush = new SolidBrush(SeriesColor(i))) g.FillRectangle(brush, x, y + row / 2 - 4, 16, 8);
                    g.DrawString(Series[i].Name ?? "", font, text, x + 20, y);
                    pos += vertical ? row : widths[i];
                }
        }
    }
}
