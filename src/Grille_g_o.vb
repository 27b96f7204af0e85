' Builds a grid of square polygon cells over the study area and fills each cell with the averages
' of six point attributes. It also keeps a second copy that holds only the non-empty cells, for
' mapping. The click handler reads the cell count from the form and writes Grillegeo_G.shp under
' the project's Grilles or Grids folder, then derives Grillegeo2_G.shp from it. Both shapefile
' objects, the map on Principal, the legend on Contrôle and the point layers sfploc2 and
' selshapefile2 are shared with other code. Each output layer is dropped from the legend and its
' files deleted before it is rebuilt, and the handler ends by filling the combos and resetting
' DataGridView2.
Imports System.Data.OleDb
Imports System.IO
Imports MapWinGIS
Imports Accord.Math

Partial Public Class Grille_géo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole pipeline in one pass: extent, cell size, cell outlines, first shapefile,
    ''' averaging, filtered second shapefile, then form setup. Every output is recreated from
    ''' scratch, so clicking again replaces both layers instead of adding more.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim resultat As Integer
        Dim fID As New MapWinGIS.Field
        Dim FF1 As New MapWinGIS.Field
        Dim FF2 As New MapWinGIS.Field
        Dim FF3 As New MapWinGIS.Field
        Dim FF4 As New MapWinGIS.Field
        Dim FF5 As New MapWinGIS.Field
        Dim FF6 As New MapWinGIS.Field
        Dim shploc As New MapWinGIS.Shapefile
        Dim shape As MapWinGIS.Shape
        Dim id As Integer


        Contrôle.Legend3.Map = Principal.AxMap3.GetOcx


        ' The layer at chemloc is opened only to read its bounding box, which is widened by 10 map
        ' units on every side, and it is closed straight after.
        shploc.Open(chemloc)

        Dim cminx As Double
        Dim cmaxx As Double
        Dim cminy As Double
        Dim cmaxy As Double

        cminx = shploc.Extents.xMin - 10
        cmaxx = shploc.Extents.xMax + 10
        cminy = shploc.Extents.yMin - 10
        cmaxy = shploc.Extents.yMax + 10
        shploc.Close()

        ' With RadioButton2 the grid covers the map's current view instead, widened the same way,
        ' and the chemloc extent read above is discarded.
        If RadioButton2.Checked = True Then
            Dim extnt As Extents
            extnt = Principal.AxMap3.Extents
            cmaxx = extnt.xMax + 10
            cmaxy = extnt.yMax + 10
            cminx = extnt.xMin - 10
            cminy = extnt.yMin - 10
        End If



        Dim longx As Double = cmaxx - cminx
        Dim longy As Double = cmaxy - cminy

        ' pasmaille is the side length shared by every cell; it is set only when RadioButton1 or
        ' RadioButton2 is checked.
        Dim pasmaille As Double

        If RadioButton1.Checked = True Or RadioButton2.Checked = True Then

            ' Text that is not an integer reads as 0. Values outside 1 to 200 are
            ' replaced by 20, and the text box and track bar are set to match.
            Dim Nbmaille As Long
            Long.TryParse(TextBox2.Text, Nbmaille)
            If Nbmaille <= 0 Or Nbmaille > 200 Then
                Nbmaille = 20
                TextBox2.Text = 20
                TrackBar1.Value = 20
                MsgBox("Le nombre de mailles doit être supérieur à 0 et inférieur à 200")
                Me.Cursor = Cursors.Arrow
            End If
            ' The extent is split into Nbmaille steps on each axis and the two step sizes are
            ' averaged, so cells are square and the count along each axis only approximates
            ' Nbmaille. Example: an extent of 1000 by 500 with 20 cells gives steps of 50 and 25
            ' and a side of 37.5.
            Dim pasx As Double = longx / Nbmaille
            Dim pasy As Double = longy / Nbmaille
            pasmaille = Math.Round((pasx + pasy) / 2, 4)
        End If
        Me.Cursor = Cursors.WaitCursor

        ' The quotient plus 0.5 is converted to Long by rounding to nearest. In the example,
        ' 1000/37.5 + 0.5 = 27.17 gives 27 columns and 500/37.5 + 0.5 = 13.83 gives 14 rows, so
        ' the grid spans 1012.5 by 525 and can reach past cmaxx and cmaxy.
        Dim nbcolonc As Long = Math.Abs(cmaxx - cminx) / pasmaille + 0.5
        Dim nbligtrc As Long = Math.Abs(cmaxy - cminy) / pasmaille + 0.5
        Dim k As Long = 0
        ' One row per cell: column 0 holds the cell number and columns 5 to 14 hold the x,y pairs
        ' of its closed outline; the other columns are not filled here.
        Dim grille(nbcolonc * nbligtrc, 15) As String
        Dim XINI As Double = cminx
        Dim YINI As Double = cminy

        ' Cells are generated row by row from the bottom-left corner, left to right, so cell k
        ' sits in row k \ nbcolonc and column k Mod nbcolonc. Each outline runs lower-left,
        ' lower-right, upper-right, upper-left and back to lower-left.
        For a As Long = 0 To nbligtrc - 1
            For i As Long = 0 To nbcolonc - 1
                Dim nextpointx1 As Double = XINI + pasmaille
                Dim nextpointy1 As Double = YINI
                Dim nextpointx2 As Double = XINI + pasmaille
                Dim nextpointy2 As Double = YINI + pasmaille
                Dim nextpointx3 As Double = XINI
                Dim nextpointy3 As Double = YINI + pasmaille
                grille(k, 0) = k.ToString
                grille(k, 5) = XINI.ToString
                grille(k, 6) = YINI.ToString
                grille(k, 7) = nextpointx1.ToString
                grille(k, 8) = nextpointy1.ToString
                grille(k, 9) = nextpointx2.ToString
                grille(k, 10) = nextpointy2.ToString
                grille(k, 11) = nextpointx3.ToString
                grille(k, 12) = nextpointy3.ToString
                grille(k, 13) = XINI.ToString
                grille(k, 14) = YINI.ToString
                XINI += pasmaille
                k += 1
            Next i
            ' At the end of each row x returns to the left edge and y moves up one cell.
            XINI = cminx
            YINI += pasmaille
        Next a

        Dim aa As Long = 0
        Dim listegril(k) As String
        Dim listegril2(k) As String
        Dim nbchamp As Integer = 5
        ' Builds the text form of each cell polygon for Shape.CreateFromString. It is the prefix
        ' "5;0;" followed by the values in columns 5 to 14, each ended by "|", which is why the
        ' inner loop covers nbchamp * 2 = 10 columns.
        For aa = 0 To k - 1
            listegril(aa) = "5" + ";" + "0" + ";"
            For i As Integer = 5 To (5 + (nbchamp * 2) - 1)
                listegril(aa) += grille(aa, i).ToString + "|"
            Next
        Next

        Me.Cursor = Cursors.WaitCursor
        ' The folder depends on LN: Grilles for "FR", Grids otherwise; the "_G" suffix and the
        ' extensions are appended below.
        outputpath = PathPROJET + "\" + If(LN = "FR", "Grilles", "Grids") + "\" + "Grillegeo"

        Dim outputMessage As String = outputpath
        Dim outputNameSHP As String
        Dim outputNameDBF As String
        Dim outputNameSHX As String
        Dim outputNameMWD As String
        Dim outputNameMWX As String
        Dim outputNamePROJ As String

        outputNameSHP = outputpath + "_G" + ".shp"
        outputNameDBF = outputpath + "_G" + ".dbf"
        outputNameSHX = outputpath + "_G" + ".shx"
        outputNameMWD = outputpath + "_G" + ".mwd"
        outputNameMWX = outputpath + "_G" + ".mwx"
        outputNamePROJ = outputpath + "_G" + ".prj"

        'Supression de la "Couche" du projet sans supprimer ses fichiers .SHP et .DBF associés !!!

        For i As Integer = Contrôle.Legend3.Layers.Count - 1 To 0 Step -1
            ' Positions are scanned from the last one down, so removing a layer does not shift the
            ' positions still to be visited; any layer showing Grillegeo_G.shp is dropped before
            ' its files are deleted.
            Dim numLayerH As Integer = Principal.AxMap3.LayerHandle(i)
            If Principal.AxMap3.LayerFilename(numLayerH) = PathPROJET + "\" + If(LN = "FR", "Grilles", "Grids") + "\" + "Grillegeo_G.shp" Then
                Contrôle.Legend3.Layers.Remove(numLayerH)
            End If
        Next

        Principal.AxMap3.Refresh()
        Principal.AxMap3.Update()
        Contrôle.Legend3.Refresh()
        Contrôle.Legend3.Update()
        ' shpgrillegeo is closed before its files are deleted, so the deletes and CreateNew can
        ' reuse the same path.
        shpgrillegeo.Close()

        If File.Exists(outputNameSHP) = True Then
            File.Delete(outputNameSHP)
        End If

        If File.Exists(outputNameDBF) = True Then
            File.Delete(outputNameDBF)
        End If

        If File.Exists(outputNameSHX) = True Then
            File.Delete(outputNameSHX)
        End If

        If File.Exists(outputNameMWD) = True Then
            File.Delete(outputNameMWD)
        End If

        If File.Exists(outputNameMWX) = True Then
            File.Delete(outputNameMWX)
        End If

        If File.Exists(outputNamePROJ) = True Then
            File.Delete(outputNamePROJ)
        End If


        ' The new polygon shapefile is put into shape and table editing before fields and cells
        ' are added.
        shpgrillegeo.CreateNew(outputNameSHP, ShpfileType.SHP_POLYGON)
        shpgrillegeo.StartEditingShapes(True)
        shpgrillegeo.StartEditingTable()

        FF6.Type = FieldType.DOUBLE_FIELD
        FF6.Name = "Fact6"

        FF5.Type = FieldType.DOUBLE_FIELD
        FF5.Name = "Fact5"

        FF4.Type = FieldType.DOUBLE_FIELD
        FF4.Name = "Fact4"

        FF3.Type = FieldType.DOUBLE_FIELD
        FF3.Name = "Fact3"

        FF2.Type = FieldType.DOUBLE_FIELD
        FF2.Name = "Fact2"

        FF1.Type = FieldType.DOUBLE_FIELD
        FF1.Name = "Fact1"

        fID.Type = FieldType.DOUBLE_FIELD
        fID.Name = "ID"

        ' resultat is never assigned before these calls, so each field is requested at index 0,
        ' and they go in from Fact6 down to ID. The writes below put cell numbers in field 0 and
        ' averages in fields 1 to 6, so the fields must end in the order ID, Fact1 to Fact6.
        shpgrillegeo.EditInsertField(FF6, resultat)
        shpgrillegeo.EditInsertField(FF5, resultat)
        shpgrillegeo.EditInsertField(FF4, resultat)
        shpgrillegeo.EditInsertField(FF3, resultat)
        shpgrillegeo.EditInsertField(FF2, resultat)
        shpgrillegeo.EditInsertField(FF1, resultat)
        shpgrillegeo.EditInsertField(fID, resultat)

        id = 0
        ' Shape indices follow the grille rows, so shape a is cell a and its ID field holds a.
        For a As Long = 0 To k - 1

            shape = New MapWinGIS.Shape
            Dim shape2 As New MapWinGIS.Shape
            shape.ShapeType = ShpfileType.SHP_POLYGON
            shape.CreateFromString(listegril(a))
            shpgrillegeo.EditInsertShape(shape, id)
            shpgrillegeo.EditCellValue(0, id, grille(a, 0))
            id += 1
        Next

        ' All cells are squares of the same side, so the area of the first is stored in
        ' surfmaille1 as the cell area, 1406.25 with the 37.5 side of the example.
        surfmaille1 = shpgrillegeo.Shape(0).Area
        Me.Cursor = Cursors.WaitCursor
        shpgrillegeo.StopEditingTable()
        ' Saving here lets the layer be added to the legend with its final shapes; editing is
        ' reopened below for the averages.
        shpgrillegeo.StopEditingShapes(True, True)
        Dim numlayer As Integer
        Contrôle.Legend3.Map = Principal.AxMap3.GetOcx

        Contrôle.TabControl1.SelectedIndex = 2

        numlayer = Contrôle.Legend3.Layers.Add(shpgrillegeo, True, m_GroupHandle)
        Contrôle.Legend3.Map.LayerName(numlayer) = IO.Path.GetFileNameWithoutExtension(shpgrillegeo.Filename)

        Me.Cursor = Cursors.WaitCursor
        Dim NocoucheH As String = Contrôle.Legend3.Map.LayerName(numlayer)
        Dim maxnocouche As String = " (0/"
        Dim maxcouche As Integer = shpgrillegeo.NumShapes
        ' The layer name gets a " (0/N)" suffix, N being the number of cells, for example
        ' "Grillegeo_G (0/378)" for the 27 by 14 grid.
        Dim finnoH As String = NocoucheH + maxnocouche + maxcouche.ToString + ")"
        Contrôle.Legend3.Map.LayerName(numlayer) = finnoH
        Contrôle.Legend3.Refresh()
        Contrôle.Legend3.Update()
        Me.Cursor = Cursors.WaitCursor


        Me.Cursor = Cursors.Arrow

        shpgrillegeo.StartEditingTable()
        shpgrillegeo.StartEditingShapes(True)
        Dim numshpgr As Long = sfploc2.NumShapes
        Dim numshpselect As Long = selshapefile2.NumShapes

        Dim j As Array = Nothing

        ' j receives the indices of grid cells that intersect selshapefile2. When it is left as
        ' Nothing it becomes an empty array, and the averaging loop is skipped.
        shpgrillegeo.SelectByShapefile(selshapefile2, tkSpatialRelation.srIntersects, False, j)
        If j Is Nothing Then j = New Integer() {}
        Dim Fact1 As Double = 0
        Dim Fact2 As Double = 0
        Dim Fact3 As Double = 0
        Dim Fact4 As Double = 0
        Dim Fact5 As Double = 0
        Dim Fact6 As Double = 0

        Dim AVFact1 As Double = 0
        Dim AVFact2 As Double = 0
        Dim AVFact3 As Double = 0
        Dim AVFact4 As Double = 0
        Dim AVFact5 As Double = 0
        Dim AVFact6 As Double = 0

        Dim numshape As Integer
        Dim iF1 As Integer
        Dim iF2 As Integer
        Dim iF3 As Integer
        Dim iF4 As Integer
        Dim iF5 As Integer
        Dim iF6 As Integer

        Dim compt As Long = 0

        ' Finds the columns F1 to F6 of sfploc2 by name; an index whose name is not found keeps
        ' its default of 0.
        For i As Integer = 0 To sfploc2.NumFields - 1
            If sfploc2.Field(i).Name = "F1" Then
                iF1 = i
            End If
            If sfploc2.Field(i).Name = "F2" Then
                iF2 = i
            End If
            If sfploc2.Field(i).Name = "F3" Then
                iF3 = i
            End If
            If sfploc2.Field(i).Name = "F4" Then
                iF4 = i
            End If
            If sfploc2.Field(i).Name = "F5" Then
                iF5 = i
            End If
            If sfploc2.Field(i).Name = "F6" Then
                iF6 = i
            End If
        Next

        ' Each selected cell is tested against every shape of sfploc2, so the work grows with
        ' cells times points, and values of the points inside are summed and counted. Cells not in
        ' j get no averages written here.
        For a As Integer = 0 To j.Length - 1
            compt = 0
            Fact1 = 0
            Fact2 = 0
            Fact3 = 0
            Fact4 = 0
            Fact5 = 0
            Fact6 = 0

            For i As Integer = 0 To sfploc2.NumShapes - 1

                ' Only the first vertex of each shape is used as its location.
                Dim pointxcentre As Double = sfploc2.Shape(i).Point(0).x
                Dim pointycentre As Double = sfploc2.Shape(i).Point(0).y

                numshape = j(a)

                If shpgrillegeo.PointInShape(numshape, pointxcentre, pointycentre) = True Then
                    Fact1 += sfploc2.CellValue(iF1, i)
                    Fact2 += sfploc2.CellValue(iF2, i)
                    Fact3 += sfploc2.CellValue(iF3, i)
                    Fact4 += sfploc2.CellValue(iF4, i)
                    Fact5 += sfploc2.CellValue(iF5, i)
                    Fact6 += sfploc2.CellValue(iF6, i)
                    compt += 1
                End If
            Next
            ' For a cell that intersects selshapefile2 but contains no point, compt is 0 and each
            ' average is set to 0.
            AVFact1 = If(compt > 0, Fact1 / compt, 0)
            AVFact2 = If(compt > 0, Fact2 / compt, 0)
            AVFact3 = If(compt > 0, Fact3 / compt, 0)
            AVFact4 = If(compt > 0, Fact4 / compt, 0)
            AVFact5 = If(compt > 0, Fact5 / compt, 0)
            AVFact6 = If(compt > 0, Fact6 / compt, 0)
            ' Averages go to fields 1 to 6, matching the field order set above. Example: two
            ' points in a cell with F1 values of 4 and 6 give Fact1 = 5.
            shpgrillegeo.EditCellValue(1, numshape, AVFact1)
            shpgrillegeo.EditCellValue(2, numshape, AVFact2)
            shpgrillegeo.EditCellValue(3, numshape, AVFact3)
            shpgrillegeo.EditCellValue(4, numshape, AVFact4)
            shpgrillegeo.EditCellValue(5, numshape, AVFact5)
            shpgrillegeo.EditCellValue(6, numshape, AVFact6)
        Next


        ' Makes the new Grillegeo_G layer visible, matching layers by file path as the removal
        ' loop does.
        For i As Integer = 0 To Contrôle.Legend3.Layers.Count - 1
            Dim numLayerH As Integer = Principal.AxMap3.LayerHandle(i)
            If Principal.AxMap3.LayerFilename(numLayerH) = PathPROJET + "\" + If(LN = "FR", "Grilles", "Grids") + "\" + "Grillegeo_G.shp" Then
                Contrôle.Legend3.Layers(numLayerH).Visible = True
            End If
        Next

        Principal.AxMap3.Redraw()
        Contrôle.Legend3.Refresh()

        Me.Cursor = Cursors.WaitCursor


        ' The second output, Grillegeo2_G, is cleared from the legend and from disk like the first
        ' before it is rebuilt.
        outputpath = PathPROJET + "\" + If(LN = "FR", "Grilles", "Grids") + "\" + "Grillegeo2"

        outputMessage = outputpath

        outputNameSHP = outputpath + "_G" + ".shp"
        outputNameDBF = outputpath + "_G" + ".dbf"
        outputNameSHX = outputpath + "_G" + ".shx"
        outputNameMWD = outputpath + "_G" + ".mwd"
        outputNameMWX = outputpath + "_G" + ".mwx"
        outputNamePROJ = outputpath + "_G" + ".prj"

        'Supression de la "Couche" du projet sans supprimer ses fichiers .SHP et .DBF associés !!!

        For i As Integer = Contrôle.Legend3.Layers.Count - 1 To 0 Step -1
            Dim numLayerH As Integer = Principal.AxMap3.LayerHandle(i)
            If Principal.AxMap3.LayerFilename(numLayerH) = PathPROJET + "\" + If(LN = "FR", "Grilles", "Grids") + "\" + "Grillegeo2_G.shp" Then
                Contrôle.Legend3.Layers.Remove(numLayerH)
            End If
        Next

        Principal.AxMap3.Refresh()
        Principal.AxMap3.Update()
        Contrôle.Legend3.Refresh()
        Contrôle.Legend3.Update()
        shpgrillegeo2.Close()

        If File.Exists(outputNameSHP) = True Then
            File.Delete(outputNameSHP)
        End If

        If File.Exists(outputNameDBF) = True Then
            File.Delete(outputNameDBF)
        End If

        If File.Exists(outputNameSHX) = True Then
            File.Delete(outputNameSHX)
        End If

        If File.Exists(outputNameMWD) = True Then
            File.Delete(outputNameMWD)
        End If

        If File.Exists(outputNameMWX) = True Then
            File.Delete(outputNameMWX)
        End If

        If File.Exists(outputNamePROJ) = True Then
            File.Delete(outputNamePROJ)
        End If


        ' Holds only the cells where Fact1, Fact2 or Fact3 is non-zero; Fact4 to Fact6 are not
        ' tested.
        shpgrillegeo2.CreateNew(outputNameSHP, ShpfileType.SHP_POLYGON)

        Dim incre As Long = 0

        For i As Integer = 0 To shpgrillegeo.NumShapes - 1
            Dim shp As MapWinGIS.Shape = shpgrillegeo.Shape(i)
            If shpgrillegeo.CellValue(1, i) <> 0 Or shpgrillegeo.CellValue(2, i) <> 0 Or shpgrillegeo.CellValue(3, i) <> 0 Then
                ' Field definitions are copied only for the first kept cell, before shape editing
                ' starts, each at its own index so that the order ID, Fact1 to Fact6 is kept. If
                ' no cell qualifies, shpgrillegeo2 ends with no fields and no shapes.
                If incre = 0 Then
                    For a As Integer = 0 To shpgrillegeo.NumFields - 1
                        shpgrillegeo2.EditInsertField(shpgrillegeo.Field(a), a)
                    Next

                    shpgrillegeo2.StartEditingShapes(True)
                    shpgrillegeo2.EditInsertShape(shp, 0)

                    For a As Integer = 0 To shpgrillegeo.NumFields - 1
                        shpgrillegeo2.EditCellValue(a, 0, shpgrillegeo.CellValue(a, i))
                    Next

                    incre += 1
                Else
                    ' incre is both the count of kept cells and the index of the next shape, so
                    ' kept cells are packed from 0 without gaps.
                    shpgrillegeo2.EditInsertShape(shp, incre)
                    For a As Integer = 0 To shpgrillegeo.NumFields - 1
                        shpgrillegeo2.EditCellValue(a, incre, shpgrillegeo.CellValue(a, i))
                    Next
                    incre += 1
                End If
            End If
        Next

        ' The copied ID values are the old grid numbers; they are replaced by 0 to incre - 1 so
        ' that each ID matches its position in the new file.
        For i As Long = 0 To incre - 1
            shpgrillegeo2.EditCellValue(0, i, i)
        Next


        ' Both files are saved here: the first with its averages, the second with the kept cells.
        shpgrillegeo.StopEditingTable()
        shpgrillegeo.StopEditingShapes(True, True)
        shpgrillegeo2.StopEditingShapes(True, True)
        shpgrillegeo2.StopEditingTable()
        Dim resultat2 As Integer
        Contrôle.Legend3.Map = Principal.AxMap3.GetOcx

        Contrôle.TabControl1.SelectedIndex = 2

        ' Added to the same legend group and renamed with the " (0/N)" suffix, N being the number
        ' of kept cells.
        resultat2 = Contrôle.Legend3.Layers.Add(shpgrillegeo2, True, m_GroupHandle)
        Contrôle.Legend3.Map.LayerName(resultat2) = IO.Path.GetFileNameWithoutExtension(shpgrillegeo2.Filename)


        Me.Cursor = Cursors.WaitCursor
        Dim NocoucheH2 As String = Contrôle.Legend3.Map.LayerName(resultat2)
        Dim maxnocouche2 As String = " (0/"
        Dim maxcouche2 As Integer = shpgrillegeo2.NumShapes
        Dim finnoH2 As String = NocoucheH2 + maxnocouche2 + maxcouche2.ToString + ")"
        Contrôle.Legend3.Map.LayerName(resultat2) = finnoH2
        Contrôle.Legend3.Refresh()
        Contrôle.Legend3.Update()
        Me.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.Arrow
        GroupBox2.Enabled = True
        '--- Chargement des combos
        ComboBox2.Items.Clear()
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()

        Dim c As Integer = 0
        Dim ic As Integer = 0
        Dim f11 As New Field
        ' ComboBox2 lists only the numeric fields of shpgrillegeo2 (types 1 and 2, integer and
        ' double in FieldType), and ic tracks where Fact1 falls among them so it is preselected.
        ' When the file has no fields the combo stays empty, hence the Count check.
        For fi As Integer = 0 To shpgrillegeo2.NumFields - 1
            f11 = shpgrillegeo2.Field(fi)
            If f11.Type = 2 Or f11.Type = 1 Then
                Dim Entete As String = f11.Name
                ComboBox2.Items.Add(CStr(Entete))
                If Entete = "Fact1" Then
                    ic = c
                End If
                c += 1
            End If
        Next
        If ComboBox2.Items.Count > 0 Then ComboBox2.SelectedIndex = ic

        ' Classification methods; index 6, "Seuils naturels-Jenks", is selected by default below.
        ComboBox3.Items.Add("Quantiles")
        ComboBox3.Items.Add("Egale amplitude")
        ComboBox3.Items.Add("Moyenne- 1 Ecart type")
        ComboBox3.Items.Add("Moyenne - 1/2 Ecart type")
        ComboBox3.Items.Add("0 - 1 Ecart type")
        ComboBox3.Items.Add("0 - 1/2 Ecart type")
        ComboBox3.Items.Add("Seuils naturels-Jenks")
        ComboBox3.Items.Add("Progression arithmétique")
        ComboBox3.Items.Add("Manuelle")

        ' Class counts run from 2 to 12, so SelectedIndex 3 below selects 5.
        For i As Integer = 2 To 12
            ComboBox4.Items.Add(i.ToString)
        Next
        ComboBox3.SelectedIndex = 6
        ComboBox4.SelectedIndex = 3

        ' On a repeat click the four columns already exist, so they are removed by name before
        ' being added again; without this they would appear twice.
        If DataGridView2.Columns.Count > 0 Then
            DataGridView2.Columns.Remove("Coul.")
            DataGridView2.Columns.Remove("Libellé")
            DataGridView2.Columns.Remove("Expression")
            DataGridView2.Columns.Remove("Total")
        End If

        DataGridView2.Columns.Add("Coul.", "Coul.")
        DataGridView2.Columns(0).Resizable = DataGridViewTriState.False
        DataGridView2.Columns(0).Width = 40
        DataGridView2.Columns(0).ReadOnly = True

        DataGridView2.Columns.Add("Libellé", "Libellé")
        DataGridView2.Columns(1).Width = 100

        DataGridView2.Columns.Add("Expression", "Expression")
        DataGridView2.Columns(2).Width = 240
        DataGridView2.Columns(2).ReadOnly = True

        DataGridView2.Columns.Add("Total", "Total")
        DataGridView2.Columns(3).Width = 60
        DataGridView2.Columns(3).ReadOnly = True
        DataGridView2.Columns(3).Resizable = DataGridViewTriState.False

        ' SelectAll followed by ClearSelection leaves no row or cell selected.
        DataGridView2.RowTemplate.Height = 30
        DataGridView2.SelectAll()
        DataGridView2.ClearSelection()
        DataGridView2.Refresh()


        Principal.AxMap3.Redraw()
        Contrôle.Legend3.Refresh()
    End Sub



End Class
