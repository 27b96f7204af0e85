' Lets the user type an X and Y map coordinate and act on one of three maps on Principal, chosen
' by tabactif (0, 1 or 2). With the first option, Apply recentres the view on the point and keeps
' the view's width and height. With the second, it zooms to a 200-unit square around the point by
' way of a temporary polygon layer. Both draw a small cross at the point and record its drawing
' handle in croix. The third option works on the button's mouse events instead: pressing draws
' full-view lines through the point, releasing clears them, and loc2_hndl carries the handle
' between the two. Crosses stay until Button2 or closing the form runs EffacerCroix.
Imports MapWinGIS
Imports System.Collections.Generic
Public Class XY

    ' Each cross drawn by Apply, with the map that holds it.
    Private ReadOnly croix As New List(Of Tuple(Of AxMapWinGIS.AxMap, Integer))

    ''' <summary>
    ''' Each handle is cleared on the map it was created on, since handle numbers belong to one map.
    ''' The list is then emptied so a later call does not clear the same handles again.
    ''' </summary>
    Private Sub EffacerCroix()
        For Each c In croix
            c.Item1.ClearDrawing(c.Item2)
        Next
        croix.Clear()
    End Sub

    ''' <summary>
    ''' Closing the form removes the crosses it drew, so none are left on the maps once the form is
    ''' gone.
    ''' </summary>
    Private Sub XY_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        EffacerCroix()
    End Sub

    ''' <summary>
    ''' As an owned form of Principal, this window stays in front of it and is minimised and closed
    ''' along with it.
    ''' </summary>
    Private Sub XY_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
    End Sub

    ''' <summary>
    ''' Apply runs one of two branches for whichever map tabactif selects: centre on the point
    ''' (RadioButton1) or zoom around it (RadioButton2). Either branch sets XY_x and XY_y, stores a
    ''' new drawing handle in draw_hndl1 and appends it to croix.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        tabact()
        layactif()
        Dim verifx, verify As Double
        ' The coordinates are checked only when an option is chosen. Both boxes must parse, so the
        ' later Double.Parse calls cannot throw. With no option checked, nothing below matches and
        ' the click does nothing.
        If (RadioButton1.Checked OrElse RadioButton2.Checked OrElse RadioButton3.Checked) AndAlso
            (Not Double.TryParse(TextBox1.Text, verifx) OrElse Not Double.TryParse(TextBox2.Text, verify)) Then
            ' LN picks the language of the message, French for "FR" and English otherwise.
            If LN = "FR" Then
                MessageBox.Show("Coordonnées X et Y invalides.")
            Else
                MessageBox.Show("Invalid X and Y coordinates.")
            End If
            Exit Sub
        End If
        ' aller vers un point
        Dim xmin, xmax, ymin, ymax As Double
        Dim xpix, ypix, dx, dy As Double

        ' The three map blocks below differ only in which AxMap and Legend they use. A change to
        ' one should be made to all three.
        If tabactif = 0 Then 'onglet Carte 1
            If RadioButton1.Checked Then 'se déplacer vers
                ' Double.Parse reads the text with the current culture's decimal separator. An
                ' empty or non-numeric box is refused at the top of this handler.
                XY_x = Double.Parse(TextBox1.Text)
                XY_y = Double.Parse(TextBox2.Text)

                Dim ext1 As Extents

                ' The current extent is read first so its size can be kept while only its centre
                ' moves.
                ext1 = Principal.AxMap1.Extents
                xmin = ext1.xMin
                ymax = ext1.yMax
                xmax = ext1.xMax
                ymin = ext1.yMin
                ' Example: xMin 1000, xMax 3000, yMin 500, yMax 1500 give dx 2000 and dy 1000.
                dx = xmax - xmin
                dy = ymax - ymin
                ' With the point (5000, 2000) and the sizes above, the new bounds are x 4000 to
                ' 6000 and y 1500 to 2500. The scale is unchanged and the point sits at the
                ' centre.
                xmin = XY_x - dx / 2
                xmax = XY_x + dx / 2
                ymax = XY_y + dy / 2
                ymin = XY_y - dy / 2

                ' SetBounds takes the corners as (xMin, yMin, zMin, xMax, yMax, zMax). Here ymax
                ' is passed in the yMin slot and ymin in the yMax slot, with both z values set to
                ' 0. The extent must be assigned back to the map for the view to change.
                ext1.SetBounds(xmin, ymax, 0, xmax, ymin, 0)
                Principal.AxMap1.Extents = ext1
                Principal.AxMap1.ProjToPixel(XY_x, XY_y, xpix, ypix)

                Principal.AxMap1.Redraw()

                ' ----------------------------------------------------------------------------------- symbole de localisation -----------------------------------------------------------------------------------
                draw_hndl1 = Principal.AxMap1.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
                ' The map is stored with the handle so EffacerCroix can clear it on the right map,
                ' even after the active tab changes.
                croix.Add(Tuple.Create(Principal.AxMap1, draw_hndl1))

                ' In a spatially referenced drawing, coordinates are map units. The cross is two
                ' lines, each 100 units long and crossing at the point, drawn with width 2 and
                ' colour 255. It follows the point when the view is panned or zoomed.
                Principal.AxMap1.DrawLine(XY_x - 50, XY_y, XY_x + 50, XY_y, 2, 255)
                Principal.AxMap1.DrawLine(XY_x, XY_y - 50, XY_x, XY_y + 50, 2, 255)
            End If

            If RadioButton2.Checked Then 'zoomer sur
                Dim newsf As New MapWinGIS.Shapefile
                ' The in-memory polygon shapefile exists only to give ZoomToLayer an extent to
                ' fit.
                newsf.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POLYGON)
                Dim newlay As Integer
                Dim newshape As New MapWinGIS.Shape
                newshape.Create(MapWinGIS.ShpfileType.SHP_POLYGON)

                Dim newpoint1 As New MapWinGIS.Point
                ' Vertices run around a square 200 units on a side, centred on the point. For
                ' (5000, 2000) they are (4900, 2100), (5100, 2100), (5100, 1900) and (4900, 1900).
                newpoint1.x = Double.Parse(TextBox1.Text) - 100
                newpoint1.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint1, 0)

                Dim newpoint2 As New MapWinGIS.Point
                newpoint2.x = Double.Parse(TextBox1.Text) + 100
                newpoint2.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint2, 1)

                Dim newpoint3 As New MapWinGIS.Point
                newpoint3.x = Double.Parse(TextBox1.Text) + 100
                newpoint3.y = Double.Parse(TextBox2.Text) - 100
                newshape.InsertPoint(newpoint3, 2)

                Dim newpoint4 As New MapWinGIS.Point
                newpoint4.x = Double.Parse(TextBox1.Text) - 100
                newpoint4.y = Double.Parse(TextBox2.Text) - 100
                newshape.InsertPoint(newpoint4, 3)

                Dim newpoint5 As New MapWinGIS.Point
                ' The fifth vertex repeats the first, closing the polygon ring.
                newpoint5.x = Double.Parse(TextBox1.Text) - 100
                newpoint5.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint5, 4)

                ' The shape is inserted at index 0 of the empty shapefile, so the layer's extent
                ' is exactly the square.
                newsf.EditInsertShape(newshape, 0)

                ' AddLayer returns the layer handle used both for the zoom and for the removal
                ' further down. False passes the layer as not visible.
                newlay = Principal.AxMap1.AddLayer(newsf, False)
                Principal.AxMap1.ZoomToLayer(newlay)

                ' ----------------------------------------------------------------------------------- symbole de localisation -----------------------------------------------------------------------------------
                XY_x = Double.Parse(TextBox1.Text)
                XY_y = Double.Parse(TextBox2.Text)

                ' The cross is drawn after the zoom, so it lands inside the new view at the centre
                ' of the square.
                draw_hndl1 = Principal.AxMap1.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
                croix.Add(Tuple.Create(Principal.AxMap1, draw_hndl1))

                Principal.AxMap1.DrawLine(XY_x - 50, XY_y, XY_x + 50, XY_y, 2, 255)
                Principal.AxMap1.DrawLine(XY_x, XY_y - 50, XY_x, XY_y + 50, 2, 255)

                Dim indicelayer1 As Integer
                ' The temporary layer is removed right after the cross is drawn, together with its
                ' legend entry, and the shapefile is closed. Only the new view and the cross
                ' remain. The layer is found by the handle AddLayer returned.
                indicelayer1 = newlay
                Principal.AxMap1.RemoveLayer(indicelayer1)
                Contrôle.Legend1.Layers.Remove(indicelayer1)
                Contrôle.Legend1.Refresh()
                newsf.Close()

                Principal.AxMap1.Redraw()

            End If
        End If

        ' Same two options as for the first map, applied to AxMap2.
        If tabactif = 1 Then 'onglet Carte 2

            If RadioButton1.Checked Then
                XY_x = Double.Parse(TextBox1.Text)
                XY_y = Double.Parse(TextBox2.Text)

                Dim ext2 As Extents

                ' Recentres on the point while keeping the view's width and height, as in the
                ' first map's block.
                ext2 = Principal.AxMap2.Extents
                xmin = ext2.xMin
                ymax = ext2.yMax
                xmax = ext2.xMax
                ymin = ext2.yMin
                dx = xmax - xmin
                dy = ymax - ymin
                xmin = XY_x - dx / 2
                xmax = XY_x + dx / 2
                ymax = XY_y + dy / 2
                ymin = XY_y - dy / 2

                ' As for the first map, the y bounds go into SetBounds in the reverse order of its
                ' parameter names.
                ext2.SetBounds(xmin, ymax, 0, xmax, ymin, 0)
                Principal.AxMap2.Extents = ext2
                Principal.AxMap2.ProjToPixel(XY_x, XY_y, xpix, ypix)

                Principal.AxMap2.Redraw()

                ' ----------------------------------------------------------------------------------- symbole de localisation -----------------------------------------------------------------------------------
                draw_hndl1 = Principal.AxMap2.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
                ' Tagged with AxMap2, so EffacerCroix clears this handle on the second map.
                croix.Add(Tuple.Create(Principal.AxMap2, draw_hndl1))

                Principal.AxMap2.DrawLine(XY_x - 50, XY_y, XY_x + 50, XY_y, 2, 255)
                Principal.AxMap2.DrawLine(XY_x, XY_y - 50, XY_x, XY_y + 50, 2, 255)

            End If

            ' Temporary 200-unit square around the point, used only to zoom AxMap2, then removed.
            If RadioButton2.Checked Then
                Dim newsf As New MapWinGIS.Shapefile
                newsf.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POLYGON)
                Dim newlay As Integer
                Dim newshape As New MapWinGIS.Shape
                newshape.Create(MapWinGIS.ShpfileType.SHP_POLYGON)

                Dim newpoint1 As New MapWinGIS.Point
                newpoint1.x = Double.Parse(TextBox1.Text) - 100
                newpoint1.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint1, 0)

                Dim newpoint2 As New MapWinGIS.Point
                newpoint2.x = Double.Parse(TextBox1.Text) + 100
                newpoint2.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint2, 1)

                Dim newpoint3 As New MapWinGIS.Point
                newpoint3.x = Double.Parse(TextBox1.Text) + 100
                newpoint3.y = Double.Parse(TextBox2.Text) - 100
                newshape.InsertPoint(newpoint3, 2)

                Dim newpoint4 As New MapWinGIS.Point
                newpoint4.x = Double.Parse(TextBox1.Text) - 100
                newpoint4.y = Double.Parse(TextBox2.Text) - 100
                newshape.InsertPoint(newpoint4, 3)

                Dim newpoint5 As New MapWinGIS.Point
                newpoint5.x = Double.Parse(TextBox1.Text) - 100
                newpoint5.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint5, 4)

                newsf.EditInsertShape(newshape, 0)

                ' The handle from AddLayer on AxMap2 drives both the zoom and the removal.
                newlay = Principal.AxMap2.AddLayer(newsf, False)
                Principal.AxMap2.ZoomToLayer(newlay)

                ' ----------------------------------------------------------------------------------- symbole de localisation -----------------------------------------------------------------------------------
                XY_x = Double.Parse(TextBox1.Text)
                XY_y = Double.Parse(TextBox2.Text)

                draw_hndl1 = Principal.AxMap2.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
                croix.Add(Tuple.Create(Principal.AxMap2, draw_hndl1))

                Principal.AxMap2.DrawLine(XY_x - 50, XY_y, XY_x + 50, XY_y, 2, 255)
                Principal.AxMap2.DrawLine(XY_x, XY_y - 50, XY_x, XY_y + 50, 2, 255)

                Dim indicelayer2 As Integer
                ' The temporary layer and its entry in Legend2 are removed, and the shapefile is
                ' closed, leaving only the new view and the cross.
                indicelayer2 = newlay
                Principal.AxMap2.RemoveLayer(indicelayer2)
                Contrôle.Legend2.Layers.Remove(indicelayer2)
                Contrôle.Legend2.Refresh()
                newsf.Close()

                Principal.AxMap2.Redraw()

            End If
        End If

        ' Same two options again, applied to AxMap3.
        If tabactif = 2 Then 'onglet Carte 3

            If RadioButton1.Checked Then
                XY_x = Double.Parse(TextBox1.Text)
                XY_y = Double.Parse(TextBox2.Text)

                Dim ext3 As Extents

                ext3 = Principal.AxMap3.Extents
                xmin = ext3.xMin
                ymax = ext3.yMax
                xmax = ext3.xMax
                ymin = ext3.yMin
                dx = xmax - xmin
                dy = ymax - ymin
                xmin = XY_x - dx / 2
                xmax = XY_x + dx / 2
                ymax = XY_y + dy / 2
                ymin = XY_y - dy / 2

                ' Extent written back to AxMap3 after recentring, with the same argument order as
                ' for the other maps.
                ext3.SetBounds(xmin, ymax, 0, xmax, ymin, 0)
                Principal.AxMap3.Extents = ext3
                Principal.AxMap3.ProjToPixel(XY_x, XY_y, xpix, ypix)

                Principal.AxMap3.Redraw()

                ' ----------------------------------------------------------------------------------- symbole de localisation -----------------------------------------------------------------------------------
                draw_hndl1 = Principal.AxMap3.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
                croix.Add(Tuple.Create(Principal.AxMap3, draw_hndl1))

                Principal.AxMap3.DrawLine(XY_x - 50, XY_y, XY_x + 50, XY_y, 2, 255)
                Principal.AxMap3.DrawLine(XY_x, XY_y - 50, XY_x, XY_y + 50, 2, 255)

            End If

            If RadioButton2.Checked Then
                Dim newsf As New MapWinGIS.Shapefile
                newsf.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POLYGON)
                Dim newlay As Integer
                Dim newshape As New MapWinGIS.Shape
                newshape.Create(MapWinGIS.ShpfileType.SHP_POLYGON)

                Dim newpoint1 As New MapWinGIS.Point
                newpoint1.x = Double.Parse(TextBox1.Text) - 100
                newpoint1.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint1, 0)

                Dim newpoint2 As New MapWinGIS.Point
                newpoint2.x = Double.Parse(TextBox1.Text) + 100
                newpoint2.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint2, 1)

                Dim newpoint3 As New MapWinGIS.Point
                newpoint3.x = Double.Parse(TextBox1.Text) + 100
                newpoint3.y = Double.Parse(TextBox2.Text) - 100
                newshape.InsertPoint(newpoint3, 2)

                Dim newpoint4 As New MapWinGIS.Point
                newpoint4.x = Double.Parse(TextBox1.Text) - 100
                newpoint4.y = Double.Parse(TextBox2.Text) - 100
                newshape.InsertPoint(newpoint4, 3)

                Dim newpoint5 As New MapWinGIS.Point
                newpoint5.x = Double.Parse(TextBox1.Text) - 100
                newpoint5.y = Double.Parse(TextBox2.Text) + 100
                newshape.InsertPoint(newpoint5, 4)

                newsf.EditInsertShape(newshape, 0)

                ' The handle from AddLayer on AxMap3 is used for the zoom and then for the removal
                ' below.
                newlay = Principal.AxMap3.AddLayer(newsf, False)
                Principal.AxMap3.ZoomToLayer(newlay)

                ' ----------------------------------------------------------------------------------- symbole de localisation -----------------------------------------------------------------------------------
                XY_x = Double.Parse(TextBox1.Text)
                XY_y = Double.Parse(TextBox2.Text)

                draw_hndl1 = Principal.AxMap3.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)
                croix.Add(Tuple.Create(Principal.AxMap3, draw_hndl1))

                Principal.AxMap3.DrawLine(XY_x - 50, XY_y, XY_x + 50, XY_y, 2, 255)
                Principal.AxMap3.DrawLine(XY_x, XY_y - 50, XY_x, XY_y + 50, 2, 255)

                Dim indicelayer3 As Integer
                ' The temporary layer and its entry in Legend3 are removed, and the shapefile is
                ' closed.
                indicelayer3 = newlay
                Principal.AxMap3.RemoveLayer(indicelayer3)
                Contrôle.Legend3.Layers.Remove(indicelayer3)
                Contrôle.Legend3.Refresh()
                newsf.Close()

                Principal.AxMap3.Redraw()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Pressing the button with RadioButton3 checked draws two lines through the point, each
    ''' spanning the whole visible extent. Button1_MouseUp clears them, so they show only while the
    ''' button is held.
    ''' </summary>
    Private Sub Button1_MouseDown(sender As Object, e As MouseEventArgs) Handles Button1.MouseDown
        tabact()
        layactif()
        Dim xmaxi, xmini, ymaxi, ymini As Double
        Dim savex, savey As Double
        ' Without two valid numbers, the press draws nothing and gives no message.
        If Not Double.TryParse(TextBox1.Text, savex) OrElse Not Double.TryParse(TextBox2.Text, savey) Then Exit Sub

        ' ----------------------------------------------- Situer -----------------------------------------------
        If tabactif = 0 Then
            If RadioButton3.Checked Then
                Dim ext1 As Extents

                ' The lines are bounded by the extent at the moment of the press. They reach from
                ' edge to edge of the current view only.
                ext1 = Principal.AxMap1.Extents
                xmaxi = ext1.xMax
                xmini = ext1.xMin
                ymaxi = ext1.yMax
                ymini = ext1.yMin

                ' Only the latest handle is kept in loc2_hndl, and MouseUp clears that one. These
                ' lines are not added to croix, so Button2 does not remove them.
                loc2_hndl = Principal.AxMap1.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)

                savex = Double.Parse(TextBox1.Text)
                savey = Double.Parse(TextBox2.Text)

                ' The horizontal line runs from xMin to xMax at height Y, and the vertical line
                ' runs from yMin to yMax at position X. Both are width 1 and in the colour given
                ' by RGB(255, 0, 0).
                Principal.AxMap1.DrawLine(xmini, savey, xmaxi, savey, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                Principal.AxMap1.DrawLine(savex, ymini, savex, ymaxi, 1, Convert.ToUInt32(RGB(255, 0, 0)))

                ' A Refresh repaints the control so the drawing shows while the button is still
                ' down.
                Principal.AxMap1.Refresh()
            End If
        End If

        ' Same locate lines for AxMap2, bounded by its current extent.
        If tabactif = 1 Then 'onglet Carte 2
            If RadioButton3.Checked Then
                Dim ext2 As Extents

                ext2 = Principal.AxMap2.Extents
                xmaxi = ext2.xMax
                xmini = ext2.xMin
                ymaxi = ext2.yMax
                ymini = ext2.yMin

                loc2_hndl = Principal.AxMap2.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)

                savex = Double.Parse(TextBox1.Text)
                savey = Double.Parse(TextBox2.Text)

                Principal.AxMap2.DrawLine(xmini, savey, xmaxi, savey, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                Principal.AxMap2.DrawLine(savex, ymini, savex, ymaxi, 1, Convert.ToUInt32(RGB(255, 0, 0)))

                Principal.AxMap2.Refresh()
            End If
        End If

        If tabactif = 2 Then 'onglet Carte 3
            If RadioButton3.Checked Then
                Dim ext3 As Extents

                ext3 = Principal.AxMap3.Extents
                xmaxi = ext3.xMax
                xmini = ext3.xMin
                ymaxi = ext3.yMax
                ymini = ext3.yMin

                ' The handle goes into the same shared loc2_hndl, for MouseUp to clear on AxMap3.
                loc2_hndl = Principal.AxMap3.NewDrawing(MapWinGIS.tkDrawReferenceList.dlSpatiallyReferencedList)

                savex = Double.Parse(TextBox1.Text)
                savey = Double.Parse(TextBox2.Text)

                Principal.AxMap3.DrawLine(xmini, savey, xmaxi, savey, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                Principal.AxMap3.DrawLine(savex, ymini, savex, ymaxi, 1, Convert.ToUInt32(RGB(255, 0, 0)))

                Principal.AxMap3.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Releasing the button clears the drawing from the press. It uses tabactif as set again by
    ''' tabact(), so it clears on the map selected at release time.
    ''' </summary>
    Private Sub Button1_MouseUp(sender As Object, e As MouseEventArgs) Handles Button1.MouseUp
        tabact()
        layactif()
        ' ----------------------------------------------- Situer -----------------------------------------------
        If tabactif = 0 Then
            If RadioButton3.Checked Then
                ' Clearing does nothing for RadioButton1 or 2, so crosses drawn by Apply survive
                ' the release.
                Principal.AxMap1.ClearDrawing(loc2_hndl)
                Principal.AxMap1.Refresh()
                Principal.AxMap1.Redraw()
            End If
        End If

        ' Clears the locate lines on AxMap2 and repaints.
        If tabactif = 1 Then 'onglet Carte 2
            If RadioButton3.Checked Then
                Principal.AxMap2.ClearDrawing(loc2_hndl)
                Principal.AxMap2.Refresh()
                Principal.AxMap2.Redraw()
            End If
        End If

        If tabactif = 2 Then 'onglet Carte 3
            If RadioButton3.Checked Then
                ' Clears the locate lines on AxMap3 and repaints.
                Principal.AxMap3.ClearDrawing(loc2_hndl)
                Principal.AxMap3.Refresh()
                Principal.AxMap3.Redraw()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each Apply records its drawing handle for its own map, so this clears every cross drawn
    ''' on each map.
    ''' </summary>
    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click
        ' ----------------------------------------------- effacer le point -----------------------------------------------
        EffacerCroix()
    End Sub

End Class
