' Shows and hides map features by the identifier held in idview and keeps the toolbar boxes and
' open attribute tables in step with it. afficherform rebuilds the categories of eligible
' shapefile layers and leaves only the category named after idview visible. afficherformchoix
' reuses the existing categories, reads attribute values into the toolbar and can zoom to a stored
' extent. effacerform hides the categories again, and selectenregtable moves each table grid to
' the matching row. Each map routine skips layers whose file path contains the project's Image_
' prefix.
Imports System.IO.Directory
Imports MapWinGIS
Imports Accord.Statistics
Imports System.Drawing.Imaging
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports MapWinGeoProc
Imports System.Diagnostics.Eventing.Reader
Imports System.Data.SqlClient
Imports Accord.MachineLearning.VectorMachines.Learning
Imports Accord.MachineLearning
Imports Accord.Statistics.Kernels
Imports Accord.Statistics.Filters
Imports Accord.Statistics.Distributions
Imports MapWinGIS.tkLineStipple
Imports MapWinGIS.tkFillStipple

Partial Module Module1

    ''' <summary>
    ''' Runs only for interface modes 2 and 3; in any other mode the map is left untouched.
    ''' </summary>
    Public Sub afficherform()
        If Interfacex = 2 Or Interfacex = 3 Then
            ' The loop bound comes from Legend1, but handles come from AxMap1 by the same
            ' position, so both must list the same layers in the same order.
            For k = 0 To Contrôle.Legend1.Layers.Count - 1
                Dim hand As Integer = Principal.AxMap1.LayerHandle(k)
                shpview = Principal.AxMap1.GetObject(hand)
                Dim str As String
                str = PathPROJET & "\Image_"
                ' InStr returns 0 when the Image_ path prefix is absent, so only non-image layers
                ' are restyled.
                If InStr(shpview.Filename, str) = 0 Then
                    If LN = "FR" Then
                        ' French project names: the grid, reference-point and _IL layers keep
                        ' their own styling and are left out by filename suffix.
                        If Microsoft.VisualBasic.Right(shpview.Filename, 13) <> "Grille_CG.shp" And Microsoft.VisualBasic.Right(shpview.Filename, 12) <> "Grille_G.shp" And Microsoft.VisualBasic.Right(shpview.Filename, 23) <> "Points_de_référence.shp" And Microsoft.VisualBasic.Right(shpview.Filename, 7) <> "_IL.shp" Then
                            ' Categories are regenerated on every call from field index 1, so the
                            ' category names match that field's values and can be compared with
                            ' idview. If no name matches, every category ends up hidden and the
                            ' text box keeps its old value.
                            shpview.Categories.Generate(1, 1, 0)
                            shpview.Categories.ApplyExpressions()
                            Dim vall As String
                            vall = idview.ToString
                            For C = 0 To shpview.Categories.Count - 1

                                If shpview.Categories(C).Name = vall Then
                                    shpview.Categories.Item(C).DrawingOptions.Visible = True
                                    Principal.ToolStripTextBox4.Text = idview.ToString
                                Else
                                    shpview.Categories.Item(C).DrawingOptions.Visible = False
                                End If
                            Next
                        End If
                    Else
                        ' English project names with the same exclusions: grids, reference points
                        ' and the _BG suffix.
                        If Microsoft.VisualBasic.Right(shpview.Filename, 11) <> "Grid_CG.shp" And Microsoft.VisualBasic.Right(shpview.Filename, 10) <> "Grid_G.shp" And Microsoft.VisualBasic.Right(shpview.Filename, 20) <> "Reference_points.shp" And Microsoft.VisualBasic.Right(shpview.Filename, 7) <> "_BG.shp" Then
                            shpview.Categories.Generate(1, 1, 0)
                            shpview.Categories.ApplyExpressions()
                            Dim vall As String
                            vall = idview.ToString
                            For C = 0 To shpview.Categories.Count - 1

                                If shpview.Categories(C).Name = vall Then
                                    shpview.Categories.Item(C).DrawingOptions.Visible = True
                                    Principal.ToolStripTextBox4.Text = idview.ToString
                                Else
                                    shpview.Categories.Item(C).DrawingOptions.Visible = False
                                End If
                            Next

                        End If
                    End If
                End If
            Next
            ' Collapses every legend entry after the visibility changes.
            For k = 0 To Contrôle.Legend1.Layers.Count - 1
                Contrôle.Legend1.Layers(k).Expanded = False
            Next
        End If
    End Sub


    ''' <summary>
    ''' Unlike afficherform, this runs in any interface mode and does not regenerate categories, so
    ''' it depends on categories already present on each layer.
    ''' </summary>
    Public Sub afficherformchoix()
        For k = 0 To Contrôle.Legend2.Map.NumLayers - 1
            Dim hand As Integer = Contrôle.Legend2.Map.LayerHandle(k)
            Dim nom As String
            nom = Contrôle.Legend2.Map.LayerName(hand)
            If InStr(nom, "Images_EM") > 0 Or InStr(nom, "Images_MS") > 0 Then
            End If
        Next

        For k = 0 To Contrôle.Legend1.Layers.Count - 1
            Dim hand As Integer = Principal.AxMap1.LayerHandle(k)
            shpview = Principal.AxMap1.GetObject(hand)
            shpview = Principal.AxMap1.GetObject(hand)
            Dim valview As String
            valview = idview.ToString
            Dim str As String
            str = PathPROJET & "\Image_"

            ' Image_ layers are passed over and the loop moves on to the next layer.
            If InStr(shpview.Filename, str) = 0 Then
                For C = 0 To shpview.Categories.Count - 1

                    If shpview.Categories(C).Name = valview Then
                        shpview.Categories.Item(C).DrawingOptions.Visible = True
                        Principal.AxMap1.Redraw()
                        Dim num1 As Integer = Principal.ToolStripComboBox1.SelectedIndex

                        ' CellValue takes the field from the combo's selected index and the shape
                        ' from idview, so the combo items must follow the field order of sfACP_P.
                        Principal.ToolStripTextBox4.Text = sfACP_P.CellValue(num1, idview).ToString
                        ' Mode 3 fills two more boxes from the fields chosen in the second and
                        ' third combos.
                        If Interfacex = 3 Then
                            Dim num2 As Integer = Principal.ToolStripComboBox2.SelectedIndex
                            Principal.ToolStripTextBox5.Text = sfACP_P.CellValue(num2, idview).ToString
                            Dim num3 As Integer = Principal.ToolStripComboBox3.SelectedIndex
                            Principal.ToolStripTextBox6.Text = sfACP_P.CellValue(num3, idview).ToString
                        End If
                    Else
                        shpview.Categories.Item(C).DrawingOptions.Visible = False
                    End If
                Next
            Else
                Continue For
            End If
        Next
        If modetrack = True Then
            Dim extentx As MapWinGIS.Extents = New MapWinGIS.Extents
            Dim xmin, xmax, ymin, ymax As Double
            ' Scans rows 0 through compteur2+1 inclusive of the shared extent table.
            For k = 0 To compteur2 + 1
                ' In VB, comparing a string with Nothing treats Nothing as empty, so both unset
                ' and empty rows are skipped.
                If tabemprise(k, 0) <> Nothing Then
                    Dim val, val2 As String

                    val = idview.ToString
                    val2 = tabemprise(k, 0)
                    If val = val2 Then
                        ' Columns 1 to 4 hold xmin, xmax, ymin, ymax as text; for the row
                        ' ("12","100","200","50","80") and idview 12, these give 100, 200, 50 and
                        ' 80.
                        xmin = Double.Parse(tabemprise(k, 1))
                        xmax = Double.Parse(tabemprise(k, 2))
                        ymin = Double.Parse(tabemprise(k, 3))
                        ymax = Double.Parse(tabemprise(k, 4))
                        extentx.SetBounds(xmax, ymax, 0, xmin, ymin, 0)
                        Principal.AxMap1.Extents = extentx
                        Principal.AxMap1.ZoomOut(0.3)
                        Principal.AxMap1.Update()
                        Principal.AxMap1.Refresh()
                        ' Stops at the first row whose identifier matches, so any later duplicate
                        ' is ignored.
                        Exit For
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Undoes the highlighting: every category of every non-image layer is hidden, in modes 2 and 3
    ''' only.
    ''' </summary>
    Public Sub effacerform()
        If Interfacex = 2 Or Interfacex = 3 Then
            Contrôle.Legend1.Update()
            Contrôle.Legend1.Refresh()
            Principal.AxMap1.Update()
            Principal.AxMap1.Refresh()
            Dim hand As Integer
            For k = 0 To Contrôle.Legend1.Layers.Count - 1
                hand = Principal.AxMap1.LayerHandle(k)
                shpview = Principal.AxMap1.GetObject(hand)
                Dim str As String
                str = PathPROJET & "\Image_"
                If InStr(shpview.Filename, str) = 0 Then
                    For C = 0 To shpview.Categories.Count - 1
                        shpview.Categories.Item(C).DrawingOptions.Visible = False
                    Next
                    ' In mode 3 the value boxes are not cleared and keep their last content.
                    If Interfacex = 2 Then
                        Principal.ToolStripTextBox4.Text = ""
                    End If

                End If
            Next
            ' A single redraw after all layers have been changed.
            Principal.AxMap1.Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Acts only while table_vuesel is set, syncing every open table to idview.
    ''' </summary>
    Public Sub selectenregtable()
        If table_vuesel = True Then
            Dim tbl As Table
            ' The tables collection is walked from 1 to Count, matching one-based indexing.
            For k = 1 To tables.Count
                tbl = New Table
                tbl = tables(k)
                For i = 0 To tbl.DataGridView1.Rows.Count - 1
                    If tbl.DataGridView1.Rows(i).Cells(0).Value = idview Then
                        ' Setting the CurrencyManager position moves the current record of the
                        ' grid's bound source. The loop does not stop at a match, so the last
                        ' matching row wins.
                        CType(tbl.DataGridView1.BindingContext(tbl.DataGridView1.DataSource), CurrencyManager).Position = i

                    End If
                Next
            Next
        End If
    End Sub
End Module
