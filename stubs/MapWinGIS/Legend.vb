' Plain stand-in for the legend control: lists the layers of its Map (top layer first) with a check box each.
Imports System.Windows.Forms

Namespace LegendControl
    Public Delegate Sub LayerEventHandler(handle As Integer, e As MouseEventArgs)

    Public Class Legend
        Inherits UserControl

        Private Const RowHeight As Integer = 20
        Private mapValue As MapWinGIS.Map
        Private selected As Integer = -1

        Public ReadOnly Property Layers As LegendLayers
        ''' <summary>
        ''' Groups here only record handles for IsValidHandle and lookup, and OnPaint never draws
        ''' them, whereas the MapWindow legend shows each group as a heading over its layers.
        ''' </summary>
        Public ReadOnly Property Groups As New LegendGroups

        Public Event LayerSelected As LayerEventHandler
        Public Event LayerMouseUp As LayerEventHandler

        Public Sub New()
            Layers = New LegendLayers(Me)
            DoubleBuffered = True
            ResizeRedraw = True
            AutoScroll = True
            BackColor = Color.White
        End Sub

        Public Property Map As MapWinGIS.Map
            Get
                Return mapValue
            End Get
            Set(value As MapWinGIS.Map)
                If mapValue IsNot Nothing Then RemoveHandler mapValue.Owner.LayersChanged, AddressOf MapChanged
                mapValue = value
                If mapValue IsNot Nothing Then AddHandler mapValue.Owner.LayersChanged, AddressOf MapChanged
                MapChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend ReadOnly Property Ax As AxMapWinGIS.AxMap
            Get
                Return If(mapValue Is Nothing, Nothing, mapValue.Owner)
            End Get
        End Property

        Public Property SelectedLayer As Integer
            Get
                Return selected
            End Get
            Set(value As Integer)
                selected = value
                Invalidate()
            End Set
        End Property

        Private Sub MapChanged(sender As Object, e As EventArgs)
            AutoScrollMinSize = New Size(0, Layers.Count * RowHeight)
            Invalidate()
        End Sub

        Private Function HandleAt(y As Integer) As Integer
            Dim row = (y - AutoScrollPosition.Y) \ RowHeight
            If y < 0 OrElse row >= Layers.Count Then Return -1
            Return Ax.LayerHandle(Layers.Count - 1 - row)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim h = HandleAt(e.Y)
            If h < 0 Then Return
            If e.Button = MouseButtons.Left AndAlso e.X < RowHeight Then
                Ax.LayerVisible(h) = Not Ax.LayerVisible(h)
            Else
                SelectedLayer = h
                RaiseEvent LayerSelected(h, e)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim h = HandleAt(e.Y)
            If h >= 0 Then RaiseEvent LayerMouseUp(h, e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Ax Is Nothing Then Return
            Dim g = e.Graphics
            Dim n = Layers.Count
            For row = 0 To n - 1
                Dim h = Ax.LayerHandle(n - 1 - row)
                Dim y = row * RowHeight + AutoScrollPosition.Y
                If h = selected Then g.FillRectangle(SystemBrushes.Highlight, RowHeight + 18, y, Width, RowHeight)
                ControlPaint.DrawCheckBox(g, 3, y + 3, 14, 14, If(Ax.LayerVisible(h), ButtonState.Checked, ButtonState.Normal))
                Dim sf = Ax.Shapefile(h)
                If sf IsNot Nothing Then
                    Dim o = sf.DefaultDrawingOptions
                    Using br As New SolidBrush(ColorTranslator.FromOle(CInt(o.FillColor And &HFFFFFFUI))), pen As New Pen(ColorTranslator.FromOle(CInt(o.LineColor And &HFFFFFFUI)))
                        g.FillRectangle(br, RowHeight + 2, y + 5, 12, 10)
                        g.DrawRectangle(pen, RowHeight + 2, y + 5, 12, 10)
                    End Using
                End If
                TextRenderer.DrawText(g, Ax.LayerName(h), Font, New Point(RowHeight + 20, y + 3), If(h = selected, SystemColors.HighlightText, ForeColor))
            Next
        End Sub
    End Class

    Public Class LegendLayers
        Private ReadOnly legend As Legend
        Friend Sub New(legend As Legend)
            Me.legend = legend
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return If(legend.Ax Is Nothing, 0, legend.Ax.NumLayers)
            End Get
        End Property
        Default Public ReadOnly Property Item(position As Integer) As LegendLayer
            Get
                Return New LegendLayer(legend, legend.Ax.LayerHandle(position))
            End Get
        End Property
        Public Function Add(obj As Object, visible As Boolean, Optional group As Integer = -1) As Integer
            Dim h = legend.Ax.AddLayer(obj, visible)
            If group >= 0 AndAlso Not legend.Groups.IsValidHandle(group) Then legend.Groups.Add(group)
            Return h
        End Function
        Public Sub Remove(handle As Integer)
            legend.Ax.RemoveLayer(handle)
        End Sub
        Public Sub MoveLayer(handle As Integer, group As Integer, position As Integer)
            ' The group argument is ignored here and position is passed on as the map's own layer
            ' position, unlike the MapWindow legend, where the layer moves into the given group at
            ' that position within it.
            legend.Ax.MoveLayerTo(handle, position)
        End Sub
    End Class

    Public Class LegendLayer
        Private ReadOnly legend As Legend
        Public ReadOnly Property Handle As Integer
        ''' <summary>
        ''' Expanded is only stored: this legend draws one plain row per layer whatever its value,
        ''' whereas the MapWindow legend shows or hides a layer's categories under its row.
        ''' </summary>
        Public Property Expanded As Boolean
        Friend Sub New(legend As Legend, handle As Integer)
            Me.legend = legend
            Me.Handle = handle
        End Sub
        Public Property Visible As Boolean
            Get
                Return legend.Ax.LayerVisible(Handle)
            End Get
            Set(value As Boolean)
                legend.Ax.LayerVisible(Handle) = value
            End Set
        End Property
    End Class

    Public Class LegendGroups
        Private ReadOnly items As New Dictionary(Of Integer, LegendGroup)
        Friend Sub Add(handle As Integer)
            items(handle) = New LegendGroup
        End Sub
        Public Function IsValidHandle(handle As Integer) As Boolean
            Return items.ContainsKey(handle)
        End Function
        Public Function ItemByHandle(handle As Integer) As LegendGroup
            Return items(handle)
        End Function
        Default Public ReadOnly Property Item(handle As Integer) As LegendGroup
            Get
                Return items(handle)
            End Get
        End Property
    End Class

    Public Class LegendGroup
        Public Property Text As String = ""
    End Class
End Namespace
