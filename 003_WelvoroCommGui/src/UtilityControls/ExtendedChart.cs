/*
 * Draws an XY line chart, with gridded and labelled axes, an optional title and an optional
 * legend, either on screen or into a bitmap. InitializeChart stores the axis settings and lines
 * and schedules a repaint, and HideAxis switches to drawing only the lines. OnPaint and
 * RenderToBitmap both call PaintChart, which computes the axis ranges, lays out the plot area,
 * draws the border, grid, titles and legend, and then draws the lines. The four fields set by
 * InitializeChart and HideAxis are the only state shared between paints. Until InitializeChart has
 * been called, each paint fills only the background.
 */
namespace Welvoro.Comm.Gui.UtilityControls
{
  using System;
  using System.Collections.Generic;
  using System.Drawing;
  using System.Drawing.Drawing2D;
  using System.Windows.Forms;
  using Welvoro.Comm.AtomLists;
  using Welvoro.Comm.Guids;

  /// <summary>
  /// Lightweight 2D XY chart drawn from raw plot data -- labelled, gridded axes with a
  /// data border, optional title, optional legend. The live control and the offscreen
  /// bitmap share the same paint routine and therefore the same geometry.
  /// </summary>
  public class ExtendedChart : Control
  {
    /// <summary>
    /// Holds the axis bounds, labels and orientation. It is null until InitializeChart runs, and
    /// while it is null PaintChart stops after the background fill.
    /// </summary>
    private ChartComm m_chartData;
    /// <summary>
    /// Starts empty so the range and layout passes can iterate before InitializeChart. Once any
    /// line has points, this is the caller's own list object, not a copy.
    /// </summary>
    private List<ChartLineComm> m_lines = new List<ChartLineComm>();
    /// <summary>
    /// False when every line is empty. PaintChart then draws nothing but the background.
    /// </summary>
    private bool m_hasPoints;
    /// <summary>
    /// Set by HideAxis. No method here clears it, so once the chrome is hidden it stays hidden on
    /// this control and in its bitmaps.
    /// </summary>
    private bool m_chromeHidden;

    /// <summary>
    /// The requested tick count, handed to ChartScale.NiceTicks for both axes.
    /// </summary>
    private const int TargetTicks = 5;
    private const int TickLength = 4;
    /// <summary>
    /// Serves as the outer padding and as the gap after each reserved band (title, tick labels,
    /// axis labels, legend).
    /// </summary>
    private const int AxisMargin = 6;
    private const int LegendSwatchSize = 10;
    private static readonly Color GridColor = ColorTranslator.FromHtml("#e0e0e0");
    private static readonly Color InkColor = ColorTranslator.FromHtml("#1a1a1a");

    public ExtendedChart()
    {
      // The layout depends on the whole client size, so a resize must repaint everything and not
      // just the newly exposed strip.
      this.SetStyle(ControlStyles.ResizeRedraw, true);
      this.DoubleBuffered = true;
      // PaintChart fills with BackColor, so bitmaps rendered by RenderToBitmap also get this white
      // background.
      this.BackColor = Color.White;
    }

    /// <summary>
    /// Supplies the plot's axis settings and line data, then requests a repaint. The
    /// &quot;no data to graph&quot; state is derived from the lines themselves, so a
    /// stale "ready" flag can never leave an empty chart showing a blank area.
    /// </summary>
    public void InitializeChart(ChartComm chartData, List<ChartLineComm> lines)
    {
      m_chartData = chartData;
      // A set in which every line is empty, for example two lines with zero points each, is
      // swapped for an empty list. The range pass then never iterates stale, pointless lines.
      m_hasPoints = HasAnyPoints(lines);
      m_lines = m_hasPoints ? lines : new List<ChartLineComm>();
      // This only schedules a paint; RenderToBitmap draws directly and does not depend on it.
      this.Invalidate();
    }

    /// <summary>
    /// Drops the axes, grid, titles and legend so that only the lines are drawn,
    /// filling the whole bounds, then requests a repaint.
    /// </summary>
    public void HideAxis()
    {
      // Takes effect on the next paint and on every later RenderToBitmap call.
      m_chromeHidden = true;
      this.Invalidate();
    }

