// Stand-in for the Chart control of System.Windows.Forms.DataVisualization.Charting: see Chart.cs.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public class Chart : Control, ISupportInitialize
	{
		public ChartAreaCollection ChartAreas { get; private set; }
		public SeriesCollection Series { get; private set; }
		public TitleCollection Titles { get; private set; }

		/// <summary>Raised while the user moves the cursor with the mouse, before it moves.</summary>
		public event EventHandler<CursorEventArgs> CursorPositionChanging;

		// Nice steps for a date/time axis, in days: 1 s to 1 day.
		static readonly double[] TimeSteps = { 1 / 86400.0, 5 / 86400.0, 10 / 86400.0, 30 / 86400.0,
			1 / 1440.0, 2 / 1440.0, 5 / 1440.0, 10 / 1440.0, 15 / 1440.0, 30 / 1440.0,
			1 / 24.0, 2 / 24.0, 3 / 24.0, 4 / 24.0, 6 / 24.0, 12 / 24.0, 1.0 };

		public Chart()
		{
			ChartAreas = new ChartAreaCollection();
			ChartAreas.Owner = this;
			Series = new SeriesCollection();
			Titles = new TitleCollection();
			BackColor = Color.White;
			SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
		}

		/// <summary>
		/// Both are empty in this stub, so nothing is deferred between them; in the real control
		/// they mark where initialization starts and ends.
		/// </summary>
		public void BeginInit() { }
		public void EndInit() { }

		/// <summary>Draws the chart into the bitmap, within targetBounds.</summary>
		public new void DrawToBitmap(Bitmap bitmap, Rectangle targetBounds)
		{
			using (Graphics g = Graphics.FromImage(bitmap))
				Draw(g, targetBounds);
		}

		protected override void OnPaint(PaintEventArgs e)
		{
			Draw(e.Graphics, ClientRectangle);
			base.OnPaint(e);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (e.Button == MouseButtons.Left)
				MoveCursor(e.Location);
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (e.Button == MouseButtons.Left)
				MoveCursor(e.Location);
		}

		/// <summary>Puts the X cursor of the area under the mouse at the value there, snapped to its interval type.</summary>
		void MoveCursor(Point p)
		{
			Rectangle[] plots = Layout(ClientRectangle, null);
			for (int i = 0; i < ChartAreas.Count; i++) {
				ChartArea area = ChartAreas[i];
				if (!area.CursorX.IsUserEnabled || !plots[i].Contains(p))
					continue;
				double min, max;
				XRange(area, out min, out max);
				double x = min + (p.X - plots[i].Left) * (max - min) / plots[i].Width;
				x = Snap(x, area.CursorX.IntervalType);
				CursorEventArgs args = new CursorEventArgs(area, area.AxisX, x);
				if (CursorPositionChanging != null)
					CursorPositionChanging(this, args);
				// Only the X cursor of an area follows the mouse here, and no
				// CursorPositionChanged is raised after the move, whereas the real control can
				// move the Y cursor too and raises CursorPositionChanged after
				// CursorPositionChanging.
				area.CursorX.MoveTo(args.NewPosition);
				Invalidate();
			}
		}

		static double Snap(double x, DateTimeIntervalType type)
		{
			double unit;
			switch (type) {
				case DateTimeIntervalType.Seconds: unit = 1 / 86400.0; break;
				case DateTimeIntervalType.Minutes: unit = 1 / 1440.0; break;
				case DateTimeIntervalType.Hours: unit = 1 / 24.0; break;
				case DateTimeIntervalType.Days: unit = 1; break;
				default: return x;
			}
			return Math.Round(x / unit) * unit;
		}

		/// <summary>
		/// Months and Years fall through and keep the interval unchanged, as a count of days; the
		/// real control steps such intervals by calendar months and years.
		/// </summary>
		static double ToDays(double interval, DateTimeIntervalType type)
		{
			switch (type) {
				case DateTimeIntervalType.Seconds: return interval / 86400.0;
				case DateTimeIntervalType.Minutes: return interval / 1440.0;
				case DateTimeIntervalType.Hours: return interval / 24.0;
				case DateTimeIntervalType.Days: return interval;
				case DateTimeIntervalType.Weeks: return interval * 7;
				default: return interval;
			}
		}

		IEnumerable<Series> SeriesOf(ChartArea area)
		{
			foreach (Series s in Series)
				if (s.ChartArea == area.Name || (s.ChartArea == "" && ChartAreas.IndexOf(area) == 0))
					yield return s;
		}

		bool IsDateTime(ChartArea area)
		{
			foreach (Series s in SeriesOf(area))
				if (s.XValueType == ChartValueType.DateTime || s.XValueType == ChartValueType.Date || s.XValueType == ChartValueType.Time)
					return true;
			return false;
		}

		void XRange(ChartArea area, out double min, out double max)
		{
			min = area.AxisX.Minimum;
			max = area.AxisX.Maximum;
			double lo = double.MaxValue, hi = double.MinValue;
			foreach (Series s in SeriesOf(area))
				foreach (DataPoint pt in s.Points) { lo = Math.Min(lo, pt.XValue); hi = Math.Max(hi, pt.XValue); }
			if (lo > hi) { lo = 0; hi = 1; }
			if (double.IsNaN(min)) min = lo;
			if (double.IsNaN(max)) max = hi;
			if (max <= min) max = min + 1;
		}

		void YRange(ChartArea area, out double min, out double max, out double step)
		{
			double hi = 0, lo = 0;
			foreach (Series s in SeriesOf(area))
				foreach (DataPoint pt in s.Points) { lo = Math.Min(lo, pt.YValue); hi = Math.Max(hi, pt.YValue); }
			min = double.IsNaN(area.AxisY.Minimum) ? lo : area.AxisY.Minimum;
			max = area.AxisY.Maximum;
			step = NiceStep(((double.IsNaN(max) ? hi : max) - min) / 5);
			if (double.IsNaN(max)) max = Math.Max(min + step, Math.Ceiling(hi / step) * step);
			if (max <= min) max = min + step;
		}

		static double NiceStep(double raw)
		{
			if (raw <= 0 || double.IsNaN(raw)) return 1;
			double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
			double f = raw / mag;
			return (f <= 1 ? 1 : f <= 2 ? 2 : f <= 5 ? 5 : 10) * mag;
		}

		/// <summary>Places the titles (when g is given, draws them) and returns each area's plot rectangle.</summary>
		Rectangle[] Layout(Rectangle bounds, Graphics g)
		{
			int top = bounds.Top + 4;
			foreach (Title t in Titles) {
				if (string.IsNullOrEmpty(t.Text))
					continue;
				Size size = TextRenderer.MeasureText(t.Text, t.Font);
				if (g != null) {
					int x;
					switch (t.Alignment) {
						case ContentAlignment.TopLeft: case ContentAlignment.MiddleLeft: case ContentAlignment.BottomLeft:
							x = bounds.Left + 4; break;
						case ContentAlignment.TopRight: case ContentAlignment.MiddleRight: case ContentAlignment.BottomRight:
							x = bounds.Right - 4 - size.Width; break;
						default:
							x = bounds.Left + (bounds.Width - size.Width) / 2; break;
					}
					using (Brush b = new SolidBrush(ForeColor))
						g.DrawString(t.Text, t.Font, b, x, top);
				}
				top += size.Height + 2;
			}
			Rectangle[] plots = new Rectangle[ChartAreas.Count];
			int slice = ChartAreas.Count == 0 ? 0 : (bounds.Bottom - top) / ChartAreas.Count;
			for (int i = 0; i < plots.Length; i++) {
				int y = top + i * slice;
				// Margins are fixed at 70 pixels on the left and 20 on the right, whatever the
				// label widths, while the real control sizes the plot to its labels by default.
				plots[i] = new Rectangle(bounds.Left + 70, y + 8, Math.Max(1, bounds.Width - 90), Math.Max(1, slice - 32));
			}
			return plots;
		}

		void Draw(Graphics g, Rectangle bounds)
		{
			using (Brush back = new SolidBrush(BackColor))
				g.FillRectangle(back, bounds);
			Rectangle[] plots = Layout(bounds, g);
			for (int i = 0; i < ChartAreas.Count; i++)
				DrawArea(g, ChartAreas[i], plots[i]);
		}

		void DrawArea(Graphics g, ChartArea area, Rectangle plot)
		{
			double xmin, xmax, ymin, ymax, ystep;
			XRange(area, out xmin, out xmax);
			YRange(area, out ymin, out ymax, out ystep);
			bool dates = IsDateTime(area);
			Font font = Font;
			g.FillRectangle(Brushes.White, plot);

			// Grids and labels of X: the minor grid, then the major grid with its labels.
			Axis ax = area.AxisX;
			if (ax.MinorGrid.Enabled && !double.IsNaN(ax.MinorGrid.Interval))
				DrawXGrid(g, plot, xmin, xmax, ToDays(ax.MinorGrid.Interval, ax.MinorGrid.IntervalType), ax.MinorGrid.LineColor, null, false, font);
			double major = double.IsNaN(ax.MajorGrid.Interval) ? double.NaN : (dates ? ToDays(ax.MajorGrid.Interval, ax.MajorGrid.IntervalType) : ax.MajorGrid.Interval);
			if (double.IsNaN(major) || (xmax - xmin) / major > 48) {
				major = NiceStep((xmax - xmin) / 10);
				if (dates)
					foreach (double step in TimeSteps) { major = step; if ((xmax - xmin) / step <= 12) break; }
			}
			// Major X lines are always light gray here, ignoring MajorGrid.LineColor, which the
			// real control uses.
			DrawXGrid(g, plot, xmin, xmax, major, ax.MajorGrid.Enabled ? Color.LightGray : Color.Empty, ax.LabelStyle.Format, dates, font);

			// Grid and labels of Y.
			for (double y = Math.Ceiling(ymin / ystep) * ystep; y <= ymax + ystep / 1000; y += ystep) {
				int py = plot.Bottom - (int)((y - ymin) * plot.Height / (ymax - ymin));
				// Y lines are drawn whatever AxisY.MajorGrid sets, while the real control honors
				// its Enabled, Interval and LineColor.
				g.DrawLine(Pens.LightGray, plot.Left, py, plot.Right, py);
				string label = y.ToString(area.AxisY.LabelStyle.Format);
				SizeF size = g.MeasureString(label, font);
				g.DrawString(label, font, Brushes.Black, plot.Left - size.Width - 3, py - size.Height / 2);
			}

			// Axis lines.
			using (Pen px = new Pen(ax.LineColor), py = new Pen(area.AxisY.LineColor)) {
				g.DrawLine(px, plot.Left, plot.Bottom, plot.Right, plot.Bottom);
				g.DrawLine(py, plot.Left, plot.Top, plot.Left, plot.Bottom);
			}

			// The Y axis title, one character a line when stacked.
			if (!string.IsNullOrEmpty(area.AxisY.Title)) {
				// Only the Y axis title is drawn in this stub; AxisX.Title is never drawn, unlike
				// in the real control.
				string text = area.AxisY.Title;
				if (area.AxisY.TextOrientation == TextOrientation.Stacked)
					text = string.Join("\n", Array.ConvertAll(text.ToCharArray(), ch => ch.ToString()));
				SizeF size = g.MeasureString(text, area.AxisY.TitleFont);
				g.DrawString(text, area.AxisY.TitleFont, Brushes.Black, plot.Left - 68, plot.Top + (plot.Height - size.Height) / 2);
			}

			// Line series against the axes' minimum and maximum, clipped to the plot.
			Region clip = g.Clip;
			g.SetClip(plot);
			foreach (Series s in SeriesOf(area)) {
				List<PointF> points = new List<PointF>();
				foreach (DataPoint pt in s.Points)
					points.Add(new PointF(plot.Left + (float)((pt.XValue - xmin) * plot.Width / (xmax - xmin)),
					                      plot.Bottom - (float)((pt.YValue - ymin) * plot.Height / (ymax - ymin))));
				using (Pen pen = new Pen(s.Color, 1)) {
					if (s.ChartType == SeriesChartType.Line && points.Count > 1)
						g.DrawLines(pen, points.ToArray());
					else
						foreach (PointF p in points)
							g.DrawRectangle(pen, p.X - 1, p.Y - 1, 2, 2);
				}
			}

			// The cursor line.
			Cursor c = area.CursorX;
			if (!double.IsNaN(c.Position) && c.Position >= xmin && c.Position <= xmax) {
				float x = plot.Left + (float)((c.Position - xmin) * plot.Width / (xmax - xmin));
				using (Pen pen = new Pen(c.LineColor, c.LineWidth)) {
					pen.DashStyle = DashStyleOf(c.LineDashStyle);
					g.DrawLine(pen, x, plot.Top, x, plot.Bottom);
				}
			}
			g.Clip = clip;
		}

		static void DrawXGrid(Graphics g, Rectangle plot, double min, double max, double step, Color color, string format, bool dates, Font font)
		{
			if (step <= 0 || (max - min) / step > 2000)
				return;
			using (Pen pen = new Pen(color.IsEmpty ? Color.Transparent : color)) {
				for (double x = Math.Ceiling(min / step - 1e-9) * step; x <= max + step / 1e6; x += step) {
					int px = plot.Left + (int)((x - min) * plot.Width / (max - min));
					if (!color.IsEmpty)
						g.DrawLine(pen, px, plot.Top, px, plot.Bottom);
					if (format == null)
						continue;
					g.DrawLine(Pens.Black, px, plot.Bottom, px, plot.Bottom + 4);
					string label = dates ? DateTime.FromOADate(x).ToString(format == "" ? "HH:mm" : format) : x.ToString(format);
					SizeF size = g.MeasureString(label, font);
					g.DrawString(label, font, Brushes.Black, px - size.Width / 2, plot.Bottom + 5);
				}
			}
		}

		static DashStyle DashStyleOf(ChartDashStyle style)
		{
			switch (style) {
				case ChartDashStyle.Dash: return DashStyle.Dash;
				case ChartDashStyle.DashDot: return DashStyle.DashDot;
				case ChartDashStyle.DashDotDot: return DashStyle.DashDotDot;
				case ChartDashStyle.Dot: return DashStyle.Dot;
				default: return DashStyle.Solid;
			}
		}
	}
}
