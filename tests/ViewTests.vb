Imports System.IO
Imports System.Reflection
Imports MapMorphy.My
Imports MapWinGIS
Imports AxMapWinGIS

''' <summary>
''' Principal's view tools on a type-3 project (three maps): the detached view window (Vue), going to
''' X/Y coordinates (XY), the panel buttons of the view layout, and every form opening once.
''' </summary>
Public Class ViewTests
    ''' <summary>
    ''' Every test reaches Principal through its default instance in MyProject.Forms, so repeated
    ''' calls return that one instance instead of building a new form.
    ''' </summary>
    Private Shared Function P() As MapMorphy.Principal
        Return MyProject.Forms.Principal
    End Function

    ''' <summary>
    ''' Raises the item's Click event with empty arguments, so a toolbar button or menu item runs
    ''' its click handler without a real mouse click.
    ''' </summary>
    Private Shared Sub Press(item As ToolStripItem)
        Raise(item, "Click", EventArgs.Empty)
    End Sub

    ''' <summary>Images, external reference, locations and zones loaded in a new type-3 project; with the analysis (Ajustement, Grilles, ACP) if asked.</summary>
    Private Shared Function Load3(Optional acp As Boolean = False, Optional ln As String = "FR") As String
        ' Project.Load builds a type-3 project in the given language and returns its data folder;
        ' the function returns that folder's essai subfolder.
        Dim data As String = Project.Load(3, ln)
        ' Every step that touches forms goes through Run, which invokes it on the thread that
        ' started the program's entry point, where its forms and maps were created, and waits up
        ' to three minutes for it.
        Run(Sub()
                MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
                ' The adjustment is opened from Principal's menu and confirmed on the Ajustement
                ' form before Project.Pca runs, which keeps the Ajustement, Grilles, ACP order.
                If acp Then
                    P().AjustementToolStripMenuItem1.PerformClick()
                    Click(MyProject.Forms.Ajustement.Button1)
                    Project.Pca()
                End If
                ' The Identifier case of Open does the same with TabControl2 before it works on
                ' the PCA map, so the view the pointer last entered is set before use.
                Raise(P().TabControl1, "MouseEnter", EventArgs.Empty)
            End Sub)
        ' Drops the message boxes answered while loading, so a later TakeMessages in a test
        ' returns only the boxes from that test's own steps.
        TakeMessages()
        Return Path.Combine(data, "essai")
    End Function

    ''' <summary>
    ''' Returns the extents as {xMin, yMin, xMax, yMax}. The tests take index 2 minus index 0 as the
    ''' width, and half of index 0 plus index 2 as the x centre: x from 0 to 100 gives width 100 and
    ''' centre 50.
    ''' </summary>
    Private Shared Function Box(map As AxMap) As Double()
        Dim e As Extents = map.Extents
        Return {e.xMin, e.yMin, e.xMax, e.yMax}
    End Function

    ''' <summary>The pixel of a map point.</summary>
    Private Shared Function Px(map As AxMap, x As Double, y As Double) As Drawing.Point
        Dim a, b As Double
        ' ProjToPixel returns fractional pixel coordinates through its last two arguments.
        map.ProjToPixel(x, y, a, b)
        ' Math.Round rounds halves to the even integer: 10.5 becomes 10 and 11.5 becomes 12.
        Return New Drawing.Point(CInt(Math.Round(a)), CInt(Math.Round(b)))
    End Function

    ''' <summary>Whether the painted map shows red (blended for thin smoothed lines) within 2 pixels of a pixel.</summary>
    Private Shared Function Red(map As AxMap, pt As Drawing.Point) As Boolean
        ' Paints the map into an off-screen bitmap of the same size by raising its Paint event
        ' with that bitmap's Graphics, then reads a 5 by 5 square around the pixel. The pixel must
        ' be at least 2 pixels inside the map, or GetPixel throws.
        Using bmp As New Drawing.Bitmap(map.Width, map.Height)
            Using g = Drawing.Graphics.FromImage(bmp)
                Raise(map, "Paint", New PaintEventArgs(g, New Drawing.Rectangle(0, 0, map.Width, map.Height)))
            End Using
            For x As Integer = pt.X - 2 To pt.X + 2
                For y As Integer = pt.Y - 2 To pt.Y + 2
                    Dim k = bmp.GetPixel(x, y)
                    ' A pixel counts as red when R is above 180 and exceeds both G and B by more
                    ' than 90. R 200, G 100, B 95 passes; R 200, G 120 fails. CInt makes the
                    ' subtraction Integer, so a negative difference such as 100 - 120 does not
                    ' overflow Byte.
                    If k.R > 180 AndAlso CInt(k.R) - k.G > 90 AndAlso CInt(k.R) - k.B > 90 Then Return True
                Next
            Next
            Return False
        End Using
    End Function

    Private Shared Function Names(map As AxMap) As String()
        ' Layer names are stored by handle, so each position from 0 to NumLayers - 1 is turned
        ' into its handle first. The result follows layer order.
        Return Enumerable.Range(0, map.NumLayers).Select(Function(i) map.LayerName(map.LayerHandle(i))).ToArray()
    End Function

    ''' <summary>The files of the visible layers of a map, in order.</summary>
    Private Shared Function Shown(map As AxMap) As String()
        ' Each visible layer's object is cast to Shapefile, so every visible layer of the map must
        ' be a shapefile or the cast fails.
        Return Enumerable.Range(0, map.NumLayers).Where(Function(i) map.LayerVisible(map.LayerHandle(i))).Select(Function(i) CType(map.GetObject(map.LayerHandle(i)), Shapefile).Filename).ToArray()
    End Function

    <Fact>
    Public Sub Vue_copies_the_visible_layers_of_its_map_and_zooms_pans_and_refreshes()
        Load3(True)
        Run(Sub()
                Dim m = P().AxMap1
                ' Last takes the most recent Vue, because views opened earlier can still be open.
                Press(P().ToolStripButton54)
                Dim v = Application.OpenForms.OfType(Of MapMorphy.Vue)().Last()
                Dim a = v.AxMapvue
                Assert.True(v.Visible)
                Assert.Equal("vue FO 1", v.Text)
                Assert.True(m.NumLayers > 2)
                ' The view must hold the same visible files in the same order as the forms map.
                ' The next assertion adds that all of its layers are visible, meaning hidden
                ' layers are not copied.
                Assert.Equal(Shown(m), Shown(a))
                Assert.Equal(a.NumLayers, Shown(a).Length)
                Dim bm = Box(m), ba = Box(a)
                ' Min plus max is twice the centre, so equal sums to 6 decimals mean both maps
                ' share a centre. For example, x from 0 to 100 and x from -10 to 110 both sum to
                ' 100.
                Assert.Equal(bm(0) + bm(2), ba(0) + ba(2), 6)
                Assert.Equal(bm(1) + bm(3), ba(1) + ba(3), 6)
                ' The view's frame must contain the map's frame, within 1e-6. A differently shaped
                ' window may only widen one axis around the same centre.
                Assert.True(ba(0) <= bm(0) + 0.000001 AndAlso ba(1) <= bm(1) + 0.000001 AndAlso ba(2) >= bm(2) - 0.000001 AndAlso ba(3) >= bm(3) - 0.000001)
                Dim w = Box(a)(2) - Box(a)(0)
                ' ToolStripButton2 halves the view's width, ToolStripButton3 restores width w, and
                ' ToolStripButton4 leaves the view in pan mode.
                Press(v.ToolStripButton2)
                Assert.Equal(w / 2, Box(a)(2) - Box(a)(0), 6)
                Press(v.ToolStripButton3)
                Assert.Equal(w, Box(a)(2) - Box(a)(0), 6)
                Press(v.ToolStripButton4)
                Assert.Equal(tkCursorMode.cmPan, a.CursorMode)
                Press(v.ToolStripButton2)
                ' After zooming in, ToolStripButton5 must bring back a frame covering the whole
                ' shapefile at layer position 0 of the forms map.
                Press(v.ToolStripButton5)
                Dim f = Box(a), r = m.get_Shapefile(m.get_LayerHandle(0)).Extents
                Assert.True(f(0) <= r.xMin AndAlso f(1) <= r.yMin AndAlso f(2) >= r.xMax AndAlso f(3) >= r.yMax)
                'Une couche cachée dans la légende disparaît de la vue à l'actualisation
                Dim n = Shown(m).Length
                ' n was counted before this press, so after the refresh the view must have exactly
                ' one layer fewer and still match the map's visible files.
                Layers.Press("Points_images_AJ", MouseButtons.Left, 5)
                Press(v.ToolStripButton6)
                Assert.Equal(Shown(m), Shown(a))
                Assert.Equal(n - 1, a.NumLayers)
                ' ToolStripButton1 only hides the view; the form is still open and is closed
                ' explicitly further down.
                Press(v.ToolStripButton1)
                Assert.False(v.Visible)
                ' ToolStripButton57 opens a view of the geography map, AxMap3, titled "vue EG 1",
                ' with the same visible files as that map.
                Press(P().ToolStripButton57)
                Dim g = Application.OpenForms.OfType(Of MapMorphy.Vue)().Last()
                Assert.Equal("vue EG 1", g.Text)
                Assert.Equal(Shown(P().AxMap3), Shown(g.AxMapvue))
                Assert.True(g.AxMapvue.NumLayers > 0)
                g.Close()
                v.Close()
                Layers.Press("Points_images_AJ", MouseButtons.Left, 5)
            End Sub)
    End Sub

    <Fact>
    Public Sub XY_moves_zooms_and_locates_the_typed_point_with_a_cross()
        Load3()
        Run(Sub()
                Dim m = P().AxMap1
                ' Saved so the test can later show that zooming and drawing crosses leave the
                ' forms map's layer list unchanged.
                Dim layers = Names(m)
                Press(P().ToolStripButton48)
                Dim xy = MyProject.Forms.XY
                Assert.True(xy.Visible)
                xy.TextBox1.Text = "12"
                xy.TextBox2.Text = "7"
                Dim w = Box(m)(2) - Box(m)(0)
                ' With RadioButton1, Button1 centres the map on (12, 7) and keeps the width it had
                ' before.
                xy.RadioButton1.Checked = True
                Click(xy.Button1)
                Dim b = Box(m)
                Assert.Equal(12, (b(0) + b(2)) / 2, 6)
                Assert.Equal(7, (b(1) + b(3)) / 2, 6)
                Assert.Equal(w, b(2) - b(0), 6)
                Dim c = Px(m, 12, 7)
                ' The cross is checked 20 pixels right of the point and 20 pixels above it, so
                ' both of its arms reach at least that far.
                Assert.True(Red(m, New Drawing.Point(c.X + 20, c.Y)) AndAlso Red(m, New Drawing.Point(c.X, c.Y - 20)), "cross 1")
                ' Button2 clears the cross, and the same pixel must no longer read red.
                Click(xy.Button2)
                Assert.False(Red(m, New Drawing.Point(c.X + 20, c.Y)), "cleared")
                xy.RadioButton2.Checked = True
                Click(xy.Button1)
                b = Box(m)
                Assert.Equal(12, (b(0) + b(2)) / 2, 6)
                Assert.Equal(7, (b(1) + b(3)) / 2, 6)
                ' With RadioButton2, the map is centred on the point and the frame must cover 100
                ' units on every side: x from 12 - 100 = -88 to 112 and y from -93 to 107, with
                ' its shorter side under 250.
                Assert.True(b(0) <= -88 AndAlso b(2) >= 112 AndAlso b(1) <= -93 AndAlso b(3) >= 107 AndAlso Math.Min(b(2) - b(0), b(3) - b(1)) < 250, String.Join(";", b))
                Assert.Equal(layers, Names(m))
                c = Px(m, 12, 7)
                ' The cross must reach 25 map units along each axis, at (37, 7) and (12, 32).
                Assert.True(Red(m, Px(m, 37, 7)) AndAlso Red(m, Px(m, 12, 32)), "cross 2")
                Click(xy.Button2)
                xy.RadioButton3.Checked = True
                Dim pt = Px(m, 12, 7)
                ' With RadioButton3, pressing Button1 shows lines through the point that run to
                ' pixel 5 from the map's left and top edges. Releasing the button removes them. pt
                ' stays valid because the map does not move.
                Raise(xy.Button1, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                Assert.True(Red(m, New Drawing.Point(5, pt.Y)) AndAlso Red(m, New Drawing.Point(pt.X, 5)), "situer")
                Raise(xy.Button1, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                Assert.False(Red(m, New Drawing.Point(5, pt.Y)), "situer off")
                'Une coordonnée vide : un message, rien n'est situé
                xy.TextBox1.Text = ""
                Raise(xy.Button1, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                Assert.False(Red(m, New Drawing.Point(5, pt.Y)), "situer vide")
                Click(xy.Button1)
                xy.Close()
            End Sub)
        ' Across the whole test, exactly one message box appears, with this text, once X has been
        ' emptied.
        Assert.Equal({"Coordonnées X et Y invalides."}, TakeMessages())
    End Sub

    <Fact>
    Public Sub Panel_buttons_enlarge_the_views_and_make_one_the_main_view()
        Load3()
        Run(Sub()
                Dim s1 = P().SplitContainer1, s2 = P().SplitContainer2
                ' ToolStripButton3 toggles whether the second panel of SplitContainer1 is
                ' collapsed.
                Press(P().ToolStripButton3)
                Assert.True(s1.Panel2Collapsed)
                Press(P().ToolStripButton3)
                Assert.False(s1.Panel2Collapsed)
                Dim img = P().ToolStripButton5.Image
                ' ToolStripButton5 shrinks the lower panel to its minimum size and swaps its
                ' image. A second press puts the splitter back at mid-height, allowing 1 pixel
                ' either side: a height of 401 gives 200, so 199 to 201 is accepted.
                Press(P().ToolStripButton5)
                Assert.InRange(s2.Panel2.Height, 0, s2.Panel2MinSize + 1)
                Assert.NotSame(img, P().ToolStripButton5.Image)
                Press(P().ToolStripButton5)
                Assert.InRange(s2.SplitterDistance, s2.Height \ 2 - 1, s2.Height \ 2 + 1)
                ' ToolStripButton8 shrinks the upper panel to its minimum size instead, and a
                ' second press restores the middle position.
                Press(P().ToolStripButton8)
                Assert.Equal(s2.Panel1MinSize, s2.SplitterDistance)
                Press(P().ToolStripButton8)
                Assert.InRange(s2.SplitterDistance, s2.Height \ 2 - 1, s2.Height \ 2 + 1)
                'Vue du panneau 2 (ACP) puis du panneau 3 (géographie) en vue principale
                Press(P().ToolStripButton6)
                Assert.Equal("acp", MapMorphy.Module1.princ)
                Assert.Same(s1.Panel1, P().TabControl2.Parent)
                Assert.Same(s2.Panel1, P().TabControl1.Parent)
                Press(P().ToolStripButton9)
                Assert.Equal("geo", MapMorphy.Module1.princ)
                Assert.Same(s1.Panel1, P().TabControl3.Parent)
                Assert.Same(s2.Panel1, P().TabControl2.Parent)
                Assert.Same(s2.Panel2, P().TabControl1.Parent)
                Assert.True(P().ToolStripButton34.Visible AndAlso P().ToolStripButton57.Visible)
                Press(P().ToolStripButton9)
                Assert.Equal("form", MapMorphy.Module1.princ)
                Assert.Same(s1.Panel1, P().TabControl1.Parent)
            End Sub)
        Assert.Empty(TakeMessages())
    End Sub
    ''' <summary>Shows a form from its place in the program where that is one or two steps, else its default instance.</summary>
    Private Shared Sub Open(name As String, table As MapMorphy.Table)
        ' A name with no case here must be a property of MyProject.MyForms. Otherwise GetProperty
        ' returns Nothing and the reflection call fails.
        Select Case name
            Case "Mesure" : Press(P().UnePolyligneToolStripMenuItem)
            Case "Identifier"
                'Une sélection d'abord : cadre sur la carte ACP avec l'outil de sélection
                Press(P().ToolStripButton23)
                Raise(P().TabControl2, "MouseEnter", EventArgs.Empty)
                Dim m = P().AxMap2
                Raise(m, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                Raise(m, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, m.Width - 2, m.Height - 2, 0))
                Raise(m, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, m.Width - 2, m.Height - 2, 0))
                Raise(P().ToolStripButton22, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                Press(P().ToolStripButton50)
            Case "XY" : Press(P().ToolStripButton48)
            Case "Vue" : Press(P().ToolStripButton54)
            Case "TestEspaceTangent2" : Press(P().ToolStripButton55)
            Case "Table" : Press(P().ToolStripButton53)
            ' These three forms open from the Table form's menus, so the caller must pass an open
            ' Table.
            Case "Calculatrice" : Press(table.CalculerToolStripMenuItem)
            Case "Fonctions" : Press(table.FonctionToolStripMenuItem)
            Case "Géométrie" : Press(table.GéométrieToolStripMenuItem)
            ' The lambda picks the symbology item from whatever menu Layers.Menu gives for the
            ' Points_de_référence legend entry.
            Case "SymbologiePOINT" : Layers.Menu("Points_de_référence", Function(c) c.SymbologieToolStripMenuItem)
            Case Else
                CType(GetType(MyProject.MyForms).GetProperty(name).GetValue(MyProject.Forms), Form).Show()
        End Select
    End Sub

    <Fact>
    Public Sub Every_form_opens_after_the_PCA_and_the_re_imaged_buttons_change()
        Load3(True)
        ' Found by reflection, so every Form property of MyForms is tried, including forms added
        ' later.
        Dim names As String() = GetType(MyProject.MyForms).GetProperties().Where(Function(q) GetType(Form).IsAssignableFrom(q.PropertyType)).Select(Function(q) q.Name).ToArray()
        Dim errors As New List(Of String)
        Dim onError As Threading.ThreadExceptionEventHandler = Sub(o, e) errors.Add(e.Exception.ToString())
        Dim table As MapMorphy.Table = Nothing
        ' For one form: visible forms are recorded, the form is opened, and DoEvents lets pending
        ' messages run before the check. Only forms that became visible during the step are then
        ' closed.
        Dim essai = Sub(n As String)
                        Run(Sub()
                                Dim before = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                                Dim k = errors.Count
                                Try
                                    Open(n, table)
                                    Application.DoEvents()
                                    If Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType().Name = n AndAlso f.Visible) Then errors.Add(n & " not shown")
                                    For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not before.Contains(x)).ToList()
                                        ' Démarrage is hidden rather than closed. Ui.StartForm
                                        ' finds the program's thread through an open Démarrage, so
                                        ' closing it would leave every later Run without a form to
                                        ' invoke on.
                                        If TypeOf f Is MapMorphy.Démarrage Then f.Hide() Else f.Close()
                                    Next
                                    Application.DoEvents()
                                Catch ex As Exception
                                    errors.Add(ex.ToString())
                                End Try
                                ' A header with the form's name and the message boxes shown during
                                ' the step goes in front of that step's first error. Errors in the
                                ' final report are therefore grouped by form.
                                If errors.Count > k Then errors.Insert(k, "--- " & n & " (messages: " & String.Join(" / ", TakeMessages()) & ")")
                            End Sub)
                    End Sub
        Run(Sub() AddHandler System.Windows.Forms.Application.ThreadException, onError)
        ' The Table form is opened first and kept open, so Open can reach its Calculatrice,
        ' Fonctions and Géométrie menus through it.
        table = Run(Function()
                        Open("Table", Nothing)
                        Return Application.OpenForms.OfType(Of MapMorphy.Table)().Last()
                    End Function)
        'Images changées par le code : agrandir la vue 2 (vert), puis la vue 3 (la 2 en gris) ; édition de la table
        Dim images = Run(Function()
                             ' Ten images are collected: 2 at the start, 1 after ToolStripButton5,
                             ' 4 after ToolStripButton8, 2 after the table's ToolStripButton5 and
                             ' 1 after its ToolStripButton7. Distinct compares Image objects by
                             ' reference, so all ten must be different objects.
                             Dim r As New List(Of Drawing.Image) From {P().ToolStripButton5.Image, P().ToolStripButton8.Image}
                             Press(P().ToolStripButton5)
                             r.Add(P().ToolStripButton5.Image)
                             Press(P().ToolStripButton8)
                             r.AddRange({P().ToolStripButton5.Image, P().ToolStripButton8.Image, table.ToolStripButton5.Image, table.ToolStripButton7.Image})
                             Press(table.ToolStripButton5)
                             r.AddRange({table.ToolStripButton5.Image, table.ToolStripButton7.Image})
                             Press(table.ToolStripButton7)
                             r.Add(table.ToolStripButton5.Image)
                             Return r
                         End Function)
        'Symboles n'a pas encore d'accès (grille de SymbologiePOINT, issue 13) ni d'état sensé : aucune couche de la carte des formes n'a de catégories
        For Each n As String In names.Except({"Identifier", "Symboles"})
            essai(n)
        Next
        Run(Sub() table.Close())
        'Identifier une fois la table fermée : une table ouverte réserve la sélection à sa carte
        essai("Identifier")
        ' Removed so the static ThreadException event stops adding to this test's list after it
        ' ends.
        Run(Sub() RemoveHandler System.Windows.Forms.Application.ThreadException, onError)
        Assert.True(errors.Count = 0, String.Join(vbLf, errors))
        Assert.Equal(10, images.Distinct().Count())
    End Sub

    ''' <summary>A click of the mouse on a pixel of a map, as the selection and measuring tools take it.</summary>
    Private Shared Sub ClickAt(map As AxMap, pt As Drawing.Point)
        ' Button down and up at the same pixel, with a click count of 1.
        Raise(map, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
        Raise(map, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0))
    End Sub

    Private Shared Function Selected(sf As Shapefile) As Integer()
        ' Indices of the selected shapes, in ascending order.
        Return Enumerable.Range(0, sf.NumShapes).Where(Function(i) sf.ShapeSelected(i)).ToArray()
    End Function

    <Fact>
    Public Sub The_tool_bars_work_from_the_start_and_the_second_view_steps_back_and_forth()
        Load3()
        Run(Sub()
                Dim m = P().AxMap1
                Dim w = Box(m)(2) - Box(m)(0)
                ' ToolStripButton4 halves the width of the forms map.
                Press(P().ToolStripButton4)
                Assert.Equal(w / 2, Box(m)(2) - Box(m)(0), 6)
                'Vue ACP principale : la carte des formes passe dans la seconde vue
                Press(P().ToolStripButton6)
                Dim e0 = Box(m)
                ' Once the PCA view is main, ToolStripButton12 changes the forms map's extent.
                ' ToolStripButton15 must step back to e0, and ToolStripButton41, now enabled, must
                ' step forward to e1. Coordinates are compared after rounding to 6 decimals.
                Press(P().ToolStripButton12)
                Dim e1 = Box(m)
                Press(P().ToolStripButton15)
                Assert.Equal(e0.Select(Function(v) Math.Round(v, 6)), Box(m).Select(Function(v) Math.Round(v, 6)))
                Assert.True(P().ToolStripButton41.Enabled)
                Press(P().ToolStripButton41)
                Assert.Equal(e1.Select(Function(v) Math.Round(v, 6)), Box(m).Select(Function(v) Math.Round(v, 6)))
            End Sub)
    End Sub

    <Fact>
    Public Sub The_cursor_coordinates_of_the_forms_and_geography_maps_are_shown()
        Load3()
        Run(Sub()
                For Each m In {P().AxMap1, P().AxMap3}
                    Dim x, y As Double
                    ' The expected coordinates are worked out from pixel (120, 90) before
                    ' MouseMove is raised at that pixel. The program's stored values must agree
                    ' with them within 0.005.
                    m.PixelToProj(120, 90, x, y)
                    Raise(m, "MouseMove", New MouseEventArgs(MouseButtons.None, 0, 120, 90, 0))
                    Dim px = If(m Is P().AxMap1, MapMorphy.ModuleACP.projX1a, MapMorphy.ModuleACP.projX3), py = If(m Is P().AxMap1, MapMorphy.ModuleACP.projY1a, MapMorphy.ModuleACP.projY3)
                    Assert.True(Math.Abs(px - x) <= 0.005 AndAlso Math.Abs(py - y) <= 0.005, px & " ; " & py)
                    ' Both maps write into the same text box, as x, a space, a semicolon, a space,
                    ' then y.
                    Assert.Equal(px & " ; " & py, P().ToolStripTextBox7.Text)
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub Selecting_images_on_the_PCA_map_selects_them_on_the_geography_map_and_back()
        ' The project is loaded in both languages because the PCA layer's legend name changes:
        ' Images_EM in French, Images_MS in English.
        For Each ln In {"FR", "EN"}
            Load3(True, ln)
            Run(Sub()
                    Dim em = MapMorphy.Module1.selshapefile3, eg = MapMorphy.Module1.selshapefile2
                    Press(P().ToolStripButton23)
                    Layers.Press(If(ln = "FR", "Images_EM", "Images_MS"), MouseButtons.Left, k:=2)
                    ' A click on the first point of shape 1 on the PCA map must select shape 1,
                    ' and only shape 1, in both shapefiles. A click on shape 2 on the geography
                    ' map must do the same the other way.
                    ClickAt(P().AxMap2, Px(P().AxMap2, em.Shape(1).Point(0).x, em.Shape(1).Point(0).y))
                    Assert.Equal({1}, Selected(em))
                    Assert.Equal({1}, Selected(eg))
                    Layers.Press("images_EG", MouseButtons.Left, k:=3)
                    ClickAt(P().AxMap3, Px(P().AxMap3, eg.Shape(2).Point(0).x, eg.Shape(2).Point(0).y))
                    Assert.Equal({2}, Selected(eg))
                    Assert.Equal({2}, Selected(em))
                    Assert.Equal(2, MapMorphy.Module1.idview)
                    Press(P().ToolStripButton25)
                End Sub)
        Next
    End Sub

    <Fact>
    Public Sub A_query_selects_and_counts_on_the_map_of_its_legend()
        Load3(True)
        Run(Sub()
                Dim names1 = Names(P().AxMap1)
                ' Each case gives the map index k, the layer name, the expression and the indices
                ' it should select.
                For Each q In {New With {.k = 2, .layer = "Images_EM", .expr = "[CodeImage] >= 5", .sel = {4, 5}}, New With {.k = 3, .layer = "images_EG", .expr = "[CodeImage] <= 2", .sel = {0, 1}}}
                    Layers.Press(q.layer, MouseButtons.Left, k:=q.k)
                    Press(P().ToolStripButton53)
                    Dim t = Application.OpenForms.OfType(Of MapMorphy.Table)().Last()
                    Press(t.Expression_selToolStripMenuItem)
                    MyProject.Forms.RequêteSQL.requête.Text = q.expr
                    Click(MyProject.Forms.RequêteSQL.Button16)
                    Dim m = Layers.Ax(q.k)
                    Assert.Equal(q.sel, Selected(m.get_Shapefile(Layers.Handle(q.layer, q.k))))
                    ' The legend name ends with the number of selected shapes over the total, two
                    ' of six here, while the forms map's names stay unchanged.
                    Assert.Equal(q.layer & " (2/6)", m.LayerName(Layers.Handle(q.layer, q.k)))
                    MyProject.Forms.RequêteSQL.Close()
                    t.Close()
                Next
                Assert.Equal(names1, Names(P().AxMap1))
            End Sub)
        Assert.Empty(TakeMessages())
    End Sub

    <Fact>
    Public Sub Measuring_with_snapping_gives_the_exact_side_of_a_polygon()
        Load3()
        Run(Sub()
                Dim m = P().AxMap3
                Layers.Press("zones", MouseButtons.Left, k:=3)
                Press(P().UnePolyligneToolStripMenuItem)
                MyProject.Forms.Mesure.CheckBox1.Checked = True
                ' The points (95, 195) and (125, 195) are 30 units apart. The clicks fall a few
                ' pixels off them, so only snapping, switched on with CheckBox1, makes the first
                ' segment measure exactly 30, followed by a carriage return.
                Dim a = Px(m, 95, 195), b = Px(m, 125, 195)
                ClickAt(m, New Drawing.Point(a.X + 3, a.Y - 2))
                ClickAt(m, New Drawing.Point(b.X - 2, b.Y + 3))
                Assert.Contains("Segment 1 : 30" & vbCr, MyProject.Forms.Mesure.RichTextBox1.Text)
                MyProject.Forms.Mesure.Close()
            End Sub)
    End Sub
End Class