    /// <summary>
    /// Renders the chart into a new bitmap of the given size (at least 1x1).
    /// </summary>
    public Bitmap RenderToBitmap(int width, int height)
    {
      // Bitmap rejects a zero or negative dimension, so a requested 0x200 becomes 1x200.
      width = Math.Max(1, width);
      height = Math.Max(1, height);

      // The caller owns the returned bitmap and must dispose it.
      Bitmap bitmap = new Bitmap(width, height);
      using ( Graphics g = Graphics.FromImage(bitmap) )
      {
        // The bounds start at the origin, so the layout matches the live control's client
        // rectangle at the same size.
        PaintChart(g, new Rectangle(0, 0, width, height));
      }
      return bitmap;
    }

    protected override void OnPaint(PaintEventArgs e)
    {
      PaintChart(e.Graphics, this.ClientRectangle);
    }

    private static bool HasAnyPoints(List<ChartLineComm> lines)
    {
      // Returns at the first line that has a point. An empty list gives false.
      foreach ( ChartLineComm line in lines )
      {
        if ( line.Points.Count > 0 )
        {
          return true;
        }
      }
      return false;
    }

    /// <summary>
    /// The single, bounds-agnostic paint routine shared by the live control and the
    /// offscreen bitmap: fill background, derive ranges + ticks, shrink-wrap the plot area
    /// around the axis labels, draw border/grid, then draw the lines.
    /// </summary>
    private void PaintChart(Graphics g, Rectangle bounds)
    {
      g.SmoothingMode = SmoothingMode.AntiAlias;

      using ( SolidBrush back = new SolidBrush(this.BackColor) )
      {
        g.FillRectangle(back, bounds);
      }

      // This also covers the time before InitializeChart, when there is no chart data.
      if ( m_chartData == null || !m_hasPoints )
      {
        return;
      }

      double xRangeMin, xRangeMax, yRangeMin, yRangeMax;
      ComputeRanges(out xRangeMin, out xRangeMax, out yRangeMin, out yRangeMax);

      // Only the Y mapping receives this flag; the X mapping always passes false. A chart not
      // marked as reversed passes true here.
      bool invertY = !m_chartData.IsYAxisReversed;

      Rectangle plotArea;
      // With the chrome hidden, no ticks are computed and the lines use every pixel of the bounds.
      if ( m_chromeHidden )
      {
        plotArea = bounds;
      }
      else
      {
        double[] xTicks = ChartScale.NiceTicks(xRangeMin, xRangeMax, TargetTicks);
        double[] yTicks = ChartScale.NiceTicks(yRangeMin, yRangeMax, TargetTicks);

        plotArea = LayoutPlotArea(g, bounds, xTicks, yTicks);

        // When the labels take all the space, as in a very narrow control, LayoutPlotArea returns
        // a zero width. In that case only the background is drawn.
        if ( plotArea.Width > 0 && plotArea.Height > 0 )
        {
          DrawBorderAndGrid(g, plotArea, xRangeMin, xRangeMax, yRangeMin, yRangeMax, xTicks, yTicks, invertY);
          DrawTitlesAndLegend(g, bounds, plotArea);
        }
      }

      if ( plotArea.Width > 0 && plotArea.Height > 0 )
      {
        DrawLines(g, plotArea, xRangeMin, xRangeMax, yRangeMin, yRangeMax, invertY);
      }
    }

