' Tracks mouse movement and other events on the form's map controls. While AxMap2 shows the
' colorFonce background and selectok is set, each move hit-tests the active shapefile in a small
' box around the cursor and outlines the first hit in red on drawing layer 8. Every move also
' stores rounded projected coordinates in ModuleACP. In measure mode, each move redraws a
' rubber-band line from the last recorded measure point, snapping to a point of capturex2 when
' enabled. Double-clicking AxMap3 resets the measure state.
Imports AxMapWinGIS
Imports MapWinGIS
Imports System.Security.Cryptography
Imports Accord.Math
Imports Accord.Statistics
Imports System.Data.OleDb
Imports Accord
Imports System
Imports System.Math
Imports System.Threading.Thread
Partial Public Class Principal
    Inherits System.Windows.Forms.Form

    Private Sub AxMap2_MouseMoveEvent(ByVal sender As Object, ByVal e As AxMapWinGIS._DMapEvents_MouseMoveEvent) Handles AxMap2.MouseMoveEvent



        If AxMap2.CtlBackColor = colorFonce And selectok Then
            AxMap2.ClearDrawing(8)
            AxMap2.CursorMode = tkCursorMode.cmSelection
            Dim ext_select As Extents = New Extents
            Dim minx As Point = New Point
            Dim maxy As Point = New Point
            ' Half-size of the hit box in pixels: 10 gives a 20-pixel square around the cursor;
            ' polygons use 2 so neighbouring polygons are not all caught.
            Dim pixel_diff = 10
            If [myClass] = "Polygon" Then pixel_diff = 2
            ' The two corners are taken diagonally opposite around the cursor, e.g. cursor
            ' (100,50) with 10 gives pixels (90,60) and (110,40).
            Call AxMap2.PixelToProj(e.x - pixel_diff, e.y + pixel_diff, minx.x, minx.y)
            Call AxMap2.PixelToProj(e.x + pixel_diff, e.y - pixel_diff, maxy.x, maxy.y)

            ext_select.SetBounds(minx.x, maxy.y, 0, maxy.x, minx.y, 0)

            ' Plain And evaluates every operand, so SelectShapes runs and fills shapes3 even when
            ' clicd is set or the layer is hidden.
            If Not clicd And activshapefile.SelectShapes(ext_select, 0, SelectMode.INTERSECTION, shapes3) And Contrôle.Legend2.Layers(lay).Visible = True Then
                loc4_hndl = AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)

                Dim shape0 = activshapefile.Shape(shapes3(0))
                Dim valTmp As Double
                valTmp = shape0.Extents.xMin
                Dim valTmp1 As Double
                valTmp1 = shape0.Extents.xMax
                Dim valTmp2 As Double
                valTmp2 = shape0.Extents.yMin
                Dim valTmp3 As Double
                valTmp3 = shape0.Extents.yMax


                Dim xxmax As Double = 0
                Dim yymin As Double = 0

                ' The top-right corner (xMax,yMax) maps to the smaller pixel y, hence its name
                ' yymin.
                AxMap2.ProjToPixel(valTmp1, valTmp3, xxmax, yymin)
                Dim xxmin As Double = 0
                Dim yymax As Double = 0
                AxMap2.ProjToPixel(valTmp, valTmp2, xxmin, yymax)
                ' A point's extents have no size, so each side is pushed out 7 pixels to give a
                ' visible 14-pixel square.
                If [myClass] = "Point" Then
                    xxmax = xxmax + 7
                    yymin = yymin + 7
                    xxmin = xxmin - 7
                    yymax = yymax - 7
                End If

                ' The four segments trace the rectangle on layer 8, which the ClearDrawing(8) call
                ' above erases on the next move.
                Call AxMap2.DrawLineEx(8, xxmin, yymin, xxmax, yymin, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                Call AxMap2.DrawLineEx(8, xxmax, yymin, xxmax, yymax, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                Call AxMap2.DrawLineEx(8, xxmax, yymax, xxmin, yymax, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                Call AxMap2.DrawLineEx(8, xxmin, yymax, xxmin, yymin, 1, Convert.ToUInt32(RGB(255, 0, 0)))
                AxMap2.Refresh()
            End If
        End If


        Dim projX2 As Double
        Dim projY2 As Double
        Call AxMap2.PixelToProj(e.x, e.y, projX2, projY2)
        ' FormatNumber rounds to two decimals through a formatted string before the value is
        ' stored back as a Double.
        projX2 = FormatNumber(projX2, 2)
        projY2 = FormatNumber(projY2, 2)
        ModuleACP.projX2 = Double.Parse(projX2)
        ModuleACP.projY2 = Double.Parse(projY2)
        If princ = "form" Then ToolStripTextBox7.Text = projX2.ToString & " ; " & projY2.ToString

        ' Erases the previous rubber-band line before a new one is drawn.
        If mesureok Then
            AxMap2.ClearDrawing(1)
        End If

        ' Needs cursor 3, no move in progress and at least one recorded measure point.
        If mesureok And AxMap2.MapCursor = 3 And Not deplacement And numdist > 0 Then

            draw_hndl1 = AxMap2.NewDrawing(tkDrawReferenceList.dlScreenReferencedList)
            Dim j As Double
            ' The last recorded point is row numdist-1; its columns 0 and 1 are used directly as
            ' pixel coordinates.
            j = numdist - 1
            Dim a As Double
            Dim b As Double
            a = distec(j, 0)
            b = distec(j, 1)
            Dim minx As Point = New Point
            Dim maxy As Point = New Point
            Dim pixel_diff = Integer.Parse(Mesure.ComboBox1.SelectedItem)
            Call AxMap2.PixelToProj(e.x - pixel_diff, e.y + pixel_diff, minx.x, minx.y)
            Call AxMap2.PixelToProj(e.x + pixel_diff, e.y - pixel_diff, maxy.x, maxy.y)
            Dim ext_select As Extents = New Extents
            ext_select.SetBounds(minx.x, maxy.y, 0, maxy.x, minx.y, 0)
            If Mesure.CheckBox1.Checked Then
                If capturex2.SelectShapes(ext_select, 0, SelectMode.INTERSECTION, shapes4) Then


                    Dim c As Double
                    Dim d As Double

                    ' Fields 1 and 2 of the first hit supply projected x and y, which are
                    ' converted to pixels so the line snaps to that point.
                    c = capturex2.CellValue(1, shapes4(0))
                    d = capturex2.CellValue(2, shapes4(0))
                    Dim x3 As Double
                    Dim y3 As Double
                    Call AxMap2.ProjToPixel(c, d, x3, y3)
                    Call AxMap2.DrawPoint(x3, y3, 8, 255)

                    Call AxMap2.DrawLine(a, b, x3, y3, 1, 255)


                Else
                    Call AxMap2.DrawLine(a, b, e.x, e.y, 1, 255)
                End If
            Else
                Call AxMap2.DrawLine(a, b, e.x, e.y, 1, 255)
            End If

        End If


    End Sub

    Private Sub AxMap3_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles AxMap3.DblClick
        If (AxMap1.NumLayers > 0 Or AxMap2.NumLayers > 0 Or AxMap3.NumLayers > 0) AndAlso mesureok Then
            AxMap3.MapCursor = tkCursor.crsrMapDefault
            dist = Nothing
            distec = Nothing
            ' Bounds 1000 and 2 give 1001 rows of 3 columns, emptying all recorded measure points.
            dist = New Double(1000, 2) {}
            distec = New Double(1000, 2) {}
            numdist = 0
            totaldist = 0
            AxMap3.ClearDrawing(draw_hndl1)
            Dim shp1 As Shapefile = AxMap3.get_GetObject(layerhandleligne)
            ' Always deletes index 0 because the remaining shapes shift down; the count is read
            ' once when the loop starts.
            For i = 0 To shp1.NumShapes - 1
                shp1.EditDeleteShape(0)
            Next
            AxMap3.Redraw()
            Mesure.RichTextBox1.Text = ""
            deplacement = False
        End If
    End Sub

    Private Sub AxMap3_ExtentsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AxMap3.ExtentsChanged
        ' majcroix runs in table modes 1 or 2, or whenever clictable is not set.
        If modetable = 1 Or modetable = 2 Or Not clictable Then
            Call majcroix()
        End If

    End Sub


End Class
