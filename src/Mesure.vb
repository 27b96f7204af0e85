''' <summary>
''' Runs an interactive length or area measurement session on whichever of three MapWinGIS maps on
''' Principal is active, chosen by tabactif after each tabact() call (0, 1 and 2 select AxMap1,
''' AxMap2 and AxMap3). Load locks the main menus and toolbars, stops the two other maps from
''' sending MouseDown, styles the active layer's vertices and the mesureligne overlay, and adds
''' mesureligne to the active map; FormClosed undoes these steps and closes the shared shapefiles.
''' In between, the buttons switch between panning and capturing, re-sync stored pixel positions
''' after a pan, copy the result text and clear the measurement. The session state lives in shared
''' variables (numdist, totaldist, dist, distec, deplacement, memocapture), so FormClosed and
''' Button4 reset them together.
''' </summary>
Public Class Mesure
    Private Sub Mesure_ContextMenuStripChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ContextMenuStripChanged

    End Sub

    Private Sub Mesure_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' mesur is set True in Load and cleared here, marking whether a measurement session is
        ' open.
        mesur = False
        CheckBox2.Enabled = True
        ' tabact() is called before each read of tabactif so that the branch follows the map tab
        ' that is active now.
        Call tabact()

        ' Turns MouseDown back on for the two maps that Load silenced; the active map's setting
        ' was never changed.
        If tabactif = 0 Then
            Principal.AxMap2.SendMouseDown = True
            Principal.AxMap3.SendMouseDown = True

        End If
        If tabactif = 1 Then
            Principal.AxMap1.SendMouseDown = True
            Principal.AxMap3.SendMouseDown = True
        End If
        If tabactif = 2 Then
            Principal.AxMap1.SendMouseDown = True
            Principal.AxMap2.SendMouseDown = True
        End If
        ' Removes the overlay layer using the handle AddLayer returned in Load, so that handle
        ' must still belong to this map.
        If tabactif = 0 Then
            Principal.AxMap1.Redraw()
            Principal.AxMap1.RemoveLayer(layerhandleligne)

            ' Closes the overlay and the two capture shapefiles once the layer is off the map.
            mesureligne.Close()
            capturex.Close()
            capturex2.Close()
            deplacement = False
            ' Counters and the drawing layer are cleared so that a later session starts from zero
            ' points and a zero total.
            numdist = 0
            totaldist = 0
            Principal.AxMap1.ClearDrawing(draw_hndl1)
            Contrôle.Legend1.Refresh()
            mesureok = False
            ' layactif() is called before activshapefile is used, as in Load, so vertex markers
            ' are turned off on the current active layer.
            Call layactif()
            activshapefile.DefaultDrawingOptions.VerticesVisible = False
            Principal.AxMap1.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
            dist = Nothing
            distec = Nothing
            ' Both arrays are reallocated as 1001 by 3 (indices 0 to 1000 and 0 to 2), discarding
            ' the previous session's points.
            dist = New Double(1000, 2) {}
            distec = New Double(1000, 2) {}
            ' Re-enables the menu, toolbars and tab control that Load disabled.
            Principal.MenuStrip1.Enabled = True
            Principal.ToolStrip1.Enabled = True
            Principal.ToolStrip3.Enabled = True
            Principal.ToolStrip5.Enabled = True
            Principal.ToolStrip4.Enabled = True
            Contrôle.TabControl1.Enabled = True
        End If
        ' Same teardown as above, applied to AxMap2 and Legend2.
        If tabactif = 1 Then
            Principal.AxMap2.Redraw()
            Principal.AxMap2.RemoveLayer(layerhandleligne)

            mesureligne.Close()
            capturex.Close()
            capturex2.Close()
            deplacement = False
            numdist = 0
            totaldist = 0
            Principal.AxMap2.ClearDrawing(draw_hndl1)
            Contrôle.Legend2.Refresh()
            mesureok = False
            Call layactif()
            activshapefile.DefaultDrawingOptions.VerticesVisible = False
            Principal.AxMap2.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
            dist = Nothing
            distec = Nothing
            dist = New Double(1000, 2) {}
            distec = New Double(1000, 2) {}
            Principal.MenuStrip1.Enabled = True
            Principal.ToolStrip1.Enabled = True
            Principal.ToolStrip3.Enabled = True
            Principal.ToolStrip5.Enabled = True
            Principal.ToolStrip4.Enabled = True
            Contrôle.TabControl1.Enabled = True
        End If
        ' Same teardown again, applied to AxMap3 and Legend3.
        If tabactif = 2 Then
            Principal.AxMap3.Redraw()
            Principal.AxMap3.RemoveLayer(layerhandleligne)

            mesureligne.Close()
            capturex.Close()
            capturex2.Close()
            deplacement = False
            numdist = 0
            totaldist = 0
            Principal.AxMap3.ClearDrawing(draw_hndl1)
            Contrôle.Legend3.Refresh()
            mesureok = False
            Call layactif()
            activshapefile.DefaultDrawingOptions.VerticesVisible = False
            Principal.AxMap3.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
            dist = Nothing
            distec = Nothing
            dist = New Double(1000, 2) {}
            distec = New Double(1000, 2) {}
            Principal.MenuStrip1.Enabled = True
            Principal.ToolStrip1.Enabled = True
            Principal.ToolStrip3.Enabled = True
            Principal.ToolStrip5.Enabled = True
            Principal.ToolStrip4.Enabled = True
            Contrôle.TabControl1.Enabled = True
        End If

    End Sub

    Private Sub Mesure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Flags the session as open; FormClosed clears it.
        mesur = True
        ' Making Principal the owner keeps this window above the main form.
        Me.Owner = Principal

        ' typemesure chooses the title here and, below, whether a polygon is created; any value
        ' other than "Line" gets the surface title.
        If typemesure = "Line" Then
            Me.Text = "Mesurer une longueur"
        Else
            Me.Text = "Mesurer une surface"
        End If
        ' These controls stay disabled until FormClosed re-enables them, so the user can't switch
        ' layers or tools mid-measurement.
        Principal.MenuStrip1.Enabled = False
        Principal.ToolStrip1.Enabled = False
        Principal.ToolStrip3.Enabled = False
        Principal.ToolStrip4.Enabled = False
        Principal.ToolStrip5.Enabled = False
        Contrôle.TabControl1.Enabled = False
        Call tabact()

        ' Only the active map keeps sending MouseDown while measuring.
        If tabactif = 0 Then
            Principal.AxMap2.SendMouseDown = False
            Principal.AxMap3.SendMouseDown = False

        End If
        If tabactif = 1 Then
            Principal.AxMap1.SendMouseDown = False
            Principal.AxMap3.SendMouseDown = False
        End If
        If tabactif = 2 Then
            Principal.AxMap1.SendMouseDown = False
            Principal.AxMap2.SendMouseDown = False
        End If
        ' layactif() is called to set activshapefile before its type and drawing options are read
        ' below.
        Call layactif()
        Call tabact()
        ' Shapefile types 1, 11 and 21 are the point, point Z and point M types, which have no
        ' separate vertices to show, so the vertex checkbox is disabled for them.
        If activshapefile.ShapefileType = 1 Or activshapefile.ShapefileType = 21 Or activshapefile.ShapefileType = 11 Then
            CheckBox2.Enabled = False
        Else
            CheckBox2.Enabled = True
        End If


        CheckBox1.Checked = False
        CheckBox2.Checked = True
        ' Vertex markers of the active layer are styled here but shown only when CheckBox2 is
        ' checked.
        activshapefile.DefaultDrawingOptions.VerticesType = 0
        activshapefile.DefaultDrawingOptions.VerticesSize = 5
        activshapefile.DefaultDrawingOptions.VerticesFillVisible = True
        activshapefile.DefaultDrawingOptions.VerticesColor = 255
        ' Styles the overlay that draws the measured line or area; the fill settings matter for
        ' the polygon case.
        mesureligne.DefaultDrawingOptions.Visible = True
        mesureligne.DefaultDrawingOptions.LineColor = 255
        mesureligne.DefaultDrawingOptions.LineWidth = 2
        mesureligne.DefaultDrawingOptions.FillVisible = True
        mesureligne.DefaultDrawingOptions.FillColor = 255
        mesureligne.DefaultDrawingOptions.FillTransparency = 10
        ' Redraws only the active map so the vertex markers appear at once.
        If CheckBox2.Checked = True Then
            activshapefile.DefaultDrawingOptions.VerticesVisible = True
            If tabactif = 0 Then
                Principal.AxMap1.Redraw()
            End If
            If tabactif = 1 Then
                Principal.AxMap2.Redraw()
            End If
            If tabactif = 2 Then
                Principal.AxMap3.Redraw()
            End If
        End If
        ' Fills the list with "0", "5", up to "40" (nine items); the selected one is stored as
        ' memocapture.
        For i As Integer = 0 To 40 Step 5
            ComboBox1.Items.Add(i.ToString)
        Next
        ' Selecting "15" raises SelectedIndexChanged, so memocapture starts as "15".
        ComboBox1.SelectedItem = "15"
        Label3.Text = nom
        ' For an area, an empty polygon shape (shapefile type 5) is inserted at index 0 and ptind
        ' reset, so shape 0 of mesureligne exists from the start; a line measurement adds only the
        ' layer.
        If typemesure = "Polygon" Then
            Dim cool As Integer
            If tabactif = 0 Then
                layerhandleligne = Principal.AxMap1.AddLayer(mesureligne, True)
                shapepolygon.Create(5)
                ptind = 0
                cool = mesureligne.EditInsertShape(shapepolygon, 0)
            End If
            If tabactif = 1 Then
                layerhandleligne = Principal.AxMap2.AddLayer(mesureligne, True)
                shapepolygon.Create(5)
                ptind = 0
                cool = mesureligne.EditInsertShape(shapepolygon, 0)
            End If
            If tabactif = 2 Then
                layerhandleligne = Principal.AxMap3.AddLayer(mesureligne, True)
                shapepolygon.Create(5)
                ptind = 0
                cool = mesureligne.EditInsertShape(shapepolygon, 0)
            End If
        End If
        If typemesure = "Line" Then
            If tabactif = 0 Then
                layerhandleligne = Principal.AxMap1.AddLayer(mesureligne, True)
            End If
            If tabactif = 1 Then
                layerhandleligne = Principal.AxMap2.AddLayer(mesureligne, True)
            End If
            If tabactif = 2 Then
                layerhandleligne = Principal.AxMap3.AddLayer(mesureligne, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows or hides vertex markers of the active layer and redraws only the active map so the
    ''' change is visible immediately.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Call tabact()
        If tabactif = 0 Then
            If CheckBox2.Checked = True Then
                activshapefile.DefaultDrawingOptions.VerticesVisible = True
                Principal.AxMap1.Redraw()
            Else
                activshapefile.DefaultDrawingOptions.VerticesVisible = False
                Principal.AxMap1.Redraw()
            End If
        End If
        If tabactif = 1 Then
            If CheckBox2.Checked = True Then
                activshapefile.DefaultDrawingOptions.VerticesVisible = True
                Principal.AxMap2.Redraw()
            Else
                activshapefile.DefaultDrawingOptions.VerticesVisible = False
                Principal.AxMap2.Redraw()
            End If
        End If
        If tabactif = 2 Then
            If CheckBox2.Checked = True Then
                activshapefile.DefaultDrawingOptions.VerticesVisible = True
                Principal.AxMap3.Redraw()
            Else
                activshapefile.DefaultDrawingOptions.VerticesVisible = False
                Principal.AxMap3.Redraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking CheckBox1 reselects the last stored combo value; unchecking leaves the selection as
    ''' it is.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            ComboBox1.SelectedItem = memocapture
        End If
    End Sub
    ''' <summary>
    ''' Keeps memocapture in step with the combo box as a string such as "15"; CheckBox1 reads it
    ''' back.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        memocapture = CStr(ComboBox1.SelectedItem)
    End Sub
    ''' <summary>
    ''' Selects the whole result text before Copy so the full measurement goes to the clipboard, not
    ''' just the user's selection.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RichTextBox1.SelectAll()
        RichTextBox1.Copy()
    End Sub

    ''' <summary>
    ''' CursorMode 2 is MapWinGIS pan mode; deplacement is raised only when a measurement shape
    ''' exists, telling Button3 that stored pixel positions may no longer match the map after
    ''' panning.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call tabact()
        If tabactif = 0 Then
            Principal.AxMap1.CursorMode = 2
            Principal.AxMap1.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
            If mesureligne.NumShapes > 0 Then
                deplacement = True
            End If

        End If
        If tabactif = 1 Then
            Principal.AxMap2.CursorMode = 2
            Principal.AxMap2.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
            If mesureligne.NumShapes > 0 Then
                deplacement = True
            End If
        End If
        If tabactif = 2 Then
            Principal.AxMap3.CursorMode = 2
            Principal.AxMap3.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
            If mesureligne.NumShapes > 0 Then
                deplacement = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the active map in CursorMode 4 (no built-in tool) with a cross cursor and calls
    ''' capturext(); if a pan happened since the last point, the last point's pixel position in
    ''' distec is recomputed from the shape's projected coordinates.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call tabact()
        If tabactif = 0 Then
            Call capturext()
            Principal.AxMap1.CursorMode = 4
            Dim icur As Integer = 20
            icur = Principal.AxMap1.MapCursor
            Principal.AxMap1.MapCursor = MapWinGIS.tkCursor.crsrCross
            ' Runs only after Button2 raised deplacement with at least one shape, and clears the
            ' flag so the recomputation happens once per pan.
            If deplacement = True And mesureligne.NumShapes > 0 Then
                If typemesure = "Line" Then
                    ' Drops the first four characters of the serialized shape and splits the rest
                    ' on "|"; for a line the first two fields are taken as projected X and Y.
                    Dim cestbon12 As String = mesureligne.Shape(0).SerializeToString
                    Dim cestbon As String() = Split(Microsoft.VisualBasic.Right(cestbon12, Len(cestbon12) - 4), "|")
                    Dim dx1 As Double = Double.Parse(cestbon(0))
                    Dim dy1 As Double = Double.Parse(cestbon(1))
                    Dim tempx11 As Double = Nothing
                    Dim tempy11 As Double = Nothing
                    Principal.AxMap1.ProjToPixel(dx1, dy1, tempx11, tempy11)
                    ' The pixel result goes into row numdist - 1 of distec; for example, with
                    ' numdist = 3 it overwrites row 2.
                    Dim ptms As Double = numdist - 1
                    distec(ptms, 0) = tempx11
                    distec(ptms, 1) = tempy11
                    deplacement = False
                Else
                    Dim cestbon12 As String = mesureligne.Shape(0).SerializeToString
                    Dim cestbon As String() = Split(Microsoft.VisualBasic.Right(cestbon12, Len(cestbon12) - 4), "|")
                    ' For an area the point comes from fields tp - 4 and tp - 3, counted back from
                    ' the last field; with fields 0 to 6 (tp = 6) it reads fields 2 and 3, and
                    ' with tp of 3 or less nothing is recomputed, though deplacement is still
                    ' cleared.
                    Dim tp = UBound(cestbon)
                    If tp > 3 Then
                        Dim dx2 As Double = Double.Parse(cestbon(tp - 4))
                        Dim dy2 As Double = Double.Parse(cestbon(tp - 3))
                        Dim tempx22 As Double = Nothing
                        Dim tempy22 As Double = Nothing
                        Principal.AxMap1.ProjToPixel(dx2, dy2, tempx22, tempy22)
                        Dim ptms As Double = numdist - 1
                        distec(ptms, 0) = tempx22
                        distec(ptms, 1) = tempy22
                    End If
                    deplacement = False
                End If
            End If
        End If
        ' Same steps on AxMap2, with capturext() called at the end.
        If tabactif = 1 Then
            Principal.AxMap2.CursorMode = 4
            Dim icur As Integer = 20
            icur = Principal.AxMap1.MapCursor
            Principal.AxMap2.MapCursor = MapWinGIS.tkCursor.crsrCross
            If deplacement = True And mesureligne.NumShapes > 0 Then
                If typemesure = "Line" Then
                    Dim cestbon12 As String = mesureligne.Shape(0).SerializeToString
                    Dim cestbon As String() = Split(Microsoft.VisualBasic.Right(cestbon12, Len(cestbon12) - 4), "|")
                    Dim dx1 As Double = Double.Parse(cestbon(0))
                    Dim dy1 As Double = Double.Parse(cestbon(1))
                    Dim tempx11 As Double = Nothing
                    Dim tempy11 As Double = Nothing
                    Principal.AxMap2.ProjToPixel(dx1, dy1, tempx11, tempy11)
                    Dim ptms As Double = numdist - 1
                    distec(ptms, 0) = tempx11
                    distec(ptms, 1) = tempy11
                    deplacement = False
                Else
                    Dim cestbon12 As String = mesureligne.Shape(0).SerializeToString
                    Dim cestbon As String() = Split(Microsoft.VisualBasic.Right(cestbon12, Len(cestbon12) - 4), "|")
                    Dim tp = UBound(cestbon)
                    If tp > 3 Then
                        Dim dx2 As Double = Double.Parse(cestbon(tp - 4))
                        Dim dy2 As Double = Double.Parse(cestbon(tp - 3))
                        Dim tempx22 As Double = Nothing
                        Dim tempy22 As Double = Nothing
                        Principal.AxMap2.ProjToPixel(dx2, dy2, tempx22, tempy22)
                        Dim ptms As Double = numdist - 1
                        distec(ptms, 0) = tempx22
                        distec(ptms, 1) = tempy22
                    End If
                    deplacement = False
                End If
            End If
            Call capturext()
        End If
        ' Same steps on AxMap3, with capturext() called at the end.
        If tabactif = 2 Then
            Principal.AxMap3.CursorMode = 4
            Dim icur As Integer = 20
            icur = Principal.AxMap1.MapCursor
            Principal.AxMap3.MapCursor = MapWinGIS.tkCursor.crsrCross
            If deplacement = True And mesureligne.NumShapes > 0 Then
                If typemesure = "Line" Then
                    Dim cestbon12 As String = mesureligne.Shape(0).SerializeToString
                    Dim cestbon As String() = Split(Microsoft.VisualBasic.Right(cestbon12, Len(cestbon12) - 4), "|")
                    Dim dx1 As Double = Double.Parse(cestbon(0))
                    Dim dy1 As Double = Double.Parse(cestbon(1))
                    Dim tempx11 As Double = Nothing
                    Dim tempy11 As Double = Nothing
                    Principal.AxMap3.ProjToPixel(dx1, dy1, tempx11, tempy11)
                    Dim ptms As Double = numdist - 1
                    distec(ptms, 0) = tempx11
                    distec(ptms, 1) = tempy11
                    deplacement = False
                Else
                    Dim cestbon12 As String = mesureligne.Shape(0).SerializeToString
                    Dim cestbon As String() = Split(Microsoft.VisualBasic.Right(cestbon12, Len(cestbon12) - 4), "|")
                    Dim tp = UBound(cestbon)
                    If tp > 3 Then
                        Dim dx2 As Double = Double.Parse(cestbon(tp - 4))
                        Dim dy2 As Double = Double.Parse(cestbon(tp - 3))
                        Dim tempx22 As Double = Nothing
                        Dim tempy22 As Double = Nothing
                        Principal.AxMap3.ProjToPixel(dx2, dy2, tempx22, tempy22)
                        Dim ptms As Double = numdist - 1
                        distec(ptms, 0) = tempx22
                        distec(ptms, 1) = tempy22
                    End If
                    deplacement = False
                End If
            End If
            Call capturext()
        End If

    End Sub

    ''' <summary>
    ''' Clears the measurement without closing the form: reallocates dist and distec, zeroes the
    ''' counters, clears drawings, deletes every overlay shape and empties the result text; nothing
    ''' happens when the active map has no layers.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Call tabact()
        If tabactif = 0 Then
            If Principal.AxMap1.NumLayers > 0 Then
                Principal.AxMap1.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
                dist = Nothing
                distec = Nothing
                dist = New Double(1000, 2) {}
                distec = New Double(1000, 2) {}
                numdist = 0
                totaldist = 0
                ' Deleting index 0 repeatedly works because each deletion shifts the remaining
                ' shapes down; with 3 shapes UBshape is 2 and index 0 is deleted three times, and
                ' with none UBshape is -1 and the loop is skipped.
                Dim UBshape = mesureligne.NumShapes - 1
                Principal.AxMap1.ClearDrawing(draw_hndl1)
                ' The overlay is reached through the layer handle stored by Load.
                With Principal.AxMap1.GetObject(layerhandleligne)
                    For i = 0 To UBshape
                        Dim cool3 = .EditDeleteShape(0)
                    Next
                End With
                Principal.AxMap1.Redraw()
                RichTextBox1.Text = ""
                deplacement = False
            End If
        End If
        If tabactif = 1 Then
            If Principal.AxMap2.NumLayers > 0 Then
                Principal.AxMap2.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
                dist = Nothing
                distec = Nothing
                dist = New Double(1000, 2) {}
                distec = New Double(1000, 2) {}
                numdist = 0
                totaldist = 0
                Dim UBshape = mesureligne.NumShapes - 1
                Principal.AxMap2.ClearDrawing(draw_hndl1)
                With Principal.AxMap2.GetObject(layerhandleligne)
                    For i = 0 To UBshape
                        Dim cool3 = .EditDeleteShape(0)
                    Next
                End With
                Principal.AxMap2.Redraw()
                RichTextBox1.Text = ""
                deplacement = False
            End If
        End If
        If tabactif = 2 Then
            If Principal.AxMap3.NumLayers > 0 Then
                Principal.AxMap3.MapCursor = MapWinGIS.tkCursor.crsrMapDefault
                dist = Nothing
                distec = Nothing
                dist = New Double(1000, 2) {}
                distec = New Double(1000, 2) {}
                numdist = 0
                totaldist = 0
                Dim UBshape = mesureligne.NumShapes - 1
                Principal.AxMap3.ClearDrawing(draw_hndl1)
                With Principal.AxMap3.GetObject(layerhandleligne)
                    For i = 0 To UBshape
                        Dim cool3 = .EditDeleteShape(0)
                    Next
                End With
                Principal.AxMap3.Redraw()
                RichTextBox1.Text = ""
                deplacement = False
            End If
        End If
    End Sub

End Class
