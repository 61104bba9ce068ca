// Chart control stand-in (System.Windows.Forms.DataVisualization.Charting) for Mono, whose own build
// of it is not implemented. It keeps series of data points, binds them from a DataTable/DataView/
// DataSet (XValueMember, YValueMembers) and draws line, column, stacked column and range-bar series
// on one chart area with plain GDI+, under the chart's titles. A data source set without a DataBind
// call is bound when the chart is drawn, as the control does.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Point, Line, Column, StackedColumn, RangeBar }
    public enum MarkerStyle { None, Square, Circle }
    public enum ChartValueType { Auto, Double, String, DateTime, Date, Time }
    public enum ChartColorPalette { None, Bright, Grayscale, Excel, Light, Pastel, EarthTones, SemiTransparent, Berry, Chocolate, Fire, SeaGreen, BrightPastel }

    public class NamedCollection<T> : Collection<T>
    {
        readonly Func<T, string> name;
        internal NamedCollection(Func<T, string> name) { this.name = name; }
        public T this[string key] => this.First(x => name(x) == key);
    }

    public class Chart : Control, ISupportInitialize
    {
        public Chart()
        {
            Series = new SeriesCollection(this);
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
        }

        public NamedCollection<ChartArea> ChartAreas { get; } = new NamedCollection<ChartArea>(a => a.Name);
        public NamedCollection<Legend> Legends { get; } = new NamedCollection<Legend>(l => l.Name);
        public SeriesCollection Series { get; }
        public NamedCollection<Title> Titles { get; } = new NamedCollection<Title>(t => t.Name);
        /// <summary>
        /// Palette is kept but never read: series colours come from a fixed list of four, taken in
        /// turn by series order.
        /// </summary>
        public ChartColorPalette Palette { get; set; }
        object dataSource;
        bool bound;
        public object DataSource { get => dataSource; set { dataSource = value; bound = false; Invalidate(); } }

        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        // Fills each series from the data source's rows: the X member and one Y member per value.
        public void DataBind()
        {
            bound = true;
            var source = DataSource is DataSet ds ? ds.Tables[0].DefaultView : DataSource is DataTable dt ? dt.DefaultView : (IEnumerable)DataSource;
            foreach (var s in Series.Where(s => !string.IsNullOrEmpty(s.YValueMembers)))
            {
                s.Points.Clear();
                foreach (var row in source)
                {
                    var get = (Func<string, object>)(m => row is DataRowView r ? r[m] : TypeDescriptor.GetProperties(row)[m].GetValue(row));
                    s.Points.AddXY(string.IsNullOrEmpty(s.XValueMember) ? null : get(s.XValueMember), s.YValueMembers.Split(',').Select(m => get(m.Trim())).ToArray());
                }
            }
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!bound && DataSource != null) DataBind();
            var g = e.Graphics;
            // Only the first chart area is drawn, and every series goes on it whatever its
            // ChartArea says, while the real control draws each area with its own series.
            var area = ChartAreas.Count > 0 ? ChartAreas[0] : new ChartArea();
            int top = 20;
            foreach (var t in Titles.Where(t => t.Text != ""))
            {
                using (var b = new SolidBrush(t.ForeColor)) g.DrawString(t.Text, t.Font, b, new RectangleF(0, top - 16, Width, t.Font.Height + 4), new StringFormat { Alignment = StringAlignment.Center });
                top += t.Font.Height + 4;
            }
            int under = area.AxisX.LabelStyle.Angle != 0 ? 110 : 70;
            var plot = new Rectangle(70, top, Math.Max(10, Width - 100), Math.Max(10, Height - top - under + 20));
            var shown = Series.Where(s => s.Points.Count > 0).ToList();
            bool bars = shown.Any(s => s.ChartType == SeriesChartType.RangeBar);
            int n = shown.Count == 0 ? 1 : shown.Max(s => s.Points.Count);
            var ys = shown.SelectMany(s => s.ChartType == SeriesChartType.StackedColumn ? s.Points.Select((p, i) => Stack(shown, i)) : s.Points.SelectMany(p => p.YValues)).DefaultIfEmpty(0).ToList();
            // The axis bounds and step are not rounded to even values as the real control rounds
            // them: unless set, the value axis runs from 0 (or the lowest value, if below 0) to
            // the highest value in five equal steps.
            double min = double.IsNaN(area.AxisY.Minimum) ? Math.Min(0, ys.Min()) : area.AxisY.Minimum;
            double max = double.IsNaN(area.AxisY.Maximum) ? Math.Max(ys.Max(), min + 1) : area.AxisY.Maximum;
            g.DrawRectangle(Pens.Gray, plot);
            // value axis (vertical, or horizontal for range bars) with its labels
            double step = double.IsNaN(area.AxisY.Interval) ? (max - min) / 5 : area.AxisY.Interval;
            for (double v = min; v <= max + step / 1000 && step > 0; v += step)
            {
                string label = area.AxisY.LabelStyle.Format != "" && area.AxisY.LabelStyle.Format.Contains("h") ? DateTime.FromOADate(v).ToString(area.AxisY.LabelStyle.Format) : v.ToString(area.AxisY.LabelStyle.Format == "" ? "0.##" : area.AxisY.LabelStyle.Format);
                if (bars) g.DrawString(label, Font, Brushes.Black, plot.Left + (float)((v - min) / (max - min) * plot.Width) - 20, plot.Bottom + 4);
                else g.DrawString(label, Font, Brushes.Black, 2, plot.Bottom - (float)((v - min) / (max - min) * plot.Height) - 6);
            }
            Color[] colors = { Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Firebrick };
            float slot = (bars ? plot.Height : plot.Width) / (float)n;
            for (int si = 0; si < shown.Count; si++)
            {
                var s = shown[si];
                using (var brush = new SolidBrush(colors[si % colors.Length]))
                using (var pen = new Pen(brush.Color, Math.Max(1, s.BorderWidth)))
                {
                    var line = new List<PointF>();
                    for (int i = 0; i < s.Points.Count; i++)
                    {
                        var p = s.Points[i];
                        float Y(double v) => plot.Bottom - (float)((v - min) / (max - min) * plot.Height);
                        float X(double v) => plot.Left + (float)((v - min) / (max - min) * plot.Width);
                        // Points are placed by their index and their XValue is ignored, as if
                        // IsXValueIndexed were always set; the X labels are the points' AxisLabel
                        // text.
                        if (i < n) (bars ? (Action)(() => g.DrawString(p.AxisLabel, Font, Brushes.Black, 2, plot.Top + slot * i + slot / 2 - 6)) : () => Label(g, p.AxisLabel, plot.Left + slot * i, plot.Bottom + 4, area.AxisX.LabelStyle.Angle))();
                        switch (s.ChartType)
                        {
                            case SeriesChartType.RangeBar:
                                g.FillRectangle(brush, X(p.YValues[0]), plot.Top + slot * i + slot * 0.15f, Math.Max(1, X(p.YValues[1]) - X(p.YValues[0])), slot * 0.7f);
                                break;
                            case SeriesChartType.StackedColumn:
                                double below = Stack(shown.Take(si).ToList(), i);
                                g.FillRectangle(brush, plot.Left + slot * i + slot * 0.15f, Y(below + p.YValues[0]), slot * 0.7f, Y(below) - Y(below + p.YValues[0]));
                                break;
                            case SeriesChartType.Column:
                                g.FillRectangle(brush, plot.Left + slot * i + slot * 0.15f, Y(p.YValues[0]), slot * 0.7f, Y(min) - Y(p.YValues[0]));
                                break;
                            // Point series also land here, so their points are joined by a line,
                            // which the real Point chart type does not draw; markers appear only
                            // when MarkerStyle is set.
                            default:
                                var pt = new PointF(plot.Left + slot * i + slot / 2, Y(p.YValues[0]));
                                line.Add(pt);
                                if (s.MarkerStyle != MarkerStyle.None) g.FillRectangle(brush, pt.X - s.MarkerSize / 2f, pt.Y - s.MarkerSize / 2f, s.MarkerSize, s.MarkerSize);
                                break;
                        }
                    }
                    if (line.Count > 1) g.DrawLines(pen, line.ToArray());
                }
                // The legend shrinks to the series names written in series colour in the plot's
                // top-right corner; Series.Legend is not read.
                if (Legends.Any(l => l.Enabled)) g.DrawString(s.Name, Font, new SolidBrush(colors[si % colors.Length]), plot.Right - 120, plot.Top + 4 + 14 * si);
            }
        }

        // An X label, turned by the axis's label angle (90 reads downwards).
        void Label(Graphics g, string text, float x, float y, int angle)
        {
            var state = g.Save();
            g.TranslateTransform(x, y);
            g.RotateTransform(angle);
            g.DrawString(text, Font, Brushes.Black, 0, angle == 0 ? 0 : -Font.Height);
            g.Restore(state);
        }

        static double Stack(List<Series> series, int i) =>
            series.Where(s => s.ChartType == SeriesChartType.StackedColumn && i < s.Points.Count).Sum(s => s.Points[i].YValues[0]);
    }

    public class SeriesCollection : NamedCollection<Series>
    {
        readonly Chart chart;
        internal SeriesCollection(Chart chart) : base(s => s.Name) { this.chart = chart; }
        public Series Add(string name) { var s = new Series { Name = name, ChartArea = chart.ChartAreas.Count > 0 ? chart.ChartAreas[0].Name : "" }; Add(s); return s; }
    }

    public class Series
    {
        readonly Dictionary<string, string> custom = new Dictionary<string, string>();
        public Series() { Points = new DataPointCollection(this); }
        public string Name { get; set; } = "";
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public bool IsXValueIndexed { get; set; }
        public ChartValueType XValueType { get; set; }
        public ChartValueType YValueType { get; set; }
        public int YValuesPerPoint { get; set; } = 1;
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public int BorderWidth { get; set; } = 1;
        public string XValueMember { get; set; } = "";
        public string YValueMembers { get; set; } = "";
        public string ToolTip { get; set; } = "";
        public DataPointCollection Points { get; }
        /// <summary>
        /// Custom properties, ToolTip and Area3DStyle.Enable3D are stored but have no effect on
        /// drawing here.
        /// </summary>
        public string this[string name] { get => custom.TryGetValue(name, out var v) ? v : null; set => custom[name] = value; }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        readonly Series series;
        internal DataPointCollection(Series series) { this.series = series; }

        // Dates become OLE Automation dates (time-of-day only for a Time series); other X values label the point.
        public int AddXY(object xValue, params object[] yValue)
        {
            double Y(object v) => v is DateTime d ? (series.YValueType == ChartValueType.Time ? d.TimeOfDay.TotalDays : d.ToOADate()) : v == null || v is DBNull ? 0 : Convert.ToDouble(v);
            var p = new DataPoint
            {
                XValue = xValue is DateTime dx ? dx.ToOADate() : xValue != null && !(xValue is string) && !(xValue is DBNull) ? Convert.ToDouble(xValue) : Count + 1,
                AxisLabel = xValue is DateTime dl ? dl.ToShortDateString() : Convert.ToString(xValue),
                YValues = yValue.Select(Y).ToArray()
            };
            Add(p);
            return Count - 1;
        }
    }

    public class DataPoint
    {
        public double XValue { get; set; }
        public double[] YValues { get; set; } = new double[0];
        public string AxisLabel { get; set; } = "";
    }

    public class ChartArea
    {
        public string Name { get; set; } = "";
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public ChartArea3DStyle Area3DStyle { get; } = new ChartArea3DStyle();
    }

    public class Axis
    {
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
        public double Interval { get; set; } = double.NaN;
        public LabelStyle LabelStyle { get; set; } = new LabelStyle();
    }

    public class LabelStyle
    {
        public string Format { get; set; } = "";
        public int Angle { get; set; }
    }

    public class ChartArea3DStyle { public bool Enable3D { get; set; } }

    public class Legend
    {
        public string Name { get; set; } = "";
        public bool Enabled { get; set; } = true;
    }

    public class Title
    {
        public string Name { get; set; } = "";
        public string Text { get; set; } = "";
        public Font Font { get; set; } = new Font(FontFamily.GenericSansSerif, 10F, FontStyle.Bold);
        public Color ForeColor { get; set; } = Color.Black;
        public int BorderWidth { get; set; }
    }
}
