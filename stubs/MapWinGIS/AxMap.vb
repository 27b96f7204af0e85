' Plain stand-in for the ActiveX map control (AxMap, and the Map object that GetOcx returns): layers, extents, mouse tools, drawings, painting.
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.Windows.Forms

Namespace MapWinGIS
    ''' <summary>
    ''' Replaces the ActiveX map control with a UserControl that keeps its layers, labels and
    ''' drawings in lists and paints them itself. It maps coordinates through a centre point and one
    ''' units-per-pixel resolution, with no projection support. The Map object that GetOcx returns
    ''' here forwards only layer names, layer handles, the layer count and ClearLabels to its AxMap,
    ''' far less than the MapWinGIS Map interface offers.
    ''' </summary>
    Public Class Map
        Friend ReadOnly Owner As AxMapWinGIS.AxMap
        Friend Sub New(owner As AxMapWinGIS.AxMap)
            Me.Owner = owner
        End Sub
        Public Property LayerName(handle As Integer) As String
            Get
                Return Owner.LayerName(handle)
            End Get
            Set(value As String)
                Owner.LayerName(handle) = value
            End Set
        End Property
        Public Function LayerHandle(position As Integer) As Integer
            Return Owner.LayerHandle(position)
        End Function
        Public ReadOnly Property NumLayers As Integer
            Get
                Return Owner.NumLayers
            End Get
        End Property
        Public Sub ClearLabels(handle As Integer)
            Owner.ClearLabels(handle)
        End Sub
    End Class
End Namespace

Namespace AxMapWinGIS
    Public Delegate Sub _DMapEvents_MouseDownEventHandler(sender As Object, e As _DMapEvents_MouseDownEvent)
    Public Delegate Sub _DMapEvents_MouseMoveEventHandler(sender As Object, e As _DMapEvents_MouseMoveEvent)
    Public Delegate Sub _DMapEvents_MouseUpEventHandler(sender As Object, e As _DMapEvents_MouseUpEvent)
    Public Delegate Sub _DMapEvents_MapStateEventHandler(sender As Object, e As _DMapEvents_MapStateEvent)
    Public Delegate Sub _DMapEvents_SelectBoxFinalEventHandler(sender As Object, e As _DMapEvents_SelectBoxFinalEvent)

    ' LayerName is declared here so that AxMap can also offer get_LayerName/set_LayerName.
    Public MustInherit Class AxMapBase
        Inherits UserControl
        Public Property LayerName(handle As Integer) As String
            Get
                Return GetLayerName(handle)
            End Get
            Set(value As String)
                SetLayerName(handle, value)
            End Set
        End Property
        Protected MustOverride Function GetLayerName(handle As Integer) As String
        Protected MustOverride Sub SetLayerName(handle As Integer, value As String)
    End Class

    Public Class AxMap
        Inherits AxMapBase
        Implements System.ComponentModel.ISupportInitialize

        Public Event MouseDownEvent As _DMapEvents_MouseDownEventHandler
        Public Event MouseMoveEvent As _DMapEvents_MouseMoveEventHandler
        Public Event MouseUpEvent As _DMapEvents_MouseUpEventHandler
        Public Event MapStateEvent As _DMapEvents_MapStateEventHandler
        Public Event SelectBoxFinal As _DMapEvents_SelectBoxFinalEventHandler
        Public Event ExtentsChanged As EventHandler
        Public Event DblClick As EventHandler
        Friend Event LayersChanged As EventHandler

        Friend Class LayerItem
            Public Handle As Integer
            Public Obj As Object
            Public Name As String
            Public Visible As Boolean
        End Class
        Private Class DrawItem
            Public Kind As Integer
            Public X1, Y1, X2, Y2, Size As Double
            Public Color As UInteger
            Public Text As String
            Public Justify As MapWinGIS.tkHJustification
            Public Rotation As Double
        End Class
        Private Class Drawing
            Public Spatial As Boolean
            Public Items As New List(Of DrawItem)
        End Class

        Private ReadOnly layerList As New List(Of LayerItem)
        Private ReadOnly labels As New Dictionary(Of Integer, List(Of DrawItem))
        Private ReadOnly drawings As New SortedDictionary(Of Integer, Drawing)
        Private currentDrawing As Integer = -1
        Private ReadOnly history As New List(Of Double())
        Private ReadOnly ocx As MapWinGIS.Map
        Private cx As Double, cy As Double, res As Double = 1
        Private dragStart As System.Drawing.Point, dragNow As System.Drawing.Point, dragging As Boolean
        Private panStart As Double()
        Private modeValue As MapWinGIS.tkCursorMode = MapWinGIS.tkCursorMode.cmNone
        Private cursorValue As MapWinGIS.tkCursor

        ''' <summary>
        ''' OcxState is only stored; nothing in this stub reads it or restores any state from it.
        ''' </summary>
        Public Property OcxState As AxHost.State
        ''' <summary>
        ''' SendMouseDown and SendSelectBoxFinal default to True here. In MapWinGIS these Send flags
        ''' default to False, so the host must turn them on there before MouseDownEvent or
        ''' SelectBoxFinal is raised.
        ''' </summary>
        Public Property SendMouseDown As Boolean = True
        Public Property SendSelectBoxFinal As Boolean = True
        Public Property CtlBackColor As Color = Color.White

        Public Sub New()
            ocx = New MapWinGIS.Map(Me)
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Function GetOcx() As Object
            Return ocx
        End Function

        Public Property DoubleBuffer As Boolean
            Get
                Return DoubleBuffered
            End Get
            Set(value As Boolean)
                DoubleBuffered = value
            End Set
        End Property

        Public Property CursorMode As MapWinGIS.tkCursorMode
            Get
                Return modeValue
            End Get
            Set(value As MapWinGIS.tkCursorMode)
                modeValue = value
                UpdateCursor()
            End Set
        End Property

        Public Property MapCursor As MapWinGIS.tkCursor
            Get
                Return cursorValue
            End Get
            Set(value As MapWinGIS.tkCursor)
                cursorValue = value
                UpdateCursor()
            End Set
        End Property

        Private Sub UpdateCursor()
            ' Any cursor other than crsrMapDefault shows a cross here, whereas MapWinGIS gives
            ' each tkCursor value its own pointer.
            If cursorValue <> MapWinGIS.tkCursor.crsrMapDefault Then
                Cursor = Cursors.Cross
            ElseIf modeValue = MapWinGIS.tkCursorMode.cmPan Then
                Cursor = Cursors.Hand
            ElseIf modeValue = MapWinGIS.tkCursorMode.cmNone Then
                Cursor = Cursors.Default
            Else
                Cursor = Cursors.Cross
            End If
        End Sub

        Private Function Find(handle As Integer) As LayerItem
            For Each l In layerList
                If l.Handle = handle Then Return l
            Next
            Return Nothing
        End Function

        Private Sub Changed()
            Invalidate()
            RaiseEvent LayersChanged(Me, EventArgs.Empty)
        End Sub

        Public Function AddLayer(obj As Object, visible As Boolean) As Integer
            Dim h As Integer = 0
            While Find(h) IsNot Nothing
                h += 1
            End While
            Dim item As New LayerItem With {.Handle = h, .Obj = obj, .Visible = visible, .Name = ""}
            If TypeOf obj Is MapWinGIS.Shapefile Then item.Name = IO.Path.GetFileNameWithoutExtension(CType(obj, MapWinGIS.Shapefile).Filename & "")
            layerList.Add(item)
            If layerList.Count = 1 Then
                Dim b = LayerBounds(item)
                If b IsNot Nothing Then ShowBounds(b, False)
            End If
            Changed()
            Return h
        End Function

        ''' <summary>
        ''' RemoveLayer never closes the layer's object in this stub, and RemoveAllLayers does not
        ''' close any either. In MapWinGIS only RemoveLayerWithoutClosing leaves the object open.
        ''' </summary>
        Public Sub RemoveLayer(handle As Integer)
            RemoveLayerWithoutClosing(handle)
        End Sub

        Public Sub RemoveLayerWithoutClosing(handle As Integer)
            Dim l = Find(handle)
            If l Is Nothing Then Return
            layerList.Remove(l)
            labels.Remove(handle)
            Changed()
        End Sub

        Public Sub RemoveAllLayers()
            layerList.Clear()
            labels.Clear()
            Changed()
        End Sub

        Public ReadOnly Property NumLayers As Integer
            Get
                Return layerList.Count
            End Get
        End Property

        Public Function LayerHandle(position As Integer) As Integer
            If position < 0 OrElse position >= layerList.Count Then Return -1
            Return layerList(position).Handle
        End Function
        Public Function get_LayerHandle(position As Integer) As Integer
            Return LayerHandle(position)
        End Function

        Public Function LayerPosition(handle As Integer) As Integer
            Return layerList.IndexOf(Find(handle))
        End Function
        Public Function get_LayerPosition(handle As Integer) As Integer
            Return LayerPosition(handle)
        End Function

        Protected Overrides Function GetLayerName(handle As Integer) As String
            Dim l = Find(handle)
            Return If(l Is Nothing, "", l.Name)
        End Function
        Protected Overrides Sub SetLayerName(handle As Integer, value As String)
            Dim l = Find(handle)
            If l Is Nothing Then Return
            l.Name = value
            Changed()
        End Sub
        Public Shadows Function get_LayerName(handle As Integer) As String
            Return LayerName(handle)
        End Function
        Public Shadows Sub set_LayerName(handle As Integer, value As String)
            LayerName(handle) = value
        End Sub

        Public Property LayerVisible(handle As Integer) As Boolean
            Get
                Dim l = Find(handle)
                Return l IsNot Nothing AndAlso l.Visible
            End Get
            Set(value As Boolean)
                Dim l = Find(handle)
                If l Is Nothing Then Return
                l.Visible = value
                Changed()
            End Set
        End Property

        Public Function GetObject(handle As Integer) As Object
            Dim l = Find(handle)
            Return If(l Is Nothing, Nothing, l.Obj)
        End Function
        Public Function get_GetObject(handle As Integer) As Object
            Return GetObject(handle)
        End Function

        Public Function Shapefile(handle As Integer) As MapWinGIS.Shapefile
            Return TryCast(GetObject(handle), MapWinGIS.Shapefile)
        End Function
        Public Function get_Shapefile(handle As Integer) As MapWinGIS.Shapefile
            Return Shapefile(handle)
        End Function

        Public Function LayerFilename(handle As Integer) As String
            Dim sf = Shapefile(handle)
            Return If(sf Is Nothing, "", sf.Filename)
        End Function
        Public Function get_LayerFilename(handle As Integer) As String
            Return LayerFilename(handle)
        End Function

        Public Function ShapeLayerLineColor(handle As Integer) As Color
            Return ColorTranslator.FromOle(CInt(Shapefile(handle).DefaultDrawingOptions.LineColor And &HFFFFFFUI))
        End Function
        Public Function ShapeLayerPointColor(handle As Integer) As Color
            Return ColorTranslator.FromOle(CInt(Shapefile(handle).DefaultDrawingOptions.FillColor And &HFFFFFFUI))
        End Function

        Friend Sub MoveLayerTo(handle As Integer, position As Integer)
            Dim l = Find(handle)
            If l Is Nothing Then Return
            layerList.Remove(l)
            layerList.Insert(Math.Max(0, Math.Min(position, layerList.Count)), l)
            Changed()
        End Sub

        ''' <summary>
        ''' MapWinGIS returns an XML description of the map here. This stub returns
        ''' "xmin;ymin;xmax;ymax" followed by "|handle;name;visible;filename-or-type" for each
        ''' layer, and it has no setter that restores a map from that string.
        ''' </summary>
        Public ReadOnly Property MapState As String
            Get
                Dim inv = CultureInfo.InvariantCulture
                Dim e = CurrentBounds()
                Dim s As New Text.StringBuilder(String.Format(inv, "{0:R};{1:R};{2:R};{3:R}", e(0), e(1), e(2), e(3)))
                For Each l In layerList
                    s.Append("|").Append(l.Handle).Append(";").Append(l.Name).Append(";").Append(l.Visible).Append(";")
                    If TypeOf l.Obj Is MapWinGIS.Shapefile Then s.Append(CType(l.Obj, MapWinGIS.Shapefile).Filename) Else s.Append(TypeName(l.Obj))
                Next
                Return s.ToString()
            End Get
        End Property

        Public Sub AddLabelEx(handle As Integer, text As String, color As UInteger, x As Double, y As Double, justify As MapWinGIS.tkHJustification, rotation As Double)
            If Not labels.ContainsKey(handle) Then labels(handle) = New List(Of DrawItem)
            labels(handle).Add(New DrawItem With {.Kind = 2, .Text = text, .Color = color, .X1 = x, .Y1 = y, .Justify = justify, .Rotation = rotation})
            Invalidate()
        End Sub
        Public Sub LabelColor(handle As Integer, color As UInteger)
            If Not labels.ContainsKey(handle) Then Return
            For Each d In labels(handle)
                d.Color = color
            Next
            Invalidate()
        End Sub
        Friend Sub ClearLabels(handle As Integer)
            labels.Remove(handle)
            Invalidate()
        End Sub

        Public Function NewDrawing(reference As MapWinGIS.tkDrawReferenceList) As Integer
            Dim h As Integer = 0
            While drawings.ContainsKey(h)
                h += 1
            End While
            drawings(h) = New Drawing With {.Spatial = (reference = MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)}
            currentDrawing = h
            Return h
        End Function
        Public Sub ClearDrawing(handle As Integer)
            drawings.Remove(handle)
            Invalidate()
        End Sub
        Private Sub AddDrawItem(handle As Integer, d As DrawItem)
            If Not drawings.ContainsKey(handle) Then drawings(handle) = New Drawing
            drawings(handle).Items.Add(d)
            Invalidate()
        End Sub
        Public Sub DrawLine(x1 As Double, y1 As Double, x2 As Double, y2 As Double, width As Integer, color As UInteger)
            DrawLineEx(currentDrawing, x1, y1, x2, y2, width, color)
        End Sub
        Public Sub DrawLineEx(handle As Integer, x1 As Double, y1 As Double, x2 As Double, y2 As Double, width As Integer, color As UInteger)
            AddDrawItem(handle, New DrawItem With {.Kind = 0, .X1 = x1, .Y1 = y1, .X2 = x2, .Y2 = y2, .Size = width, .Color = color})
        End Sub
        Public Sub DrawPoint(x As Double, y As Double, size As Integer, color As UInteger)
            AddDrawItem(currentDrawing, New DrawItem With {.Kind = 1, .X1 = x, .Y1 = y, .Size = size, .Color = color})
        End Sub
        Public Sub AddDrawingLabel(handle As Integer, text As String, color As UInteger, x As Double, y As Double, justify As MapWinGIS.tkHJustification)
            AddDrawItem(handle, New DrawItem With {.Kind = 2, .Text = text, .Color = color, .X1 = x, .Y1 = y, .Justify = justify})
        End Sub

        Private Function CurrentBounds() As Double()
            Dim hw = Math.Max(Width, 1) / 2.0 * res, hh = Math.Max(Height, 1) / 2.0 * res
            Return {cx - hw, cy - hh, cx + hw, cy + hh}
        End Function

        Private Sub SetView(x As Double, y As Double, s As Double, pushHistory As Boolean)
            If pushHistory Then
                history.Add(CurrentBounds())
                If history.Count > 20 Then history.RemoveAt(0)
            End If
            cx = x : cy = y
            If s > 0 AndAlso Not Double.IsInfinity(s) Then res = s
            Invalidate()
            RaiseEvent ExtentsChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub ShowBounds(b As Double(), pushHistory As Boolean)
            Dim s = Math.Max((b(2) - b(0)) / Math.Max(Width, 1), (b(3) - b(1)) / Math.Max(Height, 1))
            SetView((b(0) + b(2)) / 2, (b(1) + b(3)) / 2, s, pushHistory)
        End Sub

        Private Sub ZoomToBounds(b As Double())
            If b Is Nothing Then Return
            Dim px = (b(2) - b(0)) * 0.05, py = (b(3) - b(1)) * 0.05
            ShowBounds({b(0) - px, b(1) - py, b(2) + px, b(3) + py}, True)
        End Sub

        Public Property Extents As MapWinGIS.Extents
            Get
                Dim b = CurrentBounds()
                Dim e As New MapWinGIS.Extents
                e.SetBounds(b(0), b(1), 0, b(2), b(3), 0)
                Return e
            End Get
            Set(value As MapWinGIS.Extents)
                ShowBounds({value.xMin, value.yMin, value.xMax, value.yMax}, True)
            End Set
        End Property

        Private Shared Function Union(a As Double(), b As Double()) As Double()
            If a Is Nothing Then Return b
            If b Is Nothing Then Return a
            Return {Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(2), b(2)), Math.Max(a(3), b(3))}
        End Function

        Private Shared Function ToBounds(e As MapWinGIS.Extents) As Double()
            If e Is Nothing Then Return Nothing
            Return {e.xMin, e.yMin, e.xMax, e.yMax}
        End Function

        Private Shared Function LayerBounds(l As LayerItem) As Double()
            If TypeOf l.Obj Is MapWinGIS.Shapefile Then
                Dim sf = CType(l.Obj, MapWinGIS.Shapefile)
                If sf.NumShapes = 0 Then Return Nothing
                Return ToBounds(sf.Extents)
            End If
            If TypeOf l.Obj Is MapWinGIS.Image Then Return ToBounds(CType(l.Obj, MapWinGIS.Image).Extents)
            Return Nothing
        End Function

        Public Sub ZoomToLayer(handle As Integer)
            Dim l = Find(handle)
            If l IsNot Nothing Then ZoomToBounds(LayerBounds(l))
        End Sub
        Public Sub ZoomToMaxExtents()
            Dim b As Double() = Nothing
            For Each l In layerList
                b = Union(b, LayerBounds(l))
            Next
            ZoomToBounds(b)
        End Sub
        Public Sub ZoomToMaxVisibleExtents()
            Dim b As Double() = Nothing
            For Each l In layerList
                If l.Visible Then b = Union(b, LayerBounds(l))
            Next
            ZoomToBounds(b)
        End Sub
        Public Sub ZoomToShape(handle As Integer, shape As Integer)
            Dim sf = Shapefile(handle)
            If sf IsNot Nothing Then ZoomToBounds(ToBounds(sf.Shape(shape).Extents))
        End Sub
        Public Function ZoomToSelected(handle As Integer) As Boolean
            Dim sf = Shapefile(handle)
            If sf Is Nothing Then Return False
            Dim b As Double() = Nothing
            For i = 0 To sf.NumShapes - 1
                If sf.ShapeSelected(i) Then b = Union(b, ToBounds(sf.Shape(i).Extents))
            Next
            If b Is Nothing Then Return False
            ZoomToBounds(b)
            Return True
        End Function
        Public Sub ZoomIn(percent As Double)
            SetView(cx, cy, res * (1 - percent), True)
        End Sub
        Public Sub ZoomOut(percent As Double)
            SetView(cx, cy, res / (1 - percent), True)
        End Sub
        Public Function ZoomToPrev() As Integer
            If history.Count = 0 Then Return 0
            Dim b = history(history.Count - 1)
            history.RemoveAt(history.Count - 1)
            ShowBounds(b, False)
            Return history.Count
        End Function

        Public Sub ProjToPixel(projX As Double, projY As Double, ByRef pixelX As Double, ByRef pixelY As Double)
            pixelX = (projX - cx) / res + Width / 2.0
            pixelY = Height / 2.0 - (projY - cy) / res
        End Sub
        Public Sub PixelToProj(pixelX As Double, pixelY As Double, ByRef projX As Double, ByRef projY As Double)
            projX = cx + (pixelX - Width / 2.0) * res
            projY = cy - (pixelY - Height / 2.0) * res
        End Sub

        Public Sub Redraw()
            Invalidate()
        End Sub

        Private Shared Function ButtonCode(b As MouseButtons) As Short
            Return CShort(If(b = MouseButtons.Left, 1, If(b = MouseButtons.Right, 2, If(b = MouseButtons.Middle, 4, 0))))
        End Function
        Private Shared Function ShiftCode() As Short
            Dim k = Control.ModifierKeys, s As Short = 0
            If (k And Keys.Shift) = Keys.Shift Then s = s Or 1S
            If (k And Keys.Control) = Keys.Control Then s = s Or 2S
            If (k And Keys.Alt) = Keys.Alt Then s = s Or 4S
            Return s
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button = MouseButtons.Left Then
                dragging = True
                dragStart = e.Location : dragNow = e.Location
                panStart = {cx, cy}
            End If
            If SendMouseDown Then RaiseEvent MouseDownEvent(Me, New _DMapEvents_MouseDownEvent(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If dragging Then
                dragNow = e.Location
                If modeValue = MapWinGIS.tkCursorMode.cmPan Then
                    cx = panStart(0) - (e.X - dragStart.X) * res
                    cy = panStart(1) + (e.Y - dragStart.Y) * res
                End If
                Invalidate()
            End If
            ' MouseMoveEvent is raised on every move in this stub; MapWinGIS raises it only when
            ' SendMouseMove is set.
            RaiseEvent MouseMoveEvent(Me, New _DMapEvents_MouseMoveEvent(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If dragging AndAlso e.Button = MouseButtons.Left Then
                dragging = False
                Dim r = DragRect()
                Dim moved = r.Width > 3 OrElse r.Height > 3
                Select Case modeValue
                    Case MapWinGIS.tkCursorMode.cmPan
                        If moved Then
                            Dim x = cx, y = cy
                            cx = panStart(0) : cy = panStart(1)
                            SetView(x, y, res, True)
                        End If
                    Case MapWinGIS.tkCursorMode.cmZoomIn
                        If moved Then
                            Dim x1, y1, x2, y2 As Double
                            PixelToProj(r.Left, r.Bottom, x1, y1)
                            PixelToProj(r.Right, r.Top, x2, y2)
                            ShowBounds({x1, y1, x2, y2}, True)
                        Else
                            ' A click in zoom-in mode halves the resolution, and in zoom-out mode
                            ' it doubles it. This stub has no ZoomPercent property like MapWinGIS
                            ' to change that step.
                            ZoomAbout(e.X, e.Y, 0.5)
                        End If
                    Case MapWinGIS.tkCursorMode.cmZoomOut
                        ZoomAbout(e.X, e.Y, 2)
                    Case MapWinGIS.tkCursorMode.cmSelection
                        If moved AndAlso SendSelectBoxFinal Then RaiseEvent SelectBoxFinal(Me, New _DMapEvents_SelectBoxFinalEvent(r.Left, r.Right, r.Bottom, r.Top))
                End Select
                Invalidate()
            End If
            ' MouseUpEvent is raised on every release in this stub; MapWinGIS raises it only when
            ' SendMouseUp is set.
            RaiseEvent MouseUpEvent(Me, New _DMapEvents_MouseUpEvent(ButtonCode(e.Button), ShiftCode(), e.X, e.Y))
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, EventArgs.Empty)
        End Sub

        Private Sub ZoomAbout(x As Integer, y As Integer, factor As Double)
            Dim px, py As Double
            PixelToProj(x, y, px, py)
            Dim s = res * factor
            SetView(px - (x - Width / 2.0) * s, py + (y - Height / 2.0) * s, s, True)
        End Sub

        Private Function DragRect() As Rectangle
            Return Rectangle.FromLTRB(Math.Min(dragStart.X, dragNow.X), Math.Min(dragStart.Y, dragNow.Y), Math.Max(dragStart.X, dragNow.X), Math.Max(dragStart.Y, dragNow.Y))
        End Function

        Private Shared Function OleColor(c As UInteger, Optional alpha As Integer = 255) As Color
            Return Color.FromArgb(Math.Max(0, Math.Min(255, alpha)), ColorTranslator.FromOle(CInt(c And &HFFFFFFUI)))
        End Function

        Private Function ToScreen(x As Double, y As Double) As PointF
            Dim px, py As Double
            ProjToPixel(x, y, px, py)
            Return New PointF(CSng(Math.Max(-100000.0, Math.Min(100000.0, px))), CSng(Math.Max(-100000.0, Math.Min(100000.0, py))))
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics
            g.Clear(CtlBackColor)
            g.SmoothingMode = SmoothingMode.AntiAlias
            For Each l In layerList
                If Not l.Visible Then Continue For
                Try
                    If TypeOf l.Obj Is MapWinGIS.Shapefile Then
                        PaintShapefile(g, CType(l.Obj, MapWinGIS.Shapefile))
                    ElseIf TypeOf l.Obj Is MapWinGIS.Image Then
                        Dim img = CType(l.Obj, MapWinGIS.Image)
                        If img.Picture IsNot Nothing Then
                            Dim a = ToScreen(img.Extents.xMin, img.Extents.yMax), b = ToScreen(img.Extents.xMax, img.Extents.yMin)
                            g.DrawImage(img.Picture, RectangleF.FromLTRB(a.X, a.Y, b.X, b.Y))
                        End If
                    End If
                    If labels.ContainsKey(l.Handle) Then
                        For Each d In labels(l.Handle)
                            PaintLabel(g, d, ToScreen(d.X1, d.Y1))
                        Next
                    End If
                Catch ex As Exception
                End Try
            Next
            For Each dr In drawings.Values
                For Each d In dr.Items
                    Dim p1 = If(dr.Spatial, ToScreen(d.X1, d.Y1), New PointF(CSng(d.X1), CSng(d.Y1)))
                    Select Case d.Kind
                        Case 0
                            Dim p2 = If(dr.Spatial, ToScreen(d.X2, d.Y2), New PointF(CSng(d.X2), CSng(d.Y2)))
                            Using pen As New Pen(OleColor(d.Color), CSng(Math.Max(1, d.Size)))
                                g.DrawLine(pen, p1, p2)
                            End Using
                        Case 1
                            Using br As New SolidBrush(OleColor(d.Color))
                                g.FillEllipse(br, CSng(p1.X - d.Size / 2), CSng(p1.Y - d.Size / 2), CSng(d.Size), CSng(d.Size))
                            End Using
                        Case 2
                            PaintLabel(g, d, p1)
                    End Select
                Next
            Next
            If dragging AndAlso (modeValue = MapWinGIS.tkCursorMode.cmZoomIn OrElse modeValue = MapWinGIS.tkCursorMode.cmSelection) Then
                Using pen As New Pen(Color.Black) With {.DashStyle = DashStyle.Dash}
                    g.DrawRectangle(pen, DragRect())
                End Using
            End If
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintLabel(g As Graphics, d As DrawItem, p As PointF)
            Using br As New SolidBrush(OleColor(d.Color))
                Dim st = g.Save()
                g.TranslateTransform(p.X, p.Y)
                If d.Rotation <> 0 Then g.RotateTransform(CSng(-d.Rotation))
                Dim sz = g.MeasureString(d.Text, Font)
                Dim x = If(d.Justify = MapWinGIS.tkHJustification.hjLeft, 0, -sz.Width / 2)
                g.DrawString(d.Text, Font, br, x, -sz.Height / 2)
                g.Restore(st)
            End Using
        End Sub

        Private Sub PaintShapefile(g As Graphics, sf As MapWinGIS.Shapefile)
            Dim kind = CInt(sf.ShapefileType) Mod 10
            For i = 0 To sf.NumShapes - 1
                Dim o = sf.DefaultDrawingOptions
                Dim c = sf.ShapeCategory(i)
                If c >= 0 AndAlso c < sf.Categories.Count Then o = sf.Categories(c).DrawingOptions
                If sf.ShapeSelected(i) Then o = sf.SelectionDrawingOptions
                If o Is Nothing OrElse Not o.Visible Then Continue For
                Dim shp = sf.Shape(i)
                If shp Is Nothing Then Continue For
                Dim k = If(kind = 0, CInt(shp.ShapeType) Mod 10, kind)
                Dim n = shp.numPoints
                Dim pts(n - 1) As PointF
                For j = 0 To n - 1
                    Dim pt = shp.Point(j)
                    pts(j) = ToScreen(pt.x, pt.y)
                Next
                Using pen As New Pen(OleColor(o.LineColor), Math.Max(1.0F, o.LineWidth)), br As New SolidBrush(OleColor(o.FillColor, CInt(o.FillTransparency)))
                    pen.DashStyle = CType(Math.Min(CInt(o.LineStipple), 4), DashStyle)
                    If k = 1 OrElse k = 8 Then
                        For Each p In pts
                            PaintMarker(g, o, p, pen, br)
                        Next
                    Else
                        Dim np = Math.Max(1, shp.NumParts)
                        For part = 0 To np - 1
                            Dim a = If(shp.NumParts = 0, 0, shp.Part(part))
                            Dim b = If(part + 1 < shp.NumParts, shp.Part(part + 1), n)
                            If b - a < 2 Then Continue For
                            Dim seg(b - a - 1) As PointF
                            Array.Copy(pts, a, seg, 0, b - a)
                            If k = 5 Then
                                If o.FillVisible Then g.FillPolygon(br, seg)
                                If o.LineVisible Then g.DrawPolygon(pen, seg)
                            ElseIf o.LineVisible Then
                                g.DrawLines(pen, seg)
                            End If
                        Next
                    End If
                End Using
            Next
        End Sub

        Private Sub PaintMarker(g As Graphics, o As MapWinGIS.ShapeDrawingOptions, p As PointF, pen As Pen, br As Brush)
            Dim s = Math.Max(1.0F, o.PointSize), h = s / 2
            Dim r As New RectangleF(p.X - h, p.Y - h, s, s)
            Select Case o.PointShape
                Case MapWinGIS.tkPointShapeType.ptShapeCircle, MapWinGIS.tkPointShapeType.ptShapeEllipse, MapWinGIS.tkPointShapeType.ptShapeRing
                    If o.FillVisible AndAlso o.PointShape <> MapWinGIS.tkPointShapeType.ptShapeRing Then g.FillEllipse(br, r)
                    If o.LineVisible OrElse o.PointShape = MapWinGIS.tkPointShapeType.ptShapeRing Then g.DrawEllipse(pen, r)
                Case MapWinGIS.tkPointShapeType.ptShapeCross
                    g.DrawLine(pen, p.X - h, p.Y, p.X + h, p.Y)
                    g.DrawLine(pen, p.X, p.Y - h, p.X, p.Y + h)
                Case MapWinGIS.tkPointShapeType.ptShapeDiamond
                    Dim d = {New PointF(p.X, p.Y - h), New PointF(p.X + h, p.Y), New PointF(p.X, p.Y + h), New PointF(p.X - h, p.Y)}
                    If o.FillVisible Then g.FillPolygon(br, d)
                    If o.LineVisible Then g.DrawPolygon(pen, d)
                Case Else
                    If o.FillVisible Then g.FillRectangle(br, r)
                    If o.LineVisible Then g.DrawRectangle(pen, r.X, r.Y, r.Width, r.Height)
            End Select
        End Sub
    End Class

    Public Class _DMapEvents_MouseDownEvent
        Public button As Short, shift As Short, x As Integer, y As Integer
        Public Sub New(button As Short, shift As Short, x As Integer, y As Integer)
            Me.button = button : Me.shift = shift : Me.x = x : Me.y = y
        End Sub
    End Class
    Public Class _DMapEvents_MouseMoveEvent
        Public button As Short, shift As Short, x As Integer, y As Integer
        Public Sub New(button As Short, shift As Short, x As Integer, y As Integer)
            Me.button = button : Me.shift = shift : Me.x = x : Me.y = y
        End Sub
    End Class
    Public Class _DMapEvents_MouseUpEvent
        Public button As Short, shift As Short, x As Integer, y As Integer
        Public Sub New(button As Short, shift As Short, x As Integer, y As Integer)
            Me.button = button : Me.shift = shift : Me.x = x : Me.y = y
        End Sub
    End Class
    Public Class _DMapEvents_MapStateEvent
    End Class
    Public Class _DMapEvents_SelectBoxFinalEvent
        Public left As Integer, right As Integer, bottom As Integer, top As Integer
        Public Sub New(left As Integer, right As Integer, bottom As Integer, top As Integer)
            Me.left = left : Me.right = right : Me.bottom = bottom : Me.top = top
        End Sub
    End Class
End Namespace