    /// <summary>
    /// Seeds the range from the plot's explicit Min/Max bounds, widens it to cover every
    /// data point, then derives the final axis ranges.
    /// </summary>
    private void ComputeRanges(out double xRangeMin, out double xRangeMax, out double yRangeMin, out double yRangeMax)
    {
      // The configured values seed the bounds. The auto flags derived from them go to ExpandBounds
      // and GetAxisRange, which decide from the flags how each bound reacts to the data.
      double xMin = m_chartData.XMin;
      double xMax = m_chartData.XMax;
      double yMin = m_chartData.YMin;
      double yMax = m_chartData.YMax;
      bool xAutoMin = ChartScale.IsAutoMin(m_chartData.XMin);
      bool xAutoMax = ChartScale.IsAutoMax(m_chartData.XMax);
      bool yAutoMin = ChartScale.IsAutoMin(m_chartData.YMin);
      bool yAutoMax = ChartScale.IsAutoMax(m_chartData.YMax);

      foreach ( ChartLineComm line in m_lines )
      {
        // Uses each coordinate's PreferredValue, the same value that DrawLines maps to pixels.
        foreach ( PairComm point in line.Points.List )
        {
          ChartScale.ExpandBounds(point.X.PreferredValue, xAutoMin, xAutoMax, ref xMin, ref xMax);
          ChartScale.ExpandBounds(point.Y.PreferredValue, yAutoMin, yAutoMax, ref yMin, ref yMax);
        }
      }

      // Both axes pass the same 0.15 factor to GetAxisRange.
      ChartScale.GetAxisRange(xMin, xMax, xAutoMin, xAutoMax, 0.15, out xRangeMin, out xRangeMax);
      ChartScale.GetAxisRange(yMin, yMax, yAutoMin, yAutoMax, 0.15, out yRangeMin, out yRangeMax);
    }

    /// <summary>
    /// Computes the data border: the plot area starts as the full bounds minus the fixed
    /// outer margin and label reservations, then shrink-wraps around the widest Y tick
    /// label and the tallest X tick label so the axis labels never collide with the area.
    /// </summary>
    private Rectangle LayoutPlotArea(Graphics g, Rectangle bounds, double[] xTicks, double[] yTicks)
    {
      // Every side starts with the outer margin. The right side keeps only that margin, because
      // nothing is drawn to the right of the data.
      int left = AxisMargin;
      int top = AxisMargin;
      int right = AxisMargin;
      int bottom = AxisMargin;

      if ( !String.IsNullOrEmpty(m_chartData.LabelTitle) )
      {
        // The title band is the measured text height plus one margin below it.
        top += (int)Math.Ceiling(g.MeasureString(m_chartData.LabelTitle, this.Font).Height) + AxisMargin;
      }

      float yLabelWidth = 0;
      foreach ( double value in yTicks )
      {
        // Tick labels are measured in the same FormatTick form that DrawBorderAndGrid will draw,
        // so the reserved width fits the widest label.
        yLabelWidth = Math.Max(yLabelWidth, g.MeasureString(FormatTick(value), this.Font).Width);
      }
      left += (int)Math.Ceiling(yLabelWidth) + TickLength + AxisMargin;

      if ( !String.IsNullOrEmpty(m_chartData.LabelYAxis) )
      {
        // The Y-axis label is drawn rotated, so its text height becomes the width it needs.
        left += (int)Math.Ceiling(g.MeasureString(m_chartData.LabelYAxis, this.Font).Height) + AxisMargin;
      }

      float xLabelHeight = 0;
      foreach ( double value in xTicks )
      {
        xLabelHeight = Math.Max(xLabelHeight, g.MeasureString(FormatTick(value), this.Font).Height);
      }
      bottom += (int)Math.Ceiling(xLabelHeight) + TickLength + AxisMargin;

      if ( !String.IsNullOrEmpty(m_chartData.LabelXAxis) )
      {
        bottom += (int)Math.Ceiling(g.MeasureString(m_chartData.LabelXAxis, this.Font).Height) + AxisMargin;
      }

      // A legend row is reserved only when two or more lines have labels, the same condition
      // DrawLegend and DrawTitlesAndLegend use.
      if ( CountLabeledLines() > 1 )
      {
        bottom += this.Font.Height + AxisMargin;
      }

      int width = bounds.Width - left - right;
      int height = bounds.Height - top - bottom;
      // Example: bounds 400x300 with no title, a widest Y label of 30, a Y-axis label height of
      // 15, tick label and X-axis label heights of 15, and two labelled lines with font height 15.
      // Then left is 6+30+4+6+15+6 = 67 and bottom is 6+15+4+6+15+6+15+6 = 73, giving a plot area
      // of 327x221 at (67,6). Negative sizes are clamped to 0.
      return new Rectangle(bounds.Left + left, bounds.Top + top, Math.Max(0, width), Math.Max(0, height));
    }

