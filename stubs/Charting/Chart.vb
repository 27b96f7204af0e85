' Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's is unimplemented): a plain painted chart.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    ''' <summary>
    ''' Paints the chart itself with GDI+ in OnPaint and keeps only a small part of the charting
    ''' library's object model. Only three series types exist here, where the library has many more,
    ''' so their numeric values do not match the library's. Adding, removing or clearing elements
    ''' repaints the owning Chart, and an unnamed element gets its collection prefix plus a number
    ''' as its name.
    ''' </summary>
    Public Enum SeriesChartType
        Point
        Line
        Column
    End Enum

    ''' <summary>
    ''' Only three marker styles exist here; the library also has Diamond, Triangle, Cross and star
    ''' shapes, which cannot be set on this stub.
    ''' </summary>
    Public Enum MarkerStyle
        None
        Square
        Circle
    End Enum

    Public Enum GradientStyle
        None
        TopBottom
    End Enum

    Public Enum LegendStyle
        Column
        Row
        Table
    End Enum

    Public Enum Docking
        Top
        Right
        Bottom
        Left
    End Enum

    Public Class ChartNamedElement
        Public Property Name As String = ""
    End Class

    Public MustInherit Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Inherits Collection(Of T)
        Friend Owner As Chart
        Private prefix As String

        Friend Sub New(owner As Chart, prefix As String)
            Me.Owner = owner
            Me.prefix = prefix
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                For Each element As T In Me
                    If element.Name = name Then Return element
                Next
                Throw New ArgumentException("'" & name & "' not found in the collection.")
            End Get
        End Property

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            If String.IsNullOrEmpty(item.Name) Then
                Dim n As Integer = Count + 1
                While Me.Any(Function(e) e.Name = prefix & n)
                    n += 1
                End While
                item.Name = prefix & n
            End If
            MyBase.InsertItem(index, item)
            Owner.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Owner.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner.Invalidate()
        End Sub
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)
        Friend Sub New(owner As Chart)
            MyBase.New(owner, "ChartArea")
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)
        Friend Sub New(owner As Chart)
            MyBase.New(owner, "Series")
        End Sub

        Public Overloads Function Add(name As String) As Series
            Dim s As New Series With {.Name = name}
            Add(s)
            Return s
        End Function
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)
        Friend Sub New(owner As Chart)
            MyBase.New(owner, "Legend")
        End Sub
    End Class

    Public Class TitleCollection
        Inherits ChartNamedElementCollection(Of Title)
        Friend Sub New(owner As Chart)
            MyBase.New(owner, "Title")
        End Sub

        Public Overloads Function Add(text As String) As Title
            Dim t As New Title With {.Text = text}
            Add(t)
            Return t
        End Function
    End Class

    Public Class ChartArea
        Inherits ChartNamedElement
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        ''' <summary>
        ''' CursorX, CursorY and AxisScaleView.Zoomable are stored but never read, so dragging over
        ''' this stub never selects or zooms a range, unlike the library, where enabling user
        ''' selection with a zoomable view lets the user drag to zoom.
        ''' </summary>
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
        Public Property BackColor As Color = Color.Empty
        Public Property BackSecondaryColor As Color = Color.Empty
        Public Property BackGradientStyle As GradientStyle
    End Class

    Public Class Axis
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        Public Property Interval As Double = Double.NaN
        Public Property Title As String = ""
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property ScaleView As New AxisScaleView
    End Class

    Public Class LabelStyle
        Public Property IsStaggered As Boolean
    End Class

    Public Class AxisScaleView
        Public Property Zoomable As Boolean = True
    End Class

    Public Class Cursor
        Public Property IsUserSelectionEnabled As Boolean
        Public Property AutoScroll As Boolean = True
    End Class

    Public Class Series
        Inherits ChartNamedElement
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        ''' <summary>
        ''' ChartArea and Legend are never read here: every series is plotted in ChartAreas(0) and
        ''' listed in every legend, whereas the library places a series only in the chart area and
        ''' legend these names select.
        ''' </summary>
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property Color As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public Property MarkerStyle As MarkerStyle
        Public Property MarkerSize As Integer = 5
        Public Property MarkerColor As Color = Color.Empty
        Public Property MarkerBorderColor As Color = Color.Empty
        Public Property MarkerBorderWidth As Integer = 1
        Public Property IsVisibleInLegend As Boolean = True
        Public ReadOnly Property Points As New DataPointCollection
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits Collection(Of DataPoint)

        Public Overloads Function Add(ParamArray y As Double()) As DataPoint
            Dim p As New DataPoint With {.XValue = 0, .YValues = y}
            Add(p)
            Return p
        End Function

        Public Function AddXY(x As Double, y As Double) As Integer
            Add(New DataPoint With {.XValue = x, .YValues = New Double() {y}})
            Return Count - 1
        End Function
    End Class

    Public Class Legend
        Inherits ChartNamedElement
        ''' <summary>
        ''' LegendStyle is never read in this stub; entries form a row when docked Top or Bottom and
        ''' a column otherwise, whatever style is set.
        ''' </summary>
        Public Property LegendStyle As LegendStyle = LegendStyle.Table
        Public Property Docking As Docking = Docking.Right
    End Class

    Public Class Title
        Inherits ChartNamedElement
        Public Property Text As String = ""
        Public Property Font As Font = New Font("Microsoft Sans Serif", 8)
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ChartAreas As ChartAreaCollection
        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property Legends As LegendCollection
        Public ReadOnly Property Titles As TitleCollection

        Private Shared ReadOnly Palette As Color() = {Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), Color.FromArgb(224, 64, 10), Color.FromArgb(5, 100, 146), Color.FromArgb(191, 191, 191), Color.FromArgb(26, 59, 105)}

        Public Sub New()
            ChartAreas = New ChartAreaCollection(Me)
            Series = New SeriesCollection(Me)
            Legends = New LegendCollection(Me)
            Titles = New TitleCollection(Me)
            BackColor = Color.White
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Public Shadows Sub Update()
            Invalidate()
            MyBase.Update()
        End Sub

        Private Function SeriesColor(s As Series) As Color
            If Not s.Color.IsEmpty Then Return s.Color
            Return Palette(Math.Max(0, Series.IndexOf(s)) Mod Palette.Length)
        End Function

        Private Shared Function PointX(s As Series, i As Integer) As Double
            If s.Points.All(Function(p) p.XValue = 0) Then Return i + 1
            Return s.Points(i).XValue
        End Function

        Private Shared Function NiceStep(range As Double) As Double
            If range <= 0 OrElse Double.IsNaN(range) OrElse Double.IsInfinity(range) Then Return 1
            Dim raw As Double = range / 5
            Dim mag As Double = Math.Pow(10, Math.Floor(Math.Log10(raw)))
            For Each f As Double In {1, 2, 5, 10}
                If raw <= f * mag Then Return f * mag
            Next
            Return 10 * mag
        End Function

        Private Shared Sub AxisRange(ax As Axis, dataMin As Double, dataMax As Double, ByRef min As Double, ByRef max As Double, ByRef stepValue As Double)
            If dataMin > dataMax Then dataMin = 0 : dataMax = 1
            min = ax.Minimum : max = ax.Maximum
            Dim lo As Double = If(Double.IsNaN(min), dataMin, min)
            Dim hi As Double = If(Double.IsNaN(max), dataMax, max)
            stepValue = If(Double.IsNaN(ax.Interval) OrElse ax.Interval <= 0, NiceStep(hi - lo), ax.Interval)
            If Double.IsNaN(min) Then min = Math.Floor(lo / stepValue) * stepValue
            If Double.IsNaN(max) Then max = Math.Ceiling(hi / stepValue) * stepValue
            If max <= min Then max = min + stepValue
            While (max - min) / stepValue > 100
                stepValue *= 2
            End While
        End Sub

        Private Shared Function Ticks(min As Double, max As Double, stepValue As Double) As List(Of Double)
            Dim result As New List(Of Double)
            Dim i As Integer = 0
            While min + i * stepValue <= max + stepValue * 0.000001
                result.Add(Math.Round(min + i * stepValue, 10))
                i += 1
            End While
            Return result
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(BackColor)
            Dim bounds As New RectangleF(5, 5, Width - 10, Height - 10)

            For Each t As Title In Titles
                Dim h As Single = g.MeasureString(t.Text, t.Font).Height
                Dim sf As New StringFormat With {.Alignment = StringAlignment.Center}
                g.DrawString(t.Text, t.Font, Brushes.Black, New RectangleF(bounds.X, bounds.Y, bounds.Width, h), sf)
                bounds = New RectangleF(bounds.X, bounds.Y + h + 2, bounds.Width, bounds.Height - h - 2)
            Next

            Dim entries As List(Of Series) = Series.Where(Function(s) s.IsVisibleInLegend).ToList()
            For Each lg As Legend In Legends
                If entries.Count = 0 Then Exit For
                bounds = DrawLegend(g, lg, entries, bounds)
            Next

            If ChartAreas.Count = 0 Then Return
            ' Only the first chart area is drawn, and every series is plotted in it; the library
            ' lays out and draws each area in the collection.
            Dim area As ChartArea = ChartAreas(0)

            Dim xMinData As Double = Double.MaxValue, xMaxData As Double = Double.MinValue
            Dim yMinData As Double = 0, yMaxData As Double = Double.MinValue
            Dim columns As Boolean = False
            For Each s As Series In Series
                For i As Integer = 0 To s.Points.Count - 1
                    Dim x As Double = PointX(s, i)
                    xMinData = Math.Min(xMinData, x) : xMaxData = Math.Max(xMaxData, x)
                    yMinData = Math.Min(yMinData, s.Points(i).YValues(0)) : yMaxData = Math.Max(yMaxData, s.Points(i).YValues(0))
                Next
                If s.ChartType = SeriesChartType.Column AndAlso s.Points.Count > 0 Then columns = True
            Next
            If yMaxData = Double.MinValue Then yMaxData = 1
            If columns Then xMinData -= 0.5 : xMaxData += 0.5
            Dim xMin, xMax, xStep, yMin, yMax, yStep As Double
            AxisRange(area.AxisX, xMinData, xMaxData, xMin, xMax, xStep)
            AxisRange(area.AxisY, yMinData, yMaxData, yMin, yMax, yStep)
            Dim xTicks As List(Of Double) = Ticks(xMin, xMax, xStep)
            Dim yTicks As List(Of Double) = Ticks(yMin, yMax, yStep)

            Dim font As Font = Me.Font
            Dim titleFont As New Font(font.FontFamily, font.Size + 1)
            Dim lineH As Single = g.MeasureString("0", font).Height
            Dim yLabelW As Single = yTicks.Select(Function(v) g.MeasureString(v.ToString(), font).Width).DefaultIfEmpty(0).Max()
            Dim left As Single = bounds.X + yLabelW * If(area.AxisY.LabelStyle.IsStaggered, 2, 1) + 6
            If area.AxisY.Title <> "" Then left += g.MeasureString(area.AxisY.Title, titleFont).Height + 2
            Dim bottom As Single = bounds.Bottom - lineH * If(area.AxisX.LabelStyle.IsStaggered, 2, 1) - 6
            If area.AxisX.Title <> "" Then bottom -= g.MeasureString(area.AxisX.Title, titleFont).Height + 2
            Dim plot As New RectangleF(left, bounds.Y + lineH / 2, bounds.Right - left - 10, bottom - bounds.Y - lineH / 2)
            If plot.Width < 10 OrElse plot.Height < 10 Then Return

            If Not area.BackColor.IsEmpty Then
                If area.BackGradientStyle = GradientStyle.TopBottom AndAlso Not area.BackSecondaryColor.IsEmpty Then
                    Using b As New LinearGradientBrush(plot, area.BackColor, area.BackSecondaryColor, LinearGradientMode.Vertical)
                        g.FillRectangle(b, plot)
                    End Using
                Else
                    Using b As New SolidBrush(area.BackColor)
                        g.FillRectangle(b, plot)
                    End Using
                End If
            End If

            Dim toX As Func(Of Double, Single) = Function(v) CSng(plot.Left + (v - xMin) / (xMax - xMin) * plot.Width)
            Dim toY As Func(Of Double, Single) = Function(v) CSng(plot.Bottom - (v - yMin) / (yMax - yMin) * plot.Height)

            Dim n As Integer = 0
            For Each v As Double In xTicks
                Dim px As Single = toX(v)
                g.DrawLine(Pens.Gainsboro, px, plot.Top, px, plot.Bottom)
                g.DrawLine(Pens.Black, px, plot.Bottom, px, plot.Bottom + 4)
                Dim txt As String = v.ToString()
                Dim w As Single = g.MeasureString(txt, font).Width
                Dim dy As Single = If(area.AxisX.LabelStyle.IsStaggered AndAlso n Mod 2 = 1, lineH, 0)
                g.DrawString(txt, font, Brushes.Black, px - w / 2, plot.Bottom + 5 + dy)
                n += 1
            Next
            n = 0
            For Each v As Double In yTicks
                Dim py As Single = toY(v)
                g.DrawLine(Pens.Gainsboro, plot.Left, py, plot.Right, py)
                g.DrawLine(Pens.Black, plot.Left - 4, py, plot.Left, py)
                Dim txt As String = v.ToString()
                Dim w As Single = g.MeasureString(txt, font).Width
                Dim dx As Single = If(area.AxisY.LabelStyle.IsStaggered AndAlso n Mod 2 = 1, yLabelW, 0)
                g.DrawString(txt, font, Brushes.Black, plot.Left - 5 - w - dx, py - lineH / 2)
                n += 1
            Next
            g.DrawLine(Pens.Black, plot.Left, plot.Top, plot.Left, plot.Bottom)
            g.DrawLine(Pens.Black, plot.Left, plot.Bottom, plot.Right, plot.Bottom)

            If area.AxisX.Title <> "" Then
                Dim sz As SizeF = g.MeasureString(area.AxisX.Title, titleFont)
                g.DrawString(area.AxisX.Title, titleFont, Brushes.Black, plot.Left + (plot.Width - sz.Width) / 2, bounds.Bottom - sz.Height)
            End If
            If area.AxisY.Title <> "" Then
                Dim sz As SizeF = g.MeasureString(area.AxisY.Title, titleFont)
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(bounds.X, plot.Top + (plot.Height + sz.Width) / 2)
                g.RotateTransform(-90)
                g.DrawString(area.AxisY.Title, titleFont, Brushes.Black, 0, 0)
                g.Restore(state)
            End If

            g.SetClip(RectangleF.Inflate(plot, 4, 4))
            Dim columnSeries As List(Of Series) = Series.Where(Function(s) s.ChartType = SeriesChartType.Column AndAlso s.Points.Count > 0).ToList()
            For Each s As Series In Series
                Dim c As Color = SeriesColor(s)
                Dim pts As PointF() = Enumerable.Range(0, s.Points.Count).Select(Function(i) New PointF(toX(PointX(s, i)), toY(s.Points(i).YValues(0)))).ToArray()
                Select Case s.ChartType
                    Case SeriesChartType.Column
                        Dim slot As Single = CSng(toX(xMin + 1) - toX(xMin)) * 0.8F
                        If pts.Length > 1 Then slot = Math.Min(slot, Enumerable.Range(1, pts.Length - 1).Min(Function(i) Math.Abs(pts(i).X - pts(i - 1).X)) * 0.8F)
                        Dim w As Single = slot / columnSeries.Count
                        Dim offset As Single = -slot / 2 + columnSeries.IndexOf(s) * w
                        Dim zero As Single = toY(Math.Max(yMin, Math.Min(yMax, 0)))
                        Using b As New SolidBrush(c)
                            For Each p As PointF In pts
                                g.FillRectangle(b, p.X + offset, Math.Min(p.Y, zero), w, Math.Abs(zero - p.Y))
                            Next
                        End Using
                    Case SeriesChartType.Line
                        If pts.Length > 1 Then
                            Using pen As New Pen(c, s.BorderWidth)
                                g.DrawLines(pen, pts)
                            End Using
                        End If
                        If s.MarkerStyle <> MarkerStyle.None Then DrawMarkers(g, s, c, pts)
                    Case SeriesChartType.Point
                        DrawMarkers(g, s, c, pts)
                End Select
            Next
            g.ResetClip()
        End Sub

        Private Shared Sub DrawMarkers(g As Graphics, s As Series, c As Color, pts As PointF())
            Dim size As Single = s.MarkerSize
            Dim fill As Color = If(s.MarkerColor.IsEmpty, c, s.MarkerColor)
            Using b As New SolidBrush(fill), pen As New Pen(If(s.MarkerBorderColor.IsEmpty, fill, s.MarkerBorderColor), s.MarkerBorderWidth)
                For Each p As PointF In pts
                    Dim r As New RectangleF(p.X - size / 2, p.Y - size / 2, size, size)
                    If s.MarkerStyle = MarkerStyle.Square Then
                        g.FillRectangle(b, r)
                        g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
                    Else
                        g.FillEllipse(b, r)
                        g.DrawEllipse(pen, r)
                    End If
                Next
            End Using
        End Sub

        Private Function DrawLegend(g As Graphics, lg As Legend, entries As List(Of Series), bounds As RectangleF) As RectangleF
            Dim font As Font = Me.Font
            Dim h As Single = g.MeasureString("0", font).Height
            Dim widths As List(Of Single) = entries.Select(Function(s) g.MeasureString(s.Name, font).Width + 24).ToList()
            Dim horizontal As Boolean = lg.Docking = Docking.Top OrElse lg.Docking = Docking.Bottom
            Dim boxW As Single = If(horizontal, widths.Sum(), widths.Max())
            Dim boxH As Single = If(horizontal, h, h * entries.Count)
            Dim x As Single, y As Single
            Select Case lg.Docking
                Case Docking.Top
                    x = bounds.X + (bounds.Width - boxW) / 2 : y = bounds.Y
                    bounds = New RectangleF(bounds.X, bounds.Y + boxH + 4, bounds.Width, bounds.Height - boxH - 4)
                Case Docking.Bottom
                    x = bounds.X + (bounds.Width - boxW) / 2 : y = bounds.Bottom - boxH
                    bounds = New RectangleF(bounds.X, bounds.Y, bounds.Width, bounds.Height - boxH - 4)
                Case Docking.Left
                    x = bounds.X : y = bounds.Y
                    bounds = New RectangleF(bounds.X + boxW + 4, bounds.Y, bounds.Width - boxW - 4, bounds.Height)
                Case Else
                    x = bounds.Right - boxW : y = bounds.Y
                    bounds = New RectangleF(bounds.X, bounds.Y, bounds.Width - boxW - 4, bounds.Height)
            End Select
            For i As Integer = 0 To entries.Count - 1
                Using b As New SolidBrush(SeriesColor(entries(i)))
                    If entries(i).ChartType = SeriesChartType.Line Then
                        g.FillRectangle(b, x + 2, y + h / 2 - 1, 16, 3)
                    Else
                        g.FillRectangle(b, x + 4, y + h / 2 - 5, 10, 10)
                    End If
                End Using
                g.DrawString(entries(i).Name, font, Brushes.Black, x + 20, y)
                If horizontal Then x += widths(i) Else y += h
            Next
            Return bounds
        End Function
    End Class
End Namespace
