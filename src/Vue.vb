''' <summary>
''' Shows a secondary map in a resizable tool window, with toolbar buttons for zoom, pan, full
''' extent, hide and refresh acting on the AxMapvue control. Refresh rebuilds this map from one of
''' three maps on Principal: the first six characters of the window title pick the source map and
''' its matching legend on Contrôle. Layers are copied by index, and only those the legend marks
''' visible are added. The source map's extents are then applied, so both maps show the same area.
''' </summary>
Public Class Vue

    Private Sub Vue_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.FormBorderStyle = FormBorderStyle.SizableToolWindow

    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ' Hide keeps the form and its layers alive, so it can be shown again without being
        ' rebuilt.
        Me.Hide()

    End Sub

    Private Sub ToolStrip1_MouseEnter(sender As Object, e As EventArgs) Handles ToolStrip1.MouseEnter
        Me.Focus()

    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Me.AxMapvue.ZoomIn(0.5)
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Me.AxMapvue.ZoomOut(0.5)

    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Me.AxMapvue.CursorMode = MapWinGIS.tkCursorMode.cmPan

    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        Me.AxMapvue.ZoomToMaxVisibleExtents()

    End Sub

    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click

        ' A title such as "vue EG …" gives "vue EG" and selects AxMap3 with Legend3. A title
        ' matching none of the three prefixes leaves the map unchanged.
        Dim vueId As String = Strings.Left(Me.Text, 6)
        Dim shapefile As New MapWinGIS.Shapefile
        Dim extent As New MapWinGIS.Extents

        If vueId = "vue FO" Then
            ' The extents are read before the layers are swapped and set back at the end, so this
            ' view ends on the source map's area.
            extent = Principal.AxMap1.Extents
            For j = 0 To Me.AxMapvue.NumLayers
                Me.AxMapvue.RemoveLayerWithoutClosing(j)
            Next
            ' Legend entry i and LayerHandle(i) must refer to the same layer. Hidden layers are
            ' skipped, not added as invisible layers.
            For i = 0 To Contrôle.Legend1.Layers.Count - 1
                lay = Principal.AxMap1.LayerHandle(i)
                shapefile = Principal.AxMap1.GetObject(lay)
                If Contrôle.Legend1.Layers(i).Visible = True Then
                    Me.AxMapvue.AddLayer(shapefile, True)
                End If
            Next
            Me.AxMapvue.Extents = extent

        End If

        If vueId = "vue EM" Then
            extent = Principal.AxMap2.Extents
            For j = 0 To Me.AxMapvue.NumLayers
                Me.AxMapvue.RemoveLayerWithoutClosing(j)
            Next
            For i = 0 To Contrôle.Legend2.Layers.Count - 1
                lay = Principal.AxMap2.LayerHandle(i)
                shapefile = Principal.AxMap2.GetObject(lay)
                If Contrôle.Legend2.Layers(i).Visible = True Then
                    Me.AxMapvue.AddLayer(shapefile, True)
                End If
            Next
            Me.AxMapvue.Extents = extent

        End If

        If vueId = "vue EG" Then
            extent = Principal.AxMap3.Extents
            For j = 0 To Me.AxMapvue.NumLayers
                Me.AxMapvue.RemoveLayerWithoutClosing(j)
            Next
            For i = 0 To Contrôle.Legend3.Layers.Count - 1
                lay = Principal.AxMap3.LayerHandle(i)
                shapefile = Principal.AxMap3.GetObject(lay)
                If Contrôle.Legend3.Layers(i).Visible = True Then
                    Me.AxMapvue.AddLayer(shapefile, True)
                End If
            Next
            Me.AxMapvue.Extents = extent

        End If
    End Sub
End Class
