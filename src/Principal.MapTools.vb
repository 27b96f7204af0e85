Imports MapWinGIS
Imports System.Math
Partial Public Class Principal
    Inherits System.Windows.Forms.Form

    'Traitements
    Private Sub AjustementToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles AjustementToolStripMenuItem1.Click
        ' Shown modeless, like the other processing windows.
        Ajustement.Show()
    End Sub

    Private Sub InterpolationToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles InterpolationToolStripMenuItem1.Click
        Grilles.Show()
    End Sub

    Private Sub QuitterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QuitterToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton63_Click(sender As Object, e As EventArgs) Handles ToolStripButton63.Click
        ' Includes the column headers in the copy, and copies only when at least one cell is
        ' selected.
        DataGridView2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        If DataGridView2.GetCellCount(DataGridViewElementStates.Selected) > 0 Then
            Clipboard.SetDataObject(DataGridView2.GetClipboardContent())
        End If
    End Sub

    'Outils curseur des trois cartes
    Private Sub finselection()
        ' Turns off selection mode and its button highlight before another cursor tool takes over.
        selectok = False
        ToolStripButton23.BackColor = Color.White
    End Sub

    Private Sub ToolStripButton2_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButton2.MouseDown
        finselection()
        ' After leaving selection mode, runs the button's Click handler.
        ToolStripButton2_Click(sender, e)
    End Sub

    Private Sub ToolStripButton20_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButton20.MouseDown
        finselection()
        AxMap1.CursorMode = tkCursorMode.cmZoomIn
        AxMap2.CursorMode = tkCursorMode.cmZoomIn
        AxMap3.CursorMode = tkCursorMode.cmZoomIn
    End Sub

    Private Sub ToolStripButton21_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButton21.MouseDown
        finselection()
        AxMap1.CursorMode = tkCursorMode.cmPan
        AxMap2.CursorMode = tkCursorMode.cmPan
        AxMap3.CursorMode = tkCursorMode.cmPan
    End Sub

    Private Sub ToolStripButton22_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButton22.MouseDown
        finselection()
        AxMap1.CursorMode = tkCursorMode.cmNone
        AxMap2.CursorMode = tkCursorMode.cmNone
        AxMap3.CursorMode = tkCursorMode.cmNone
    End Sub

    'Sélection, identification, table
    Private Sub ToolStripButton23_Click(sender As Object, e As EventArgs) Handles ToolStripButton23.Click, ToolStripButton23.MouseDown
        ' clicd is reset so survolcarte draws the hover outline again until the next map click.
        selectok = True
        clicd = False
        ToolStripButton23.BackColor = Color.LightSkyBlue
        AxMap1.CursorMode = tkCursorMode.cmSelection
        AxMap2.CursorMode = tkCursorMode.cmSelection
        AxMap3.CursorMode = tkCursorMode.cmSelection
        layactif()
        selcol()
    End Sub

    Private Sub ToolStripButton25_Click(sender As Object, e As EventArgs) Handles ToolStripButton25.Click
        annul_sel()
    End Sub

    Private Sub ToolStripButton48_Click(sender As Object, e As EventArgs) Handles ToolStripButton48.Click
        XY.Show()
    End Sub

    Private Sub ToolStripButton50_Click(sender As Object, e As EventArgs) Handles ToolStripButton50.Click
        ' While ident is True, each box selection calls maj_ident to refresh Identifier.
        ident = True
        ToolStripButton50.BackColor = Color.LightSkyBlue
        Identifier.Show()
    End Sub

    Private Sub ToolStripButton53_Click(sender As Object, e As EventArgs) Handles ToolStripButton53.Click
        affichtable()
        ' The table button and Contrôle's table menu stay disabled while the table is shown.
        ToolStripButton53.Enabled = False
        Contrôle.menu_table.Enabled = False
    End Sub

    'Vue détachée d'une carte (titre lu par Vue.ToolStripButton6_Click)
    Private Sub ToolStripButton54_Click(sender As Object, e As EventArgs) Handles ToolStripButton54.Click, ToolStripButton56.Click, ToolStripButton57.Click
        Dim v As New Vue
        v.Owner = Me
        ' Each view kind keeps its own counter. If vueEMnum was 1, the next press of
        ' ToolStripButton56 gives "vue EM 2".
        If sender Is ToolStripButton54 Then
            vueFnum = vueFnum + 1
            v.Text = "vue FO " & vueFnum
        ElseIf sender Is ToolStripButton56 Then
            vueEMnum = vueEMnum + 1
            v.Text = "vue EM " & vueEMnum
        Else
            vueEGnum = vueEGnum + 1
            v.Text = "vue EG " & vueEGnum
        End If
        ' vueok is set before Show, and the detached view's ToolStripButton6 is clicked once it is
        ' open.
        vueok = True
        v.Show()
        v.ToolStripButton6.PerformClick()
    End Sub

    ''' <summary>
    ''' Handles the NAV items of the second and third views and sets both of their drop-downs back
    ''' to "NAV".
    ''' </summary>
    Private Sub ModeNavigationToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ModeNavigationToolStripMenuItem1.Click, ModeNavigationToolStripMenuItem2.Click
        modeNav()
        axmap1coul()
        ToolStripDropDownButton9.Text = "NAV"
        ToolStripDropDownButton10.Text = "NAV"
    End Sub

    'Mesures
    Private Sub UnePolyligneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnePolyligneToolStripMenuItem.Click
        ' A second measure cannot start while one is running.
        If mesureok Then Exit Sub
        typemesure = "Line"
        mesureligne = New Shapefile
        ' The shapefile is created with an empty filename and exists only in memory for drawing
        ' the measure.
        mesureligne.CreateNew("", ShpfileType.SHP_POLYLINE)
        ' numdist counts the clicked points and totaldist sums the segment lengths; both start
        ' again at zero.
        numdist = 0
        totaldist = 0
        Lancermesure()
    End Sub

    Private Sub UnpolygoneToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles UnpolygoneToolStripMenuItem1.Click
        If mesureok Then Exit Sub
        typemesure = "Polygon"
        mesureligne = New Shapefile
        mesureligne.CreateNew("", ShpfileType.SHP_POLYGON)
        numdist = 0
        totaldist = 0
        Lancermesure()
    End Sub

    ''' <summary>
    ''' Adds the clicked point (snapped to a vertex when Mesure.CheckBox1 is ticked) to the measure and
    ''' writes the lengths, or the perimeter and area, into Mesure.RichTextBox1.
    ''' </summary>
    Private Sub clicmesure(map As AxMapWinGIS.AxMap, px As Double, py As Double)
        Dim x, y As Double
        map.PixelToProj(px, py, x, y)
        If Mesure.CheckBox1.Checked Then
            ' The tolerance is a number of pixels taken from the combo box. With 5, a 10-pixel
            ' square around the click is searched.
            Dim tol As Integer = Integer.Parse(Mesure.ComboBox1.SelectedItem)
            Dim x1, y1, x2, y2 As Double
            ' Screen y grows downward, so py + tol gives the lower corner (x1, y1) and py − tol
            ' the upper one.
            map.PixelToProj(px - tol, py + tol, x1, y1)
            map.PixelToProj(px + tol, py - tol, x2, y2)
            Dim ext As New Extents
            ext.SetBounds(x1, y1, 0, x2, y2, 0)
            If capturex2.SelectShapes(ext, 0, SelectMode.INTERSECTION, shapes4) Then
                ' The snapped coordinates are attribute fields 1 and 2 of the first shape hit.
                ' They are converted back to pixels so that distec and the rubber band follow the
                ' snapped point.
                x = capturex2.CellValue(1, shapes4(0))
                y = capturex2.CellValue(2, shapes4(0))
                map.ProjToPixel(x, y, px, py)
            End If
        End If

        Dim n As Integer = numdist
        ' Row n of dist holds x, y and the length from the previous point, and distec holds the
        ' pixel position. The DblClick handler allocates 1001 rows for both.
        dist(n, 0) = x
        dist(n, 1) = y
        distec(n, 0) = px
        distec(n, 1) = py
        If n > 0 Then
            ' Clicks at (0,0) then (3,4) give a segment of 5, and totaldist becomes 5.
            dist(n, 2) = Sqrt((x - dist(n - 1, 0)) ^ 2 + (y - dist(n - 1, 1)) ^ 2)
            totaldist = totaldist + dist(n, 2)
        End If
        numdist = n + 1

        Dim pt As New MapWinGIS.Point
        pt.x = x
        pt.y = y
        If typemesure = "Line" Then
            If n > 0 Then
                ' Each segment is a shape inserted at index 0, its newest point first (Mesure.vb:333).
                Dim seg As New Shape
                seg.Create(ShpfileType.SHP_POLYLINE)
                Dim pt0 As New MapWinGIS.Point
                pt0.x = dist(n - 1, 0)
                pt0.y = dist(n - 1, 1)
                seg.InsertPoint(pt, 0)
                seg.InsertPoint(pt0, 1)
                mesureligne.EditInsertShape(seg, 0)
            End If
            If LN = "FR" Then
                If n > 0 Then Mesure.RichTextBox1.AppendText("Segment " & n & " : " & Round(dist(n, 2), 4) & vbCrLf)
                Mesure.RichTextBox1.AppendText("Longueur totale : " & Round(totaldist, 4) & vbCrLf)
            Else
                If n > 0 Then Mesure.RichTextBox1.AppendText("Segment " & n & ": " & Round(dist(n, 2), 4) & vbCrLf)
                Mesure.RichTextBox1.AppendText("Total length: " & Round(totaldist, 4) & vbCrLf)
            End If
        Else
            ' The ring stays closed: the first click adds the point and its closing copy, later ones go before the closing point.
            Dim poly As Shape = mesureligne.Shape(0)
            poly.InsertPoint(pt, ptind)
            If ptind = 0 Then
                Dim ptf As New MapWinGIS.Point
                ptf.x = x
                ptf.y = y
                poly.InsertPoint(ptf, 1)
            End If
            ptind = ptind + 1
            Dim aire As Double = 0
            ' Shoelace formula over all points, wrapping from the last back to the first. For
            ' (0,0), (4,0), (4,3) the terms are 0, 12 and 0, so the area is 6.
            For i As Integer = 0 To n
                Dim j As Integer = (i + 1) Mod (n + 1)
                aire = aire + dist(i, 0) * dist(j, 1) - dist(j, 0) * dist(i, 1)
            Next
            aire = Abs(aire) / 2
            Dim perim As Double = totaldist
            ' The perimeter adds the closing side: with the same triangle, 4 + 3 + 5 = 12.
            If n > 0 Then perim = perim + Sqrt((x - dist(0, 0)) ^ 2 + (y - dist(0, 1)) ^ 2)
            ' The polygon text is replaced on each click, while the line text keeps growing.
            Mesure.RichTextBox1.Clear()
            If LN = "FR" Then
                Mesure.RichTextBox1.AppendText("Points : " & n + 1 & vbCrLf & "Périmètre : " & Round(perim, 4) & vbCrLf & "Surface : " & Round(aire, 4) & vbCrLf)
            Else
                Mesure.RichTextBox1.AppendText("Points: " & n + 1 & vbCrLf & "Perimeter: " & Round(perim, 4) & vbCrLf & "Area: " & Round(aire, 4) & vbCrLf)
            End If
        End If
        map.Redraw()
    End Sub

    ''' <summary>
    ''' Selects the shapes of the selection layer that meet the pixel box, then spreads the selection
    ''' to the legend name, the cross, the tables and Identifier as ACP.Compute.vb:2372-2417 does.
    ''' </summary>
    Private Sub selectionbox(map As AxMapWinGIS.AxMap, tabnum As Integer, l As Double, b As Double, r As Double, t As Double)
        ' tabact sets tabactif from Contrôle; a box drawn on a map other than the active one is
        ' ignored.
        tabact()
        If tabactif <> tabnum Then Exit Sub
        ' The earlier selection is cleared first, so a box that hits nothing leaves nothing
        ' selected.
        annulselect()
        nouvellesel = True
        tableouverte = True
        layselect()
        tab()
        ' Key made of the selected table and the selected layer.
        cletabsel = tabselect.ToString & sellay.ToString
        Dim x1, y1, x2, y2 As Double
        map.PixelToProj(l, b, x1, y1)
        map.PixelToProj(r, t, x2, y2)
        Dim ext As New Extents
        ' The corners are reordered because screen y runs downward, so a box passed as
        ' left-bottom/right-top reaches SetBounds with its minimum before its maximum.
        ext.SetBounds(Math.Min(x1, x2), Math.Min(y1, y2), 0, Math.Max(x1, x2), Math.Max(y1, y2), 0)
        ' SelectShapes returns False when nothing meets the box, and in that case the rest is
        ' skipped.
        If selshapefile.SelectShapes(ext, 0, SelectMode.INTERSECTION, shapes) Then
            For Each s As Integer In shapes
                selshapefile.ShapeSelected(s) = True
            Next
            ' The first shape hit becomes the target of the cross and of modeltest.
            idcible = shapes(0)
            ' Type 3: the images of the PCA map and of the geography map select each other, as the table does (Table.GridMouseUp.vb:100-120); the cross then targets idcible.
            If Interfacex = 3 Then intersel = (tabnum = 1 And (selnom = "Images_EM" Or selnom = "Images_MS")) Or (tabnum = 2 And selnom = "images_EG")
            If Interfacex = 3 And intersel Then
                nouvellesel = False
                If tabnum = 1 Then intersel_sel() Else intersel_selb()
            End If
            ' The layer name shows the count, for example "Images_EM (3/40)" for 3 of 40 shapes
            ' selected.
            map.set_LayerName(sellay, selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")")
            selcol()
            map.Redraw()
            ' Only the legend of the map that was used is refreshed.
            If tabnum = 0 Then Contrôle.Legend1.Refresh()
            If tabnum = 1 Then Contrôle.Legend2.Refresh()
            If tabnum = 2 Then Contrôle.Legend3.Refresh()
            croixpremEMEG()
            selectab()
            ToolStripButton50.Enabled = True
            If ident = True Then maj_ident()
        End If
    End Sub

    Private Sub cliccarte(map As AxMapWinGIS.AxMap, tabnum As Integer, px As Double, py As Double)
        ' In measure mode clicks never select. They add a point only on the active map, with
        ' MapCursor 3 and no drag in progress.
        If mesureok Then
            tabact()
            If tabactif = tabnum And map.MapCursor = 3 And Not deplacement Then clicmesure(map, px, py)
            Exit Sub
        End If
        If selectok Then
            clicd = True
            ' Half-side of the click box in pixels: 20 pixels wide normally, 4 pixels wide on a
            ' polygon layer.
            Dim d As Integer = 10
            If [myClass]() = "Polygon" Then d = 2
            ' Left and bottom come first, with bottom at py + d because screen y grows downward.
            selectionbox(map, tabnum, px - d, py + d, px + d, py - d)
        End If
    End Sub

    Private Sub AxMap1_MouseDownEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MouseDownEvent) Handles AxMap1.MouseDownEvent
        cliccarte(AxMap1, 0, e.x, e.y)
    End Sub

    Private Sub AxMap2_MouseDownEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MouseDownEvent) Handles AxMap2.MouseDownEvent
        ' In model mode a click shows the PCA model instead of selecting, and only when neither
        ' selection nor measuring is active.
        If model And Not selectok And Not mesureok Then
            ' The PCA coordinates under the pointer (ModuleACP.projX2/projY2, Principal.MapHover.vb:85) drive the model.
            modeltest()
            If LN = "FR" Then
                TestEspaceTangent2.Text = "Approximation par le modèle ACP / x : " & scorexb & " / y : " & scoreyb
            Else
                TestEspaceTangent2.Text = "Approximation by the PCA model /x : " & scorexb & " / y : " & scoreyb
            End If
            ' Leaves without calling cliccarte, so the click neither selects nor measures.
            Exit Sub
        End If
        cliccarte(AxMap2, 1, e.x, e.y)
    End Sub

    Private Sub AxMap3_MouseDownEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MouseDownEvent) Handles AxMap3.MouseDownEvent
        cliccarte(AxMap3, 2, e.x, e.y)
    End Sub

    Private Sub AxMap1_SelectBoxFinal(sender As Object, e As AxMapWinGIS._DMapEvents_SelectBoxFinalEvent) Handles AxMap1.SelectBoxFinal
        If selectok Then selectionbox(AxMap1, 0, e.left, e.bottom, e.right, e.top)
    End Sub

    Private Sub AxMap2_SelectBoxFinal(sender As Object, e As AxMapWinGIS._DMapEvents_SelectBoxFinalEvent) Handles AxMap2.SelectBoxFinal
        If selectok Then selectionbox(AxMap2, 1, e.left, e.bottom, e.right, e.top)
    End Sub

    Private Sub AxMap3_SelectBoxFinal(sender As Object, e As AxMapWinGIS._DMapEvents_SelectBoxFinalEvent) Handles AxMap3.SelectBoxFinal
        If selectok Then selectionbox(AxMap3, 2, e.left, e.bottom, e.right, e.top)
    End Sub

    ''' <summary>
    ''' Hover outline, measuring rubber band and cursor coordinates of AxMap2_MouseMoveEvent (Principal.MapHover.vb:14) for another map.
    ''' </summary>
    Private Sub survolcarte(map As AxMapWinGIS.AxMap, px As Double, py As Double, ByRef projX As Double, ByRef projY As Double)
        ' The outline is drawn only on a map with the colorFonce background, in selection mode,
        ' and before any click since the selection tool was chosen.
        If map.CtlBackColor = colorFonce And selectok And Not clicd Then
            ' Removes the previous outline; the new one is drawn on drawing layer 8 as well.
            map.ClearDrawing(8)
            map.CursorMode = tkCursorMode.cmSelection
            Dim d As Integer = 10
            If [myClass]() = "Polygon" Then d = 2
            Dim x1, y1, x2, y2 As Double
            map.PixelToProj(px - d, py + d, x1, y1)
            map.PixelToProj(px + d, py - d, x2, y2)
            Dim ext As New Extents
            ext.SetBounds(x1, y1, 0, x2, y2, 0)
            If activshapefile.SelectShapes(ext, 0, SelectMode.INTERSECTION, shapes3) And map.LayerVisible(lay) Then
                loc4_hndl = map.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
                Dim se As Extents = activshapefile.Shape(shapes3(0)).Extents
                Dim xxmax, yymin, xxmin, yymax As Double
                ' The top-right corner maps to the smaller pixel y, so the names are swapped on
                ' the y side.
                map.ProjToPixel(se.xMax, se.yMax, xxmax, yymin)
                map.ProjToPixel(se.xMin, se.yMin, xxmin, yymax)
                ' A point has empty extents, so the box is grown by 7 pixels on each side into a
                ' 14-pixel square.
                If [myClass]() = "Point" Then
                    xxmax = xxmax + 7
                    yymin = yymin + 7
                    xxmin = xxmin - 7
                    yymax = yymax - 7
                End If
                Dim rouge As UInteger = Convert.ToUInt32(RGB(255, 0, 0))
                map.DrawLineEx(8, xxmin, yymin, xxmax, yymin, 1, rouge)
                map.DrawLineEx(8, xxmax, yymin, xxmax, yymax, 1, rouge)
                map.DrawLineEx(8, xxmax, yymax, xxmin, yymax, 1, rouge)
                map.DrawLineEx(8, xxmin, yymax, xxmin, yymin, 1, rouge)
                map.Refresh()
            End If
        End If

        ' The rubber band is cleared and redrawn on every move, from the last clicked pixel to the
        ' pointer, in colour 255, the same value RGB(255, 0, 0) gives.
        If mesureok Then map.ClearDrawing(1)
        If mesureok And map.MapCursor = 3 And Not deplacement And numdist > 0 Then
            draw_hndl1 = map.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
            Dim j As Integer = numdist - 1
            map.DrawLine(distec(j, 0), distec(j, 1), px, py, 1, 255)
        End If

        map.PixelToProj(px, py, projX, projY)
        ' The coordinates are rounded to two decimals before display and before they reach projX1a
        ' or projX3.
        projX = FormatNumber(projX, 2)
        projY = FormatNumber(projY, 2)
        If princ = "form" Then ToolStripTextBox7.Text = projX.ToString & " ; " & projY.ToString
    End Sub

    Private Sub AxMap1_MouseMoveEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MouseMoveEvent) Handles AxMap1.MouseMoveEvent
        survolcarte(AxMap1, e.x, e.y, projX1a, projY1a)
    End Sub

    Private Sub AxMap3_MouseMoveEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MouseMoveEvent) Handles AxMap3.MouseMoveEvent
        survolcarte(AxMap3, e.x, e.y, projX3, projY3)
    End Sub

    Private Sub AxMap2_DblClick(sender As Object, e As EventArgs) Handles AxMap2.DblClick
        ' Double-clicking AxMap2 while measuring resets the point tables and totals, removes the
        ' rubber band and empties the measure layer.
        If (AxMap1.NumLayers > 0 Or AxMap2.NumLayers > 0 Or AxMap3.NumLayers > 0) AndAlso mesureok Then
            AxMap2.MapCursor = tkCursor.crsrMapDefault
            dist = New Double(1000, 2) {}
            distec = New Double(1000, 2) {}
            numdist = 0
            totaldist = 0
            AxMap2.ClearDrawing(draw_hndl1)
            Dim shp1 As Shapefile = AxMap2.get_GetObject(layerhandleligne)
            ' Deleting index 0 NumShapes times removes every shape, whatever the count.
            For i = 0 To shp1.NumShapes - 1
                shp1.EditDeleteShape(0)
            Next
            AxMap2.Redraw()
            Mesure.RichTextBox1.Text = ""
            deplacement = False
        End If
    End Sub

    Private Sub AxMap2_ExtentsChanged(sender As Object, e As EventArgs) Handles AxMap2.ExtentsChanged
        ' The cross is redrawn after a zoom or pan unless the change came from a table click in a
        ' mode other than 1 or 2.
        If modetable = 1 Or modetable = 2 Or Not clictable Then
            Call majcroix()
        End If
    End Sub

    'Vue précédente / suivante (historique memotab, comme ToolStripButton15_Click et ToolStripButton19_Click)
    Private Sub etenduepred(map As AxMapWinGIS.AxMap, memotab(,) As Double, ByRef memoindex As Integer, ByRef maxindex As Boolean, ByRef maxhisto As Integer, histo As Boolean, bouton As ToolStripButton)
        map.CursorMode = tkCursorMode.cmNone
        If histo = False Then
            Dim extentpred As Extents = map.Extents
            ' On the first step back the map's own history is used, and ZoomToPrev returns the new
            ' index.
            memoindex = map.ZoomToPrev()
            If maxindex = False Then
                maxindex = True
                ' The first time, the top of the history is remembered, and the extent being left
                ' goes in the row after it so that etenduesuiv can come back to it. If ZoomToPrev
                ' returns 3, row 4 keeps the old extent, row 3 the current one, and maxhisto is 3.
                maxhisto = memoindex
                ' Clears the first 20 elements of the table in row-major order before the new rows
                ' are written.
                Array.Clear(memotab, 0, 20)
                memotab(memoindex + 1, 0) = extentpred.xMin
                memotab(memoindex + 1, 1) = extentpred.yMin
                memotab(memoindex + 1, 2) = extentpred.xMax
                memotab(memoindex + 1, 3) = extentpred.yMax
            End If
            Dim ext As Extents = map.Extents
            memotab(memoindex, 0) = ext.xMin
            memotab(memoindex, 1) = ext.yMin
            memotab(memoindex, 2) = ext.xMax
            memotab(memoindex, 3) = ext.yMax
        ElseIf memoindex > 0 Then
            memoindex = memoindex - 1
            Dim ext As New Extents
            ext.SetBounds(memotab(memoindex, 0), memotab(memoindex, 1), 0, memotab(memoindex, 2), memotab(memoindex, 3), 0)
            map.Extents = ext
        End If
        If memoindex = 0 Then bouton.Enabled = False
    End Sub

    Private Sub etenduesuiv(map As AxMapWinGIS.AxMap, memotab(,) As Double, ByRef memoindex As Integer, maxindex As Boolean, maxhisto As Integer, ByRef histo As Boolean, bouton As ToolStripButton, boutonpred As ToolStripButton)
        map.CursorMode = tkCursorMode.cmNone
        ' Moves forward while the index is at most maxhisto. With maxhisto 3, index 3 goes to 4,
        ' the extent saved at the first step back; the index is then past maxhisto and the button
        ' is disabled.
        If maxindex And memoindex <= maxhisto Then
            ' After this, etenduepred reads the stored rows rather than calling ZoomToPrev.
            histo = True
            memoindex = memoindex + 1
            Dim ext As New Extents
            ext.SetBounds(memotab(memoindex, 0), memotab(memoindex, 1), 0, memotab(memoindex, 2), memotab(memoindex, 3), 0)
            map.Extents = ext
            boutonpred.Enabled = True
        End If
        If Not maxindex Or memoindex > maxhisto Then bouton.Enabled = False
    End Sub

    Private Sub ToolStripButton11_Click(sender As Object, e As EventArgs) Handles ToolStripButton11.Click
        ' princ picks the map shown in the main view: "form" AxMap1, "geo" AxMap3, "acp" AxMap2.
        ' The cross is redrawn only for the last two.
        If princ = "form" Then etenduepred(AxMap1, memotab1, memoindex1, maxindex1, maxhisto1, histo1, ToolStripButton11)
        If princ = "geo" Then etenduepred(AxMap3, memotab3, memoindex3, maxindex3, maxhisto3, histo3, ToolStripButton11) : majcroix()
        If princ = "acp" Then etenduepred(AxMap2, memotab2, memoindex2, maxindex2, maxhisto2, histo2, ToolStripButton11) : majcroix()
        ToolStripButton46.Enabled = True
    End Sub

    Private Sub ToolStripButton46_Click(sender As Object, e As EventArgs) Handles ToolStripButton46.Click
        If princ = "form" Then etenduesuiv(AxMap1, memotab1, memoindex1, maxindex1, maxhisto1, histo1, ToolStripButton46, ToolStripButton11)
        If princ = "geo" Then etenduesuiv(AxMap3, memotab3, memoindex3, maxindex3, maxhisto3, histo3, ToolStripButton46, ToolStripButton11) : majcroix()
        If princ = "acp" Then etenduesuiv(AxMap2, memotab2, memoindex2, maxindex2, maxhisto2, histo2, ToolStripButton46, ToolStripButton11) : majcroix()
    End Sub

    Private Sub ToolStripButton41_Click(sender As Object, e As EventArgs) Handles ToolStripButton41.Click
        ' The second view shows AxMap1 when the PCA map is the main one, and AxMap2 otherwise.
        If princ = "acp" Then
            etenduesuiv(AxMap1, memotab1, memoindex1, maxindex1, maxhisto1, histo1, ToolStripButton41, ToolStripButton15)
        Else
            etenduesuiv(AxMap2, memotab2, memoindex2, maxindex2, maxhisto2, histo2, ToolStripButton41, ToolStripButton15)
            majcroix()
        End If
    End Sub

    Private Sub ToolStripButton45_Click(sender As Object, e As EventArgs) Handles ToolStripButton45.Click
        ' The third view shows AxMap1 when the geography map is the main one, and AxMap3
        ' otherwise.
        If princ = "geo" Then
            etenduesuiv(AxMap1, memotab1, memoindex1, maxindex1, maxhisto1, histo1, ToolStripButton45, ToolStripButton19)
        Else
            etenduesuiv(AxMap3, memotab3, memoindex3, maxindex3, maxhisto3, histo3, ToolStripButton45, ToolStripButton19)
            majcroix()
        End If
    End Sub

    'Disposition des vues (after a change the cross is redrawn as after a zoom, by majcroix: croixpremEMEG needs a selection)
    Private Sub TabControl1_DoubleClick(sender As Object, e As EventArgs) Handles TabControl1.DoubleClick
        vueforme()
    End Sub

    ' formprinc's level blocks set the tools of a new project (ACP enables them later); here only the view changes.
    Private Sub vueforme()
        Dim niveau As Integer = Interfacex
        ' The level is restored right after, so only code that formprinc runs sees 0.
        Interfacex = 0
        formprinc()
        Interfacex = niveau
    End Sub

    Private Sub TabControl2_DoubleClick(sender As Object, e As EventArgs) Handles TabControl2.DoubleClick
        acpprinc()
    End Sub

    Private Sub TabControl3_DoubleClick(sender As Object, e As EventArgs) Handles TabControl3.DoubleClick
        geoprinc()
    End Sub

    ' The map under the mouse becomes the active one read by tabact (Contrôle tab 0, 1, 2).
    Private Sub TabControl1_MouseEnter(sender As Object, e As EventArgs) Handles TabControl1.MouseEnter, TabControl2.MouseEnter, TabControl3.MouseEnter
        Dim n As Integer = 0
        If sender Is TabControl2 Then n = 1
        If sender Is TabControl3 Then n = 2
        ' Changes nothing when Contrôle's tabs are disabled or fewer than n + 1. For example, with
        ' two tabs, entering TabControl3 has no effect.
        If Contrôle.TabControl1.Enabled And n < Contrôle.TabControl1.TabCount Then Contrôle.TabControl1.SelectedIndex = n
    End Sub

    Private Sub ToolStrip1_MouseEnter(sender As Object, e As EventArgs) Handles ToolStrip1.MouseEnter
        Me.Focus()
    End Sub

    Private Sub ToolStrip1_MouseHover(sender As Object, e As EventArgs) Handles ToolStrip1.MouseHover, ToolStrip3.MouseHover, ToolStrip4.MouseHover, ToolStrip5.MouseHover
        Me.Activate()
    End Sub

    Private Sub SplitContainer1_DoubleClick(sender As Object, e As EventArgs) Handles SplitContainer1.DoubleClick
        ' The flag stops the MouseUp that follows the double click from moving the splitter to the
        ' pointer; MouseLeave clears it.
        dblclicksplit1 = True
        SplitContainer1.SplitterDistance = CInt(Me.Width / 2)
        SplitContainer1.Refresh()
        majcroix()
    End Sub

    Private Sub SplitContainer1_MouseLeave(sender As Object, e As EventArgs) Handles SplitContainer1.MouseLeave
        dblclicksplit1 = False
    End Sub

    Private Sub SplitContainer1_MouseUp(sender As Object, e As MouseEventArgs) Handles SplitContainer1.MouseUp
        ToolStripButton3.Checked = False
        If Not dblclicksplit1 Then
            ' Without a double click, the splitter goes to the pointer's x.
            SplitContainer1.SplitterDistance = e.X
            SplitContainer1.Refresh()
            majcroix()
        End If
    End Sub

    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Skipped while the form is hidden.
        If Me.Visible Then majcroix()
    End Sub

    Private Sub Principal_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Me.Visible Then majcroix()
    End Sub

    ' ToolStripButton3: the main view takes the whole width, or gives it back.
    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
        ToolStripButton3.Checked = SplitContainer1.Panel2Collapsed
        majcroix()
    End Sub

    ' ToolStripButton5 / 8: the second / third view takes the whole height of its column, or gives it back.
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click, ToolStripButton8.Click
        ' haut leaves the second panel only its minimum height, so the first panel fills the
        ' column; bas does the opposite. With a height of 600, Panel2MinSize 25 and SplitterWidth
        ' 4, haut is 571.
        Dim haut As Integer = SplitContainer2.Height - SplitContainer2.Panel2MinSize - SplitContainer2.SplitterWidth
        Dim bas As Integer = SplitContainer2.Panel1MinSize
        Dim cible As Integer = haut
        If sender Is ToolStripButton8 Then cible = bas
        ' Both icons turn grey, and only the pressed button turns green when the splitter actually
        ' moved.
        ToolStripButton5.Image = My.Resources.applicationgris
        ToolStripButton8.Image = My.Resources.applicationgris
        ' The container may keep the splitter a pixel short of the target: a press that moves nothing gives the view back.
        Dim avant As Integer = SplitContainer2.SplitterDistance
        SplitContainer2.SplitterDistance = cible
        If SplitContainer2.SplitterDistance = avant Then
            SplitContainer2.SplitterDistance = CInt(SplitContainer2.Height / 2)
        Else
            CType(sender, ToolStripButton).Image = My.Resources.applicationvert
        End If
        majcroix()
    End Sub

    ' ToolStripButton6 / 9: the view of the second / third panel becomes the main one.
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click, ToolStripButton9.Click
        Dim panneau As SplitterPanel = SplitContainer2.Panel1
        If sender Is ToolStripButton9 Then panneau = SplitContainer2.Panel2
        ' The tab controls move between panels when views are swapped, so the view is found by
        ' which tab control the panel now holds.
        If TabControl1.Parent Is panneau Then
            vueforme()
        ElseIf TabControl2.Parent Is panneau Then
            acpprinc()
        ElseIf TabControl3.Parent Is panneau Then
            geoprinc()
        End If
        majcroix()
    End Sub

End Class