    private int CountLabeledLines()
    {
      int count = 0;
      foreach ( ChartLineComm line in m_lines )
      {
        if ( !String.IsNullOrEmpty(line.Label) )
        {
          count++;
        }
      }
      return count;
    }

    private static string FormatTick(double value)
    {
      // G6 keeps at most six significant digits, so 0.1+0.2 prints as 0.3 and 1234567 prints as
      // 1.23457E+06.
      return value.ToString("G6");
    }

    private void DrawBorderAndGrid(Graphics g, Rectangle plotArea, double xMin, double xMax,
                                   double yMin, double yMax, double[] xTicks, double[] yTicks, bool invertY)
    {
      using ( Pen gridPen = new Pen(GridColor) )
      using ( Pen tickPen = new Pen(InkColor) )
      using ( SolidBrush textBrush = new SolidBrush(InkColor) )
      {
        // Each X tick gets a grid line over the full height, a short tick below the bottom edge,
        // and a label centred under the tick.
        foreach ( double tick in xTicks )
        {
          float x = ChartScale.MapToPixel(tick, xMin, xMax, plotArea.Left, plotArea.Right, false);
          g.DrawLine(gridPen, x, plotArea.Top, x, plotArea.Bottom);
          g.DrawLine(tickPen, x, plotArea.Bottom, x, plotArea.Bottom + TickLength);

          string label = FormatTick(tick);
          SizeF size = g.MeasureString(label, this.Font);
          g.DrawString(label, this.Font, textBrush, x - size.Width / 2f, plotArea.Bottom + TickLength + 2);
        }

        foreach ( double tick in yTicks )
        {
          float y = ChartScale.MapToPixel(tick, yMin, yMax, plotArea.Top, plotArea.Bottom, invertY);
          g.DrawLine(gridPen, plotArea.Left, y, plotArea.Right, y);
          g.DrawLine(tickPen, plotArea.Left - TickLength, y, plotArea.Left, y);

          string label = FormatTick(tick);
          SizeF size = g.MeasureString(label, this.Font);
          // The Y label is right-aligned so that it ends 2 pixels left of the tick mark, and it is
          // centred vertically on the tick.
          g.DrawString(label, this.Font, textBrush, plotArea.Left - TickLength - 2 - size.Width, y - size.Height / 2f);
        }

        // Subtracting one from the width and height keeps the right and bottom border strokes
        // inside plotArea. Math.Max guards an area only one pixel wide or tall.
        g.DrawRectangle(tickPen, plotArea.Left, plotArea.Top, Math.Max(0, plotArea.Width - 1), Math.Max(0, plotArea.Height - 1));
      }
    }

    private void DrawTitlesAndLegend(Graphics g, Rectangle bounds, Rectangle plotArea)
    {
      using ( SolidBrush textBrush = new SolidBrush(InkColor) )
      {
        if ( !String.IsNullOrEmpty(m_chartData.LabelTitle) )
        {
          SizeF size = g.MeasureString(m_chartData.LabelTitle, this.Font);
          // The title is centred on the full bounds, not on the plot area, and sits half a margin
          // below the top.
          g.DrawString(m_chartData.LabelTitle, this.Font, textBrush, bounds.Left + (bounds.Width - size.Width) / 2f, bounds.Top + AxisMargin / 2f);
        }

        if ( !String.IsNullOrEmpty(m_chartData.LabelXAxis) )
        {
          float baseY = bounds.Bottom - AxisMargin;
          // The X-axis label is lifted above the legend row, mirroring the reservation made in
          // LayoutPlotArea.
          if ( CountLabeledLines() > 1 )
          {
            baseY -= this.Font.Height + AxisMargin;
          }

          SizeF size = g.MeasureString(m_chartData.LabelXAxis, this.Font);
          g.DrawString(m_chartData.LabelXAxis, this.Font, textBrush, plotArea.Left + (plotArea.Width - size.Width) / 2f, baseY - size.Height);
        }

        if ( !String.IsNullOrEmpty(m_chartData.LabelYAxis) )
        {
          SizeF size = g.MeasureString(m_chartData.LabelYAxis, this.Font);
          // The state is saved and restored so the rotation does not carry over to the legend
          // drawn afterwards.
          GraphicsState state = g.Save();
          // The origin moves to the middle of the left band, level with the plot's vertical
          // centre. After the -90° turn, the text reads bottom to top and is centred on that
          // origin.
          g.TranslateTransform(bounds.Left + size.Height / 2f + 2, plotArea.Top + plotArea.Height / 2f);
          g.RotateTransform(-90f);
          g.DrawString(m_chartData.LabelYAxis, this.Font, textBrush, -size.Width / 2f, -size.Height / 2f);
          g.Restore(state);
        }

        DrawLegend(g, bounds, plotArea, textBrush);
      }
    }

