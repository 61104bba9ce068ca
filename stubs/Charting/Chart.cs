// Stand-in for MS Chart (System.Windows.Forms.DataVisualization.Charting): Mono ships the assembly
// but every member throws NotImplementedException. This holds the members 001_FenvoTia's dashboard
// charts call and draws their series from the bound data: line (with markers) or column charts,
// titles, axis label formats and angles.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Column, Bar, Line, Point }
    public enum MarkerStyle { None, Square, Circle, Diamond }
    public enum ChartColorPalette { None, Pastel, BrightPastel, Bright }

    public class NamedCollection<T> : Collection<T> where T : INamed
    {
        public T this[string name] { get { return this.First(i => i.Name == name); } }
    }

    public interface INamed { string Name { get; set; } }

    public class LabelStyle
    {
        public string Format { get; set; } = "";
        public int Angle { get; set; }
    }

    public class Axis
    {
        public LabelStyle LabelStyle { get; set; } = new LabelStyle();
        public double Interval { get; set; }
    }

    public class ChartArea : INamed
    {
        public string Name { get; set; }
        public Axis AxisX { get; set; } = new Axis();
        public Axis AxisY { get; set; } = new Axis();
    }

    public class Legend : INamed
    {
        public string Name { get; set; }
        public bool Enabled { get; set; } = true;
    }

    public class Title : INamed
    {
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public Font Font { get; set; } = new Font(FontFamily.GenericSansSerif, 10F, FontStyle.Bold);
        public Color ForeColor { get; set; } = Color.Black;
        public int BorderWidth { get; set; }
    }

    public class DataPoint
    {
        public string AxisLabel { get; set; } = "";
        public double[] YValues { get; set; } = new double[1];
    }

    public class Series : INamed
    {
        public Series() { }
        public Series(string name) { Name = name; }
        public string Name { get; set; }
        public string ChartArea { get; set; }
        public string Legend { get; set; }
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public MarkerStyle MarkerStyle { get; set; }
        public int BorderWidth { get; set; } = 1;
        public int MarkerSize { get; set; } = 5;
        public string XValueMember { get; set; }
        public string YValueMembers { get; set; }
        public string ToolTip { get; set; }
        public Collection<DataPoint> Points { get; } = new Collection<DataPoint>();
    }

    public class SeriesCollection : NamedCollection<Series>
    {
        public Series Add(string name)
        {
            Series s = new Series(name);
            Add(s);
            return s;
        }
    }

    public class Chart : Control, ISupportInitialize
    {
        public NamedCollection<ChartArea> ChartAreas { get; } = new NamedCollection<ChartArea>();
        public NamedCollection<Legend> Legends { get; } = new NamedCollection<Legend>();
        public SeriesCollection Series { get; } = new SeriesCollection();
        public NamedCollection<Title> Titles { get; } = new NamedCollection<Title>();
        public ChartColorPalette Palette { get; set; }
        private object dataSource;
        private bool bound;

        public Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
        }

        public object DataSource
        {
            get { return dataSource; }
            set { dataSource = value; bound = false; Invalidate(); }
        }

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>
        /// Fills each series' points from the data source's rows (a table, or a data set's first
        /// table): X from XValueMember, Y from YValueMembers.
        /// </summary>
        public void DataBind()
        {
            DataTable table = dataSource as DataTable ?? (dataSource as DataSet)?.Tables.Cast<DataTable>().FirstOrDefault();
            bound = true;
            if (table == null)
                return;
            foreach (Series s in Series)
            {
                s.Points.Clear();
                if (s.XValueMember == null || s.YValueMembers == null || !table.Columns.Contains(s.XValueMember) || !table.Columns.Contains(s.YValueMembers))
                    continue;
                foreach (DataRow r in table.Rows)
                {
                    object x = r[s.XValueMember];
                    s.Points.Add(new DataPoint()
                    {
                        AxisLabel = x is DateTime ? ((DateTime)x).ToShortDateString() : Convert.ToString(x),
                        YValues = new[] { r[s.YValueMembers] == DBNull.Value ? 0 : Convert.ToDouble(r[s.YValueMembers]) }
                    });
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!bound)
                DataBind();
            Graphics g = e.Graphics;
            Rectangle area = ClientRectangle;
            area.Inflate(-8, -8);
            foreach (Title t in Titles.Where(t => t.Text != ""))
            {
                using (Brush b = new SolidBrush(t.ForeColor))
                    g.DrawString(t.Text, t.Font, b, new RectangleF(area.Left, area.Top, area.Width, t.Font.Height + 4), new StringFormat() { Alignment = StringAlignment.Center });
                area.Y += t.Font.Height + 6;
                area.Height -= t.Font.Height + 6;
            }
            ChartArea ca = ChartAreas.FirstOrDefault() ?? new ChartArea();
            Series[] series = Series.Where(s => s.Points.Count > 0).ToArray();
            if (series.Length == 0 || area.Width < 60 || area.Height < 60)
                return;
            double max = Math.Max(series.Max(s => s.Points.Max(p => p.YValues[0])), 0.01);
            int bottomLabels = ca.AxisX.LabelStyle.Angle == 90 ? 70 : 20;
            Rectangle plot = new Rectangle(area.Left + 60, area.Top, area.Width - 64, area.Height - bottomLabels);
            if (plot.Height < 20)
                return;
            g.DrawLine(Pens.Gray, plot.Left, plot.Top, plot.Left, plot.Bottom);
            g.DrawLine(Pens.Gray, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
            for (int i = 0; i <= 4; i++)
            {
                double v = max * i / 4;
                float y = plot.Bottom - (float)(plot.Height * i / 4.0);
                g.DrawString(v.ToString(ca.AxisY.LabelStyle.Format), Font, Brushes.Black, new RectangleF(area.Left, y - 7, 58, 14), new StringFormat() { Alignment = StringAlignment.Far });
            }
            Color[] colors = { Color.SteelBlue, Color.SeaGreen, Color.IndianRed, Color.Goldenrod };
            for (int si = 0; si < series.Length; si++)
            {
                Series s = series[si];
                int n = s.Points.Count;
                float step = plot.Width / (float)n;
                PointF[] pts = s.Points.Select((p, i) => new PointF(plot.Left + step * (i + 0.5f), plot.Bottom - (float)(plot.Height * p.YValues[0] / max))).ToArray();
                using (Brush b = new SolidBrush(colors[si % colors.Length]))
                using (Pen pen = new Pen(colors[si % colors.Length], Math.Max(1, s.BorderWidth)))
                {
                    if (s.ChartType == SeriesChartType.Line)
                    {
                        if (n > 1)
                            g.DrawLines(pen, pts);
                        if (s.MarkerStyle != MarkerStyle.None)
                            foreach (PointF p in pts)
                                g.FillRectangle(b, p.X - s.MarkerSize / 2f, p.Y - s.MarkerSize / 2f, s.MarkerSize, s.MarkerSize);
                    }
                    else
                    {
                        foreach (PointF p in pts)
                            g.FillRectangle(b, p.X - step * 0.35f, p.Y, step * 0.7f, plot.Bottom - p.Y);
                    }
                }
                for (int i = 0; i < n; i++)
                {
                    var state = g.Save();
                    g.TranslateTransform(pts[i].X, plot.Bottom + 2);
                    g.RotateTransform(ca.AxisX.LabelStyle.Angle);
                    g.DrawString(s.Points[i].AxisLabel, Font, Brushes.Black, ca.AxisX.LabelStyle.Angle == 0 ? -step / 2 : 0, 0);
                    g.Restore(state);
                }
            }
        }
    }
}
