// Stand-in for the chart control of System.Windows.Forms.DataVisualization (Mono ships it as an
// empty shell that throws). It holds only the members RaldaDex's report form calls: chart areas
// with their axes, grids and cursor, line series, titles, the CursorPositionChanging event and
// DrawToBitmap. It draws the line series against the axes' minimum and maximum, the titles, the
// axis title and labels, the grid and the cursor line.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace System.Windows.Forms.DataVisualization.Charting
{
	public enum DateTimeIntervalType { Auto, Number, Years, Months, Weeks, Days, Hours, Minutes, Seconds, Milliseconds, NotSet }
	public enum ChartValueType { Auto, Double, Single, Int32, Int64, UInt32, UInt64, String, DateTime, Date, Time }
	public enum SeriesChartType { Point, Line }
	public enum ChartDashStyle { NotSet, Dash, DashDot, DashDotDot, Dot, Solid }
	public enum TextOrientation { Auto, Horizontal, Rotated90, Rotated270, Stacked }

	/// <summary>Elements kept in order and found by name; Add(name) makes a new one.</summary>
	public class NamedCollection<T> : Collection<T> where T : class, INamed, new()
	{
		public T this[string name]
		{
			get {
				foreach (T item in this)
					if (item.Name == name)
						return item;
				throw new ArgumentException("No element named " + name);
			}
		}

		public T Add(string name)
		{
			T item = new T();
			item.Name = name;
			Add(item);
			return item;
		}
	}

	public interface INamed { string Name { get; set; } }

	public class ChartAreaCollection : NamedCollection<ChartArea>
	{
		internal Chart Owner;

		protected override void InsertItem(int index, ChartArea item)
		{
			item.Owner = Owner;
			base.InsertItem(index, item);
			// A new area is redrawn, as the real control redraws on every change.
			if (Owner != null)
				Owner.Invalidate();
		}
	}
	public class SeriesCollection : NamedCollection<Series> { }
	public class TitleCollection : NamedCollection<Title> { }

	public class Title : INamed
	{
		public string Name { get; set; }
		public string Text { get; set; }
		public ContentAlignment Alignment { get; set; }
		public Font Font { get; set; }

		public Title() { Name = ""; Text = ""; Alignment = ContentAlignment.TopCenter; Font = new Font("Arial", 8F); }
	}

	public class Grid
	{
		public bool Enabled { get; set; }
		public double Interval { get; set; }
		public DateTimeIntervalType IntervalType { get; set; }
		public Color LineColor { get; set; }

		public Grid(bool enabled) { Enabled = enabled; Interval = double.NaN; IntervalType = DateTimeIntervalType.Auto; LineColor = Color.Black; }
	}

	public class TickMark
	{
		public double Interval { get; set; }

		public TickMark() { Interval = double.NaN; }
	}

	public class LabelStyle
	{
		public string Format { get; set; }

		public LabelStyle() { Format = ""; }
	}

	public class Axis
	{
		public Grid MajorGrid { get; private set; }
		public Grid MinorGrid { get; private set; }
		public TickMark MajorTickMark { get; private set; }
		public LabelStyle LabelStyle { get; private set; }
		public Color LineColor { get; set; }
		public string Title { get; set; }
		public Font TitleFont { get; set; }
		public StringAlignment TitleAlignment { get; set; }
		public TextOrientation TextOrientation { get; set; }
		/// <summary>NaN lets the drawing take the bound from the data.</summary>
		public double Minimum { get; set; }
		public double Maximum { get; set; }

		public Axis()
		{
			MajorGrid = new Grid(true);
			MinorGrid = new Grid(false);
			MajorTickMark = new TickMark();
			LabelStyle = new LabelStyle();
			LineColor = Color.Black;
			Title = "";
			TitleFont = new Font("Arial", 8F);
			TitleAlignment = StringAlignment.Center;
			Minimum = double.NaN;
			Maximum = double.NaN;
		}
	}

	public class Cursor
	{
		internal ChartArea Area;
		public int LineWidth { get; set; }
		public ChartDashStyle LineDashStyle { get; set; }
		public Color LineColor { get; set; }
		public Color SelectionColor { get; set; }
		public DateTimeIntervalType IntervalType { get; set; }
		public bool IsUserEnabled { get; set; }
		/// <summary>NaN while no position is set.</summary>
		public double Position { get; private set; }

		public Cursor() { LineWidth = 1; LineDashStyle = ChartDashStyle.Solid; LineColor = Color.Red; SelectionColor = Color.LightGray; IntervalType = DateTimeIntervalType.Auto; Position = double.NaN; }

		/// <summary>Moves the cursor line; like the real control, this raises no event.</summary>
		public void SetCursorPosition(double newPosition)
		{
			Position = newPosition;
			if (Area != null && Area.Owner != null)
				Area.Owner.Invalidate();
		}

		internal void MoveTo(double newPosition) { Position = newPosition; }
	}

	public class ChartArea : INamed
	{
		internal Chart Owner;
		public string Name { get; set; }
		public Axis AxisX { get; private set; }
		public Axis AxisY { get; private set; }
		public Cursor CursorX { get; private set; }
		public Cursor CursorY { get; private set; }

		public ChartArea() : this("") { }

		public ChartArea(string name)
		{
			Name = name;
			AxisX = new Axis();
			AxisY = new Axis();
			CursorX = new Cursor();
			CursorY = new Cursor();
			CursorX.Area = this;
			CursorY.Area = this;
		}
	}

	public class DataPoint
	{
		public double XValue { get; set; }
		public double YValue { get; set; }
	}

	public class DataPointCollection : Collection<DataPoint>
	{
		/// <summary>Appends a point and returns its index.</summary>
		public int AddXY(double xValue, double yValue)
		{
			Add(new DataPoint { XValue = xValue, YValue = yValue });
			return Count - 1;
		}
	}

	public class Series : INamed
	{
		public string Name { get; set; }
		public string ChartArea { get; set; }
		public ChartValueType XValueType { get; set; }
		public ChartValueType YValueType { get; set; }
		public SeriesChartType ChartType { get; set; }
		public bool IsValueShownAsLabel { get; set; }
		public string LegendText { get; set; }
		public bool IsVisibleInLegend { get; set; }
		public Color Color { get; set; }
		public DataPointCollection Points { get; private set; }

		public Series() { Name = ""; ChartArea = ""; LegendText = ""; IsVisibleInLegend = true; Color = Color.Blue; ChartType = SeriesChartType.Line; Points = new DataPointCollection(); }
	}

	public class CursorEventArgs : EventArgs
	{
		public ChartArea ChartArea { get; private set; }
		public Axis Axis { get; private set; }
		public double NewPosition { get; set; }

		public CursorEventArgs(ChartArea chartArea, Axis axis, double newPosition) { ChartArea = chartArea; Axis = axis; NewPosition = newPosition; }
	}
}