    private void DrawLegend(Graphics g, Rectangle bounds, Rectangle plotArea, Brush textBrush)
    {
      List<ChartLineComm> labeledLines = new List<ChartLineComm>();
      foreach ( ChartLineComm line in m_lines )
      {
        if ( !String.IsNullOrEmpty(line.Label) )
        {
          labeledLines.Add(line);
        }
      }

      // With zero or one labelled line no legend is drawn, and LayoutPlotArea reserved no row for
      // it either.
      if ( labeledLines.Count <= 1 )
      {
        return;
      }

      // Items run in a single row from the plot's left edge: a 10-pixel swatch, a 4-pixel gap, the
      // label, then a 16-pixel gap before the next item.
      float x = plotArea.Left;
      float y = bounds.Bottom - AxisMargin - this.Font.Height;
      foreach ( ChartLineComm line in labeledLines )
      {
        using ( SolidBrush swatch = new SolidBrush(line.LineColor.GetAsSystemColor()) )
        {
          // Centres the swatch vertically within the text row.
          g.FillRectangle(swatch, x, y + (this.Font.Height - LegendSwatchSize) / 2f, LegendSwatchSize, LegendSwatchSize);
        }
        x += LegendSwatchSize + 4;

        g.DrawString(line.Label, this.Font, textBrush, x, y);
        x += g.MeasureString(line.Label, this.Font).Width + 16;
      }
    }

    /// <summary>
    /// Draws each line's optional under-curve fill, its connecting line and, unless the
    /// line has no markers, a marker at every point.
    /// </summary>
    private void DrawLines(Graphics g, Rectangle plotArea, double xMin, double xMax,
                           double yMin, double yMax, bool invertY)
    {
      foreach ( ChartLineComm line in m_lines )
      {
        List<PairComm> points = line.Points.List;
        if ( points.Count == 0 )
        {
          continue;
        }

        // Maps each point with the same ranges and invertY flag that were used for the grid, so
        // the lines stay aligned with the tick marks.
        PointF[] pixels = new PointF[points.Count];
        for ( int i = 0; i < points.Count; i++ )
        {
          double x = points[i].X.PreferredValue;
          double y = points[i].Y.PreferredValue;
          pixels[i] = new PointF(
            ChartScale.MapToPixel(x, xMin, xMax, plotArea.Left, plotArea.Right, false),
            ChartScale.MapToPixel(y, yMin, yMax, plotArea.Top, plotArea.Bottom, invertY));
        }

        // The under-curve area is filled only when its colour has a non-zero alpha.
        if ( line.UnderCurve.A.Value > 0 )
        {
          // The polygon closes down to the plot's bottom edge, not to a data value of zero. For
          // example, pixels (10,50) and (90,20) become (10,50), (90,20), (90,bottom), (10,bottom).
          PointF[] polygon = new PointF[pixels.Length + 2];
          Array.Copy(pixels, polygon, pixels.Length);
          polygon[pixels.Length] = new PointF(pixels[pixels.Length - 1].X, plotArea.Bottom);
          polygon[pixels.Length + 1] = new PointF(pixels[0].X, plotArea.Bottom);
          using ( SolidBrush fill = new SolidBrush(line.UnderCurve.GetAsSystemColor()) )
          {
            g.FillPolygon(fill, polygon);
          }
        }

        // DrawLines needs at least two points. A single point shows up only as a marker or a fill.
        if ( pixels.Length >= 2 )
        {
          // A negative width is clamped to 0. Round joins soften the corners between segments.
          using ( Pen pen = new Pen(line.LineColor.GetAsSystemColor(), Math.Max(0f, (float)line.LineWidth)) )
          {
            pen.LineJoin = LineJoin.Round;
            g.DrawLines(pen, pixels);
          }
        }

        // The None marker type means no markers at all, only the connecting line.
        if ( line.ChartMarkerType == ChartMarkerTypes.None )
        {
          continue;
        }

        Color markerColor = line.MarkerColor.GetAsSystemColor();
        // The marker size is at least one pixel.
        float markerSize = Math.Max(1f, (float)line.MarkerWidth);
        using ( SolidBrush fill = new SolidBrush(markerColor) )
        using ( Pen stroke = new Pen(markerColor, 1.5f) )
        {
          foreach ( PointF pixel in pixels )
          {
            DrawMarker(g, line.ChartMarkerType, pixel, markerSize, fill, stroke);
          }
        }
      }
    }

