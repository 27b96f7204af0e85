Imports System.Reflection
Imports MapMorphy.My
Imports MapWinGIS
Imports AxMapWinGIS

''' <summary>
''' Principal's map tools used with the mouse on a loaded type-2 project: navigation, selection,
''' identify, table, measures, view layout and Quitter.
''' </summary>
Public Class MapTests
    ''' <summary>The loaded type-2 project (one is loaded when none is); the pointer is put on the forms view.</summary>
    Private Shared Sub Loaded2()
        Project.Load(2)
        ' MouseEnter on TabControl1 puts the pointer on the forms view, so the tools act on
        ' AxMap1.
        Run(Sub() Raise(P().TabControl1, "MouseEnter", EventArgs.Empty))
    End Sub

    Private Shared Function P() As MapMorphy.Principal
        Return MyProject.Forms.Principal
    End Function

    ''' <summary>Presses a toolbar button or menu item as the mouse does (MouseDown, then Click).</summary>
    Private Shared Sub Press(item As ToolStripItem)
        Raise(item, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
        ' MouseDown comes first, as it does from a real mouse, then Click.
        Raise(item, "Click", EventArgs.Empty)
    End Sub

    ''' <summary>The pixel of a map point.</summary>
    Private Shared Function Px(map As AxMap, x As Double, y As Double) As System.Drawing.Point
        Dim a, b As Double
        ' ProjToPixel fills a and b through ByRef; rounding to the nearest pixel moves a point by
        ' at most half a pixel, which the 1-pixel checks allow for.
        map.ProjToPixel(x, y, a, b)
        Return New System.Drawing.Point(CInt(Math.Round(a)), CInt(Math.Round(b)))
    End Function

    ''' <summary>The map point under a pixel.</summary>
    Private Shared Function At(map As AxMap, pt As System.Drawing.Point) As Double()
        Dim x, y As Double
        ' PixelToProj is the inverse of Px; the tests use it for the map point under a known
        ' pixel.
        map.PixelToProj(pt.X, pt.Y, x, y)
        Return {x, y}
    End Function

    Private Shared Sub Down(map As AxMap, pt As System.Drawing.Point, Optional clicks As Integer = 1)
        Raise(map, "MouseDown", New MouseEventArgs(MouseButtons.Left, clicks, pt.X, pt.Y, 0))
    End Sub
    Private Shared Sub Move(map As AxMap, pt As System.Drawing.Point)
        ' No button is held, so this is a hover, not a drag.
        Raise(map, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, pt.X, pt.Y, 0))
    End Sub
    Private Shared Sub Up(map As AxMap, pt As System.Drawing.Point)
        Raise(map, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
    End Sub
    Private Shared Sub ClickAt(map As AxMap, pt As System.Drawing.Point)
        Down(map, pt)
        Up(map, pt)
    End Sub
    Private Shared Sub Drag(map As AxMap, a As System.Drawing.Point, b As System.Drawing.Point)
        Down(map, a)
        ' The move is made with the left button held, so the map sees a drag from a to b.
        Raise(map, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, b.X, b.Y, 0))
        Up(map, b)
    End Sub

    Private Shared Function Box(map As AxMap) As Double()
        Dim e As Extents = map.Extents
        ' The order is xMin, yMin, xMax, yMax; Same reads the width from items 2 and 0.
        Return {e.xMin, e.yMin, e.xMax, e.yMax}
    End Function

    Private Shared Sub Same(a As Double(), b As Double(), Optional tol As Double = 0.000001)
        For i As Integer = 0 To 3
            ' The tolerance scales with the width of a, but never with less than 1. A width of 500
            ' with tol 1e-6 allows 5e-4, while a width of 0.2 still allows 1e-6.
            Assert.True(Math.Abs(a(i) - b(i)) <= tol * Math.Max(1, Math.Abs(a(2) - a(0))), String.Join(";", a) & " <> " & String.Join(";", b))
        Next
    End Sub

    ''' <summary>The first layer of the forms map, active after loading (the image points), and its points.</summary>
    Private Shared Function Refs() As Shapefile
        ' The layer at position 0 is read fresh on each call, so selection state seen through it
        ' is current.
        Return P().AxMap1.get_Shapefile(P().AxMap1.get_LayerHandle(0))
    End Function

    ''' <summary>Whether the painted map shows a colour near a pixel (within 2 pixels; tol allows for the blend of thin smoothed lines).</summary>
    Private Shared Function Shows(map As AxMap, pt As System.Drawing.Point, c As System.Drawing.Color, Optional tol As Integer = 60) As Boolean
        ' A Paint event draws the map into a bitmap of the same size. pt must lie at least 2
        ' pixels inside the map, otherwise GetPixel throws.
        Using bmp As New System.Drawing.Bitmap(map.Width, map.Height)
            Using g = System.Drawing.Graphics.FromImage(bmp)
                Raise(map, "Paint", New PaintEventArgs(g, New System.Drawing.Rectangle(0, 0, map.Width, map.Height)))
            End Using
            For x As Integer = pt.X - 2 To pt.X + 2
                For y As Integer = pt.Y - 2 To pt.Y + 2
                    Dim k = bmp.GetPixel(x, y)
                    ' The distance is the sum of absolute channel differences. Red against
                    ' (200,30,30) gives 55+30+30 = 115: a match at tol 300, but not at the default
                    ' 60.
                    If Math.Abs(CInt(k.R) - c.R) + Math.Abs(CInt(k.G) - c.G) + Math.Abs(CInt(k.B) - c.B) < tol Then Return True
                Next
            Next
            Return False
        End Using
    End Function

    <Fact>
    Public Sub Zoom_pan_full_previous_and_next_work_with_the_mouse()
        Loaded2()
        Run(Sub()
                Dim m = P().AxMap1
                ' The test starts from the extent ToolStripButton10 gives; the end of the test
                ' shows that this extent covers every reference point.
                Press(P().ToolStripButton10)
                Dim e0 = Box(m)
                Dim w0 = e0(2) - e0(0)
                Dim s = Refs().Shape(2).Point(0)
                Dim c = Px(m, s.x, s.y)
                Press(P().ToolStripButton20)
                ClickAt(m, c)
                Dim e1 = Box(m)
                ' One click of the zoom-in tool halves the width and keeps the clicked point under
                ' its pixel within 1 pixel.
                Assert.Equal(w0 / 2, e1(2) - e1(0), 6)
                Dim c1 = Px(m, s.x, s.y)
                Assert.True(Math.Abs(c1.X - c.X) <= 1 AndAlso Math.Abs(c1.Y - c.Y) <= 1)
                Press(P().ToolStripButton2)
                ClickAt(m, c)
                Dim e2 = Box(m)
                ' The zoom-out tool doubles the width again, back to w0.
                Assert.Equal(w0, e2(2) - e2(0), 6)
                Press(P().ToolStripButton21)
                Dim a = At(m, New System.Drawing.Point(100, 100))
                ' The drag moves the view by (60, 30) pixels, so the map point first under
                ' (100,100) must end under (160,130) at the same width.
                Drag(m, New System.Drawing.Point(100, 100), New System.Drawing.Point(160, 130))
                Dim e3 = Box(m)
                Dim a3 = At(m, New System.Drawing.Point(160, 130))
                Assert.Equal(a(0), a3(0), 6)
                Assert.Equal(a(1), a3(1), 6)
                Assert.Equal(w0, e3(2) - e3(0), 6)
                Press(P().ToolStripButton11)
                ' Previous walks the history back through e2 and then e1; Next walks forward
                ' through e2 and e3. At e3 Next is disabled, so the pan was recorded as the last
                ' extent.
                Same(e2, Box(m))
                Press(P().ToolStripButton11)
                Same(e1, Box(m))
                Press(P().ToolStripButton46)
                Same(e2, Box(m))
                Press(P().ToolStripButton46)
                Same(e3, Box(m))
                Assert.False(P().ToolStripButton46.Enabled)
                Press(P().ToolStripButton10)
                Dim f = Box(m)
                Dim r = Refs().Extents
                Assert.True(f(0) <= r.xMin AndAlso f(1) <= r.yMin AndAlso f(2) >= r.xMax AndAlso f(3) >= r.yMax)
                Press(P().ToolStripButton22)
                ' ToolStripButton22 leaves the map with no cursor tool.
                Assert.Equal(tkCursorMode.cmNone, m.CursorMode)
                Dim n = Box(P().AxMap2)
                Press(P().ToolStripButton20)
                ClickAt(P().AxMap2, New System.Drawing.Point(50, 60))
                ' The zoom-in tool also halves the PCA map's width when that map is clicked.
                Assert.Equal((n(2) - n(0)) / 2, Box(P().AxMap2)(2) - Box(P().AxMap2)(0), 6)
                ' The tool is released so no cursor tool stays set after the test.
                Press(P().ToolStripButton22)
            End Sub)
    End Sub
    <Fact>
    Public Sub A_click_and_a_box_select_points_which_Identifier_shows()
        Loaded2()
        Run(Sub()
                Dim m = P().AxMap1
                Press(P().ToolStripButton10)
                Press(P().ToolStripButton23)
                Dim sf = Refs()
                Dim s = sf.Shape(2).Point(0)
                Dim c = Px(m, s.x, s.y)
                Move(m, c)
                ' Hovering draws red 7 pixels to the right of the point; the loose tolerance of
                ' 300 allows for smoothed lines.
                Assert.True(Shows(m, New System.Drawing.Point(c.X + 7, c.Y), System.Drawing.Color.Red, 300))
                ClickAt(m, c)
                ' A click selects only shape 2, and the layer name shows the count as "(1/30)".
                Assert.Equal(1, sf.NumSelected)
                Assert.True(sf.ShapeSelected(2))
                Assert.EndsWith("(1/30)", m.get_LayerName(m.get_LayerHandle(0)))
                ' The selected point is painted near (255,255,50) under the default tolerance.
                Assert.True(Shows(m, c, System.Drawing.Color.FromArgb(255, 255, 50)))
                Press(P().ToolStripButton50)
                Assert.True(MyProject.Forms.Identifier.Visible)
                ' Identifier lists field 0 of each selected shape, one entry per shape.
                Assert.Equal({CStr(sf.CellValue(0, 2))}, MyProject.Forms.Identifier.ListBox1.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToArray())
                Dim lo = Refs().Shape(0).Point(0), hi = Refs().Shape(1).Point(0)
                ' Map y grows upward while pixel y grows downward, so the top-left pixel comes
                ' from the smallest x and the largest y. The box is widened by 5 pixels on each
                ' side.
                Dim a = Px(m, Math.Min(lo.x, hi.x), Math.Max(lo.y, hi.y)), b = Px(m, Math.Max(lo.x, hi.x), Math.Min(lo.y, hi.y))
                Drag(m, New System.Drawing.Point(a.X - 5, a.Y - 5), New System.Drawing.Point(b.X + 5, b.Y + 5))
                ' Exactly shapes 0 and 1 must fall in the box, so no other point lies between
                ' them.
                Assert.Equal({0, 1}, Enumerable.Range(0, 30).Where(Function(i) sf.ShapeSelected(i)).ToArray())
                Assert.EndsWith("(2/30)", m.get_LayerName(m.get_LayerHandle(0)))
                Assert.Equal(2, MyProject.Forms.Identifier.ListBox1.Items.Count)
                MyProject.Forms.Identifier.Close()
                Press(P().ToolStripButton25)
                Assert.Equal(0, sf.NumSelected)
                ' ToolStripButton25 clears the selection and sets selectok to False.
                Assert.False(MapMorphy.Module1.selectok)
            End Sub)
    End Sub

    ''' <summary>Clicks the points of a measure on the forms map and returns their map coordinates.</summary>
    Private Shared Function Measure(item As ToolStripItem, ParamArray pts As System.Drawing.Point()) As Double()()
        ' The item is clicked without a MouseDown, which is enough to open the Mesure window.
        Raise(item, "Click", EventArgs.Empty)
        Assert.True(MyProject.Forms.Mesure.Visible)
        Dim r As New List(Of Double())
        For Each pt In pts
            ClickAt(P().AxMap1, pt)
            ' The expected coordinates come from the clicked pixels through the map itself, so
            ' they match what the measure sees.
            r.Add(At(P().AxMap1, pt))
        Next
        Return r.ToArray()
    End Function

    Private Shared Function Dist(a As Double(), b As Double()) As Double
        Return Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2)
    End Function

    <Fact>
    Public Sub Measured_lengths_and_areas_are_those_of_the_clicked_points()
        Loaded2()
        Run(Sub()
                Dim m = P().AxMap1
                Press(P().ToolStripButton10)
                Dim q = Measure(P().UnePolyligneToolStripMenuItem, New System.Drawing.Point(100, 120), New System.Drawing.Point(250, 160), New System.Drawing.Point(300, 400))
                Dim t = MyProject.Forms.Mesure.RichTextBox1.Text
                Dim d1 = Dist(q(0), q(1)), d2 = Dist(q(1), q(2))
                ' Lengths are rounded to 4 decimals and turned into text with CStr, the same way
                ' for every expected line.
                Assert.Contains("Segment 1 : " & CStr(Math.Round(d1, 4)), t)
                Assert.Contains("Segment 2 : " & CStr(Math.Round(d2, 4)), t)
                Assert.EndsWith("Longueur totale : " & CStr(Math.Round(d1 + d2, 4)), t.TrimEnd())
                Assert.Equal(2, MapMorphy.Module1.mesureligne.NumShapes)
                Move(m, New System.Drawing.Point(400, 400))
                ' The last point is (300,400), so with the pointer at (400,400) the red line under
                ' construction passes through (350,400).
                Assert.True(Shows(m, New System.Drawing.Point(350, 400), System.Drawing.Color.Red, 300))
                ' A double-click ends the measure, which empties the text and the measure layer.
                Raise(m, "DoubleClick", EventArgs.Empty)
                Assert.Equal("", MyProject.Forms.Mesure.RichTextBox1.Text)
                Assert.Equal(0, MapMorphy.Module1.mesureligne.NumShapes)
                Project.Click(MyProject.Forms.Mesure.Button3)
                ClickAt(m, New System.Drawing.Point(100, 120))
                ClickAt(m, New System.Drawing.Point(250, 160))
                ' After Button3, the same two pixels must again give the first segment d1.
                Assert.Contains("Segment 1 : " & CStr(Math.Round(d1, 4)), MyProject.Forms.Mesure.RichTextBox1.Text)
                MyProject.Forms.Mesure.Close()
                ' Closing the window sets mesureok to False.
                Assert.False(MapMorphy.Module1.mesureok)

                q = Measure(P().UnpolygoneToolStripMenuItem1, New System.Drawing.Point(100, 100), New System.Drawing.Point(300, 120), New System.Drawing.Point(320, 300), New System.Drawing.Point(90, 280))
                Dim area = 0.0, perim = 0.0
                ' Shoelace sum over the ring, with j = (i + 1) Mod 4 closing it back to point 0.
                ' For the unit square (0,0),(1,0),(1,1),(0,1) the terms are 0,1,1,0, giving area
                ' 2/2 = 1 and perimeter 4.
                For i As Integer = 0 To 3
                    Dim j = (i + 1) Mod 4
                    area += q(i)(0) * q(j)(1) - q(j)(0) * q(i)(1)
                    perim += Dist(q(i), q(j))
                Next
                t = MyProject.Forms.Mesure.RichTextBox1.Text
                Assert.Contains("Points : 4", t)
                Assert.Contains("Périmètre : " & CStr(Math.Round(perim, 4)), t)
                Assert.Contains("Surface : " & CStr(Math.Round(Math.Abs(area) / 2, 4)), t)
                ' The polygon has 5 points: the 4 clicks plus its first point repeated to close
                ' the ring.
                Assert.Equal(5, MapMorphy.Module1.mesureligne.Shape(0).numPoints)
                Raise(P().UnePolyligneToolStripMenuItem, "Click", EventArgs.Empty)
                ' Choosing the polyline item while the polygon measure is open leaves the measure
                ' type as Polygon.
                Assert.Equal("Polygon", MapMorphy.Module1.typemesure)
                MyProject.Forms.Mesure.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub A_double_click_makes_a_view_the_main_one()
        Loaded2()
        Run(Sub()
                Raise(P().TabControl2, "DoubleClick", EventArgs.Empty)
                ' A double-click on the PCA view makes it the main one: princ is set to "acp" and
                ' the two tab controls swap split panels.
                Assert.Equal("acp", MapMorphy.Module1.princ)
                Assert.Same(P().SplitContainer1.Panel1, P().TabControl2.Parent)
                Assert.Same(P().SplitContainer2.Panel1, P().TabControl1.Parent)
                Assert.True(P().ToolStripButton30.Visible)
                Raise(P().TabControl1, "DoubleClick", EventArgs.Empty)
                ' A double-click on the forms view puts it back in SplitContainer1.Panel1 and
                ' enables the zoom-in button.
                Assert.Equal("form", MapMorphy.Module1.princ)
                Assert.Same(P().SplitContainer1.Panel1, P().TabControl1.Parent)
                Assert.True(P().ToolStripButton20.Enabled)
            End Sub)
    End Sub

    <Fact>
    Public Sub Quitter_asks_once_processing_is_complete_and_warns_before()
        Loaded2()
        ' Loading messages are taken first, so only the closing warning is checked below.
        TakeMessages()
        ' With processing not finished, a user close only warns that the program will quit.
        Run(Sub() Raise(P(), "FormClosing", New FormClosingEventArgs(CloseReason.UserClosing, False)))
        Assert.Contains("Traitements des données incomplet. Le logiciel va quitter.", TakeMessages())
        Run(Sub()
                ' quittb = True marks processing as complete, so Quitter opens Form_Quitter and
                ' does not warn.
                MapMorphy.Module1.quittb = True
                Raise(P().QuitterToolStripMenuItem, "Click", EventArgs.Empty)
                Assert.True(MyProject.Forms.Form_Quitter.Visible)
                Assert.True(P().Visible)
                ' Button3 closes only the Form_Quitter dialog; Principal stays open.
                Project.Click(MyProject.Forms.Form_Quitter.Button3)
                Assert.False(MyProject.Forms.Form_Quitter.Visible)
                Assert.True(P().Visible)
                ' Module1 fields are shared by all the tests, so the flag is put back to False.
                MapMorphy.Module1.quittb = False
            End Sub)
    End Sub
End Class
