' Selection commands for map layers spread over up to three map tabs: select all, invert, cancel,
' plus selection styling, enabling table menus and resetting a function panel. Each selection
' command first fixes the working tab and layer with layactif/tabact or layselect/tab. It then
' changes the selection flags in selshapefile and rebuilds the module-level shapes array of
' selected shape indices. Finally it relabels the layer in the map with a "(selected/total)" count
' and redraws. Interfacex decides which tabs take part (1 only the first, 2 adds the second, 3
' adds the third), and intersel links the layers named Images_EM, Images_MS and images_EG so that
' a change on one map is mirrored on its partner shapefile. When ident is set, each command ends
' by calling maj_ident.
Imports MapWinGIS
Imports System.Collections.ObjectModel
Imports System.Math
Imports Accord
Imports Accord.Statistics
Imports Accord.Math

Partial Module Module1
    ''' <summary>
    ''' Selects every shape of the selection layer on whichever tab TabControl1 currently shows; the
    ''' three branches differ only in which map and legend they update.
    ''' </summary>
    Public Sub tout_sel()
        ' The previous selection is dropped first and nouvellesel flags the new one; layselect and
        ' tab are called before sellay, tabselect and selshapefile are read below.
        annulselect()
        nouvellesel = True
        layselect()
        tab()
        ' The table key joins tab index and layer index as text, so tab 1 with layer 4 gives "14";
        ' activmenutable builds cletable in the same format to look up tables.
        cletabsel = tabselect.ToString & sellay.ToString
        Principal.ToolStripButton50.Enabled = True
        If Contrôle.TabControl1.SelectedIndex = 0 Then
            If Principal.AxMap1.LayerVisible(sellay) Then
                ' shapes is refilled with every index, so a layer of 5 shapes gives {0,1,2,3,4};
                ' with no shapes the ReDim to -1 leaves an empty array.
                Dim nshx As Long = selshapefile.NumShapes

                ReDim Module1.shapes(nshx - 1)
                Dim i As Long
                Dim nv As String

                For i = 0 To nshx - 1
                    shapes(i) = i
                Next

                For i = 0 To selshapefile.NumShapes - 1
                    selshapefile.set_ShapeSelected(i, True)
                Next
                ' The label shows the layer name followed by selected/total, for example "(5/5)"
                ' after all five shapes are selected.
                nv = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                Principal.AxMap1.set_LayerName(sellay, nv)
                Contrôle.Legend1.Refresh()
                Principal.AxMap1.Redraw()
            End If
            ' selectab runs even when the layer is hidden, so the table side is refreshed whatever
            ' the map displays.
            selectab()
        End If
        If Contrôle.TabControl1.SelectedIndex = 1 Then
            If Principal.AxMap2.LayerVisible(sellay) Then
                Dim nshx As Long = selshapefile.NumShapes

                ReDim Module1.shapes(nshx - 1)
                Dim i As Long
                Dim nv As String

                For i = 0 To nshx - 1
                    shapes(i) = i
                Next

                For i = 0 To selshapefile.NumShapes - 1
                    selshapefile.set_ShapeSelected(i, True)
                Next
                nv = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                Principal.AxMap2.set_LayerName(sellay, nv)
                Contrôle.Legend2.Refresh()
                Principal.AxMap2.Redraw()
            End If
            selectab()
        End If
        If Contrôle.TabControl1.SelectedIndex = 2 Then
            If Principal.AxMap3.LayerVisible(sellay) Then
                Dim nshx As Long = selshapefile.NumShapes

                ReDim Module1.shapes(nshx - 1)
                Dim i As Long
                Dim nv As String

                For i = 0 To nshx - 1
                    shapes(i) = i
                Next

                For i = 0 To selshapefile.NumShapes - 1
                    selshapefile.set_ShapeSelected(i, True)
                Next
                nv = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                Principal.AxMap3.set_LayerName(sellay, nv)
                Contrôle.Legend3.Refresh()
                Principal.AxMap3.Redraw()
            End If
            selectab()
        End If
        If ident = True Then
            maj_ident()
        End If
    End Sub
    ''' <summary>
    ''' Inverts the selection of the active layer on the active tab, handling exactly one tab
    ''' through the If/ElseIf chain further down.
    ''' </summary>
    Public Sub invers_sel()
        layactif()
        tabact()
        Principal.ToolStripButton50.Enabled = True
        ' Because comparisons bind tighter than Or and And, this is True unless intersel is set
        ' and nom is Images_EM, images_EG or Images_MS; for those linked layers the existing
        ' selection is kept so the inversion acts on it.
        If intersel = False Or (intersel = True And (nom = "Images_EM" Or nom = "images_EG" Or nom = "Images_MS")) = False Then
            If tabactif = 0 Then
                ' A selection held on another layer or another tab is cleared so that only the
                ' active layer's selection is inverted.
                If (selshapefile.NumShapes > 0 And sellay <> lay) Or tabselect <> 0 Then
                    annulselect()
                End If
                selectab()
            End If
            ' The second tab exists only when Interfacex is 2 or 3, the third only when it is 3;
            ' selectab is called once for each block that applies.
            If Interfacex = 2 Or Interfacex = 3 Then
                If tabactif = 1 Then
                    If (selshapefile.NumShapes > 0 And sellay <> lay) Or tabselect <> 1 Then
                        annulselect()
                    End If
                End If
                selectab()
            End If
            If Interfacex = 3 Then
                If tabactif = 2 Then
                    If (selshapefile.NumShapes > 0 And sellay <> lay) Or tabselect <> 2 Then
                        annulselect()
                    End If
                End If
                selectab()
            End If
        End If
        layselect()
        tab()
        cletabsel = tabselect.ToString & sellay.ToString
        If (Interfacex = 1 Or Interfacex = 2 Or Interfacex = 3) And tabactif = 0 Then
            If Principal.AxMap1.LayerVisible(sellay) Then
                Dim nshx As Long = selshapefile.NumShapes
                Dim nv As String
                Dim i, a As Integer

                ' After InvertSelection, the loop gathers the indices that are now selected, with
                ' a counting them from zero. Example: 5 shapes with 1 and 3 selected become
                ' {0,2,4}, a = 3, and ReDim Preserve trims shapes to three entries.
                selshapefile.InvertSelection()

                ReDim Module1.shapes(nshx - 1)
                i = 0

                For i = 0 To selshapefile.NumShapes - 1
                    If selshapefile.ShapeSelected(i) = True Then
                        shapes(a) = i
                        a = a + 1
                    End If
                Next
                ' When nothing ends up selected, a is 0 and shapes becomes an empty array.
                ReDim Preserve shapes(a - 1)
                nv = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                Principal.AxMap1.set_LayerName(sellay, nv)
                Contrôle.Legend1.Refresh()
                Principal.AxMap1.Redraw()
            End If
            selectab()
        ElseIf (Interfacex = 2 Or Interfacex = 3) And tabactif = 1 Then
            If Principal.AxMap2.LayerVisible(sellay) Then
                Dim nshx As Long = selshapefile.NumShapes
                Dim nv As String
                Dim i, a As Integer

                selshapefile.InvertSelection()

                ReDim Module1.shapes(nshx - 1)
                i = 0
                For i = 0 To selshapefile.NumShapes - 1
                    If selshapefile.ShapeSelected(i) = True Then
                        shapes(a) = i
                        a = a + 1
                    End If
                Next
                ' idcible ends as the last, highest selected index of the scanned shapefile; if
                ' shapes 2 and 7 are selected it becomes 7. It keeps its old value when nothing is
                ' selected.
                If Interfacex = 3 Then
                    If nom = "Images_EM" Or nom = "Images_MS" Then
                        For i = 0 To selshapefile3.NumShapes - 1
                            If selshapefile3.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    Else
                        For i = 0 To selshapefile2.NumShapes - 1
                            If selshapefile2.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    End If
                ElseIf LN = "FR" Then
                    ' Right(...,13) takes the last 13 characters of the file path, the length of
                    ' "Images_EM.shp", so only that file name matches.
                    If Interfacex = 2 And Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 Then
                        For i = 0 To selshapefile.NumShapes - 1
                            If selshapefile.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    End If
                Else
                    If Interfacex = 2 And Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 Then
                        For i = 0 To selshapefile.NumShapes - 1
                            If selshapefile.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    End If
                End If
                ReDim Preserve shapes(a - 1)
                ' With linked layers, inverting on the second tab also inverts selshapefile2 and
                ' redraws the third map so both views show complementary sets.
                If (selnom = "Images_EM" Or selnom = "Images_MS") And intersel = True Then
                    selshapefile2.InvertSelection()
                    Principal.AxMap3.Redraw()
                End If
                nv = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                Principal.AxMap2.set_LayerName(sellay, nv)
                Principal.AxMap2.Redraw()

                Contrôle.Legend2.Refresh()
                ' The partner layer sellayb on the third map is relabelled with selshapefile2's
                ' own selected and total counts.
                If intersel = True And Interfacex = 3 Then
                    Dim a_name As String = "images_EG" & " (" & selshapefile2.NumSelected.ToString & "/" & selshapefile2.NumShapes.ToString & ")"
                    Principal.AxMap3.set_LayerName(sellayb, a_name)
                    Contrôle.Legend3.Refresh()
                End If
            End If
            selectab()
        ElseIf Interfacex = 3 And tabactif = 2 Then
            If Principal.AxMap3.LayerVisible(sellay) Then
                Dim nshx As Long = selshapefile.NumShapes
                Dim nv As String
                Dim i, a As Integer

                selshapefile.InvertSelection()

                ReDim Module1.shapes(nshx - 1)
                i = 0
                For i = 0 To selshapefile.NumShapes - 1
                    If selshapefile.ShapeSelected(i) = True Then
                        shapes(a) = i
                        a = a + 1
                    End If
                Next
                If Interfacex = 3 Then
                    If nom = "Images_EM" Or nom = "Images_MS" Then
                        For i = 0 To selshapefile3.NumShapes - 1
                            If selshapefile3.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    Else
                        For i = 0 To selshapefile2.NumShapes - 1
                            If selshapefile2.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    End If
                ElseIf LN = "FR" Then
                    If Interfacex = 2 And Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 Then
                        For i = 0 To selshapefile.NumShapes - 1
                            If selshapefile.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    End If
                Else
                    If Interfacex = 2 And Microsoft.VisualBasic.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 Then
                        For i = 0 To selshapefile.NumShapes - 1
                            If selshapefile.ShapeSelected(i) = True Then
                                idcible = i
                            End If
                        Next
                    End If
                End If
                ReDim Preserve shapes(a - 1)
                ' Only images_EG triggers the mirrored inversion on selshapefile3 and a redraw of
                ' the second map.
                If selnom = "images_EG" And intersel = True Then
                    selshapefile3.InvertSelection()
                    Principal.AxMap2.Redraw()
                    Contrôle.Legend2.Refresh()
                End If
                nv = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                Principal.AxMap3.set_LayerName(sellay, nv)
                Principal.AxMap3.Redraw()

                Contrôle.Legend3.Refresh()
                ' The partner label text is Images_EM when LN is "FR" and Images_MS otherwise,
                ' matching the file name tested in the LN branches above.
                If LN = "FR" Then
                    If intersel = True And Interfacex = 3 Then
                        Dim a_name As String = "Images_EM" & " (" & selshapefile3.NumSelected.ToString & "/" & selshapefile3.NumShapes.ToString & ")"
                        Principal.AxMap2.set_LayerName(sellayc, a_name)
                        Contrôle.Legend2.Refresh()
                    End If
                Else
                    If intersel = True And Interfacex = 3 Then
                        Dim a_name As String = "Images_MS" & " (" & selshapefile3.NumSelected.ToString & "/" & selshapefile3.NumShapes.ToString & ")"
                        Principal.AxMap2.set_LayerName(sellayc, a_name)
                        Contrôle.Legend2.Refresh()
                    End If
                End If
            End If
            selectab()
        End If
        If ident = True Then
            maj_ident()
        End If
    End Sub
    ''' <summary>
    ''' Cancels the selection; the drawing layer loc3_hndl is cleared on all three maps before
    ''' anything else.
    ''' </summary>
    Public Sub annul_sel()
        Principal.AxMap1.ClearDrawing(loc3_hndl)
        Principal.AxMap2.ClearDrawing(loc3_hndl)
        Principal.AxMap3.ClearDrawing(loc3_hndl)
        layactif()
        tabact()
        ' For the linked layers with intersel on, the selection is cleared whichever tab and layer
        ' currently hold it.
        If (nom = "images_EG" Or nom = "Images_EM" Or nom = "Images_MS") And intersel = True Then
            annulselect()
            If ident = True Then
                maj_ident()
            End If
        End If
        ' The & concatenation is evaluated before =, so tab and layer are compared as joined text;
        ' the inner tests then check each part separately and that Interfacex allows that tab.
        If tabactif & lay = tabselect & sellay Then
            If tabactif = 0 And tabselect = 0 And lay = sellay Then
                annulselect()
            End If
            If (Interfacex = 2 Or Interfacex = 3) And tabactif = 1 And tabselect = 1 And lay = sellay Then
                annulselect()
            End If
            If Interfacex = 3 And tabactif = 2 And tabselect = 2 And lay = sellay Then
                annulselect()
            End If
            ' Selection mode is left whenever the active tab and layer pass the check above:
            ' selectok goes False, the button returns to white and all three maps get cursor mode
            ' none.
            selectok = False
            Principal.ToolStripButton23.BackColor = Color.White
            Principal.AxMap1.CursorMode = tkCursorMode.cmNone
            Principal.AxMap2.CursorMode = tkCursorMode.cmNone
            Principal.AxMap3.CursorMode = tkCursorMode.cmNone
            If ident = True Then
                maj_ident()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives four shapefiles the same selection look: fill colour, circle point symbols of size 10,
    ''' and saDrawingOptions so these options replace the default highlight.
    ''' </summary>
    Public Sub selcol()
        ' RGB returns an Integer colour; it is converted to the UInt32 that FillColor takes.
        Dim col As UInt32 = Convert.ToUInt32(RGB(255, 255, 50))

        activshapefile.SelectionDrawingOptions.FillColor = col
        selshapefile.SelectionDrawingOptions.FillColor = col
        selshapefile2.SelectionDrawingOptions.FillColor = col
        selshapefile3.SelectionDrawingOptions.FillColor = col

        activshapefile.SelectionDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
        selshapefile.SelectionDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
        selshapefile2.SelectionDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle
        selshapefile3.SelectionDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle

        activshapefile.SelectionDrawingOptions.PointSize = 10
        selshapefile.SelectionDrawingOptions.PointSize = 10
        selshapefile2.SelectionDrawingOptions.PointSize = 10
        selshapefile3.SelectionDrawingOptions.PointSize = 10

        activshapefile.SelectionAppearance = tkSelectionAppearance.saDrawingOptions
        selshapefile.SelectionAppearance = tkSelectionAppearance.saDrawingOptions
        selshapefile2.SelectionAppearance = tkSelectionAppearance.saDrawingOptions
        selshapefile3.SelectionAppearance = tkSelectionAppearance.saDrawingOptions

        Principal.AxMap1.Redraw()
        Principal.AxMap2.Redraw()
    End Sub
    ''' <summary>
    ''' Enables the toolbar and menu of attribute table forms looked up in tables.
    ''' </summary>
    Public Sub activmenutable()
        If Interfacex = 3 Then
            ' For the linked tables in Interfacex 3, both the forms keyed by cletabsel2 and
            ' cletabsel3 are enabled; tablex is left on the second one, which receives focus, and
            ' Exit Sub skips the single-table path.
            If nomtable = "Images_EM" Or nomtable = "images_EG" Or nomtable = "Images_MS" Then
                tablex = tables.Item(cletabsel2)
                tablex.ToolStrip1.Enabled = True
                tablex.MenuStrip1.Enabled = True

                tablex = tables.Item(cletabsel3)
                tablex.ToolStrip1.Enabled = True
                tablex.MenuStrip1.Enabled = True

                tablex.Focus()
                Exit Sub
            End If
        End If

        layactif()
        tabact()
        ' The key uses the same tab-then-layer text format as cletabsel, so tab 0 with layer 3
        ' gives "03".
        Dim cletable As String = tabactif.ToString & lay.ToString

        tablex = tables(cletable)
        tablex.ToolStrip1.Enabled = True
        tablex.MenuStrip1.Enabled = True
    End Sub
    ''' <summary>
    ''' Resets the Fonctions panel by disabling its combo boxes, buttons, labels and text boxes and
    ''' restoring the three argument captions.
    ''' </summary>
    Public Sub effacerlabfonction()
        Fonctions.ComboBox2.Enabled = False
        Fonctions.Button3.Enabled = False
        Fonctions.ComboBox1.Enabled = False
        Fonctions.ComboBox1.Enabled = False
        Fonctions.Button2.Enabled = False
        Fonctions.Label4.Enabled = False
        Fonctions.Label4.Text = "Argument 1"
        Fonctions.Label5.Enabled = False
        Fonctions.Label5.Text = "Argument 2"
        Fonctions.Label6.Enabled = False
        Fonctions.Label6.Text = "Argument 3"
        Fonctions.TextBox1.Enabled = False
        Fonctions.TextBox2.Enabled = False
        Fonctions.TextBox3.Enabled = False
    End Sub
End Module