    /// <summary>
    /// The size is the marker's full width, and each shape extends half of it from the centre. A
    /// type not listed in the switch draws nothing, because there is no default case.
    /// </summary>
    private static void DrawMarker(Graphics g, ChartMarkerTypes type, PointF center, float size, Brush fillBrush, Pen linePen)
    {
      float half = size / 2f;
      switch ( type )
      {
        case ChartMarkerTypes.Square:
          g.FillRectangle(fillBrush, center.X - half, center.Y - half, size, size);
          break;

        case ChartMarkerTypes.Diamond:
          g.FillPolygon(fillBrush, new[]
          {
            new PointF(center.X, center.Y - half),
            new PointF(center.X + half, center.Y),
            new PointF(center.X, center.Y + half),
            new PointF(center.X - half, center.Y)
          });
          break;

        case ChartMarkerTypes.Triangle:
          g.FillPolygon(fillBrush, new[]
          {
            new PointF(center.X, center.Y - half),
            new PointF(center.X + half, center.Y + half),
            new PointF(center.X - half, center.Y + half)
          });
          break;

        case ChartMarkerTypes.TriangleDown:
          g.FillPolygon(fillBrush, new[]
          {
            new PointF(center.X, center.Y + half),
            new PointF(center.X + half, center.Y - half),
            new PointF(center.X - half, center.Y - half)
          });
          break;

        case ChartMarkerTypes.Circle:
          g.FillEllipse(fillBrush, center.X - half, center.Y - half, size, size);
          break;

        case ChartMarkerTypes.XCross:
          g.DrawLine(linePen, center.X - half, center.Y - half, center.X + half, center.Y + half);
          g.DrawLine(linePen, center.X - half, center.Y + half, center.X + half, center.Y - half);
          break;

        case ChartMarkerTypes.Plus:
          g.DrawLine(linePen, center.X - half, center.Y, center.X + half, center.Y);
          g.DrawLine(linePen, center.X, center.Y - half, center.X, center.Y + half);
          break;

        case ChartMarkerTypes.HDash:
          g.DrawLine(linePen, center.X - half, center.Y, center.X + half, center.Y);
          break;

        case ChartMarkerTypes.VDash:
          g.DrawLine(linePen, center.X, center.Y - half, center.X, center.Y + half);
          break;

        case ChartMarkerTypes.Star:
          g.FillPolygon(fillBrush, StarPoints(center, half));
          break;
      }
    }

    private static PointF[] StarPoints(PointF center, float outerRadius)
    {
      // Builds 10 vertices that alternate between the outer radius and the inner radius (half of
      // it), stepping 36° from straight up. With screen Y growing downward, -π/2 points up. A size
      // of 8 gives an outer radius of 4 and an inner radius of 2.
      float innerRadius = outerRadius * 0.5f;
      PointF[] points = new PointF[10];
      double angle = -Math.PI / 2;
      double step = Math.PI / 5;
      for ( int i = 0; i < 10; i++ )
      {
        float radius = (i % 2 == 0) ? outerRadius : innerRadius;
        points[i] = new PointF(center.X + (float)(radius * Math.Cos(angle)),
                               center.Y + (float)(radius * Math.Sin(angle)));
        angle += step;
      }
      return points;
    }
  }
}
