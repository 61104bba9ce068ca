namespace FenvoTia.DashboardWidgets
{
    partial class BarGraphPanel
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.Windows.Forms.DataVisualization.Charting.ChartArea chartArea1 = new System.Windows.Forms.DataVisualization.Charting.ChartArea();
            System.Windows.Forms.DataVisualization.Charting.Legend legend1 = new System.Windows.Forms.DataVisualization.Charting.Legend();
            System.Windows.Forms.DataVisualization.Charting.Series series1 = new System.Windows.Forms.DataVisualization.Charting.Series();
            System.Windows.Forms.DataVisualization.Charting.Title title1 = new System.Windows.Forms.DataVisualization.Charting.Title();
            this.chtBasicChart = new System.Windows.Forms.DataVisualization.Charting.Chart();
            ((System.ComponentModel.ISupportInitialize)(this.chtBasicChart)).BeginInit();
            this.SuspendLayout();
            // 
            // chtBasicChart
            // 
            this.chtBasicChart.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            chartArea1.Name = "ChartArea1";
            this.chtBasicChart.ChartAreas.Add(chartArea1);
            this.chtBasicChart.Dock = System.Windows.Forms.DockStyle.Fill;
            legend1.Enabled = false;
            legend1.Name = "Legend1";
            this.chtBasicChart.Legends.Add(legend1);
            this.chtBasicChart.Location = new System.Drawing.Point(0, 0);
            this.chtBasicChart.Name = "chtBasicChart";
            this.chtBasicChart.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Pastel;
            series1.ChartArea = "ChartArea1";
            series1.Legend = "Legend1";
            series1.Name = "Series1";
            this.chtBasicChart.Series.Add(series1);
            this.chtBasicChart.Size = new System.Drawing.Size(447, 338);
            this.chtBasicChart.TabIndex = 0;
            this.chtBasicChart.Text = "chart1";
            title1.BorderWidth = 0;
            title1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            title1.ForeColor = System.Drawing.Color.MidnightBlue;
            title1.Name = "ttl1";
            this.chtBasicChart.Titles.Add(title1);
            // 
            // BarGraphPanel
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.chtBasicChart);
            this.Name = "BarGraphPanel";
            this.Size = new System.Drawing.Size(447, 338);
            ((System.ComponentModel.ISupportInitialize)(this.chtBasicChart)).EndInit();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.DataVisualization.Charting.Chart chtBasicChart;
    }
}
