' Sets up the modeling window when it loads. It localizes the texts and decides which toolbar and
' export controls are usable from the choices on the loading form. When the fitting form's
' CheckBox2 is ticked, it compares pairwise distances between blocks of tab10_acp and
' tab10_acp_ET0, writes them as point, axis and line shapefiles, and plots them with their
' correlation and through-origin slope. It then reads the first link file into modelb and illustr,
' moves each base landmark of tab1b_acp by the scores times vecto, and solves a system on the
' landmarks' distance matrix for the weights X_back and Y_back. Those weights go to interpol with
' the sfscg shapes and, when illustrations are on, the sfsc shapes, and the results are drawn in
' AxMap2. Almost all data is shared with other forms and module fields, so those must be filled
' before this form is shown.
Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in a fixed order: control states, then the optional distance test, then link file
    ''' parsing, and only when shapes2 is set, the landmark computation, the weight solve and the
    ''' map layers. Later stages read what earlier ones leave in shared fields such as acpliaisbol,
    ''' acpillbol, modelb, illustr and nblignetot. Moving a block above the block that fills its
    ''' inputs therefore breaks it.
    ''' </summary>
    Private Sub TestEspaceTangent2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Making Principal the owner keeps this window above it and closes it together with
        ' Principal.
        Me.Owner = Principal

        ' Menu, button and tab captions are chosen from LN. Any value other than "FR" gives the
        ' English texts.
        If LN = "FR" Then
            Me.Text = "Modélisation"
            FichierToolStripMenuItem.Text = "Exporter"
            ExporterLaGrilleToolStripMenuItem.Text = "Exporter la grille"
            ExporterLesLiaisonsToolStripMenuItem.Text = "Exporter les liaisons"
            ExporterLesIllustrationsToolStripMenuItem.Text = "Exporter les illustrations"
            ExporterUneHardCopyToolStripMenuItem.Text = "Exporter en format d'image matricielle"
            ToolStripButton7.ToolTipText = "Exporter en format d'image matricielle"
            ToolStripButton6.Text = "Illustrations"
            ToolStripButton5.Text = "Liaisons"
            TabPage1.Text = "Modèle"
            TabPage2.Text = "Test de régression linéaire"

        Else
            Me.Text = "Modeling"
            FichierToolStripMenuItem.Text = "Export"
            ExporterLaGrilleToolStripMenuItem.Text = "Export the grid"
            ExporterLesLiaisonsToolStripMenuItem.Text = "Export Links"
            ExporterLesIllustrationsToolStripMenuItem.Text = "Export illustrations"
            ExporterUneHardCopyToolStripMenuItem.Text = "Export to raster image format"
            ToolStripButton7.ToolTipText = "Export to raster image format"
            ToolStripButton6.Text = "Background"
            ToolStripButton5.Text = "Links"
            TabPage1.Text = "Model"
            TabPage2.Text = "Linear regression test"

        End If

        ' Replaces the title just set above. When shapes2 is set, the title is set once more near
        ' the end and then carries either the image code or the two scores.
        If LN = "FR" Then
            Me.Text = "Approximation par le modèle de l'ACP"
        Else
            Me.Text = "Approximation by the PCA model"
        End If

        ' The wait cursor is put on Principal, not on this form, and the end of this handler
        ' resets it there.
        Principal.Cursor = Cursors.WaitCursor


        ' VB names are case-insensitive, so interpol1cs is the same array as the Interpol1cs
        ' filled later. Clearing it here drops a grid result left over from an earlier run.
        model = True

        sfexplo.Close()
        interpol1cs = Nothing

        ' Without Ajustement.CheckBox2, the regression tab is disposed, which removes it from its
        ' tab control. The distance test further down runs under the same condition, so the chart
        ' is only built when the tab is kept.
        If LN = "FR" Then
            If Ajustement.CheckBox2.Checked = False Then
                TabPage1.Text = "Modèle"
                TabPage2.Dispose()
            Else
                TabPage1.Text = "Modèle"
            End If
        Else
            If Ajustement.CheckBox2.Checked = False Then
                TabPage1.Text = "Model"
                TabPage2.Dispose()
            Else
                TabPage1.Text = "Model"
            End If
        End If

        ' AxMap2 is emptied so layers from a previous showing of the form do not stay under the
        ' new ones.
        AxMap2.RemoveAllLayers()
        AxMap2.Refresh()


        model2 = True


        ' The first four toolbar buttons are enabled here unconditionally. Buttons 5 and 6 and
        ' their combo boxes depend on the loading form's mode below.
        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True
        ToolStripButton3.Enabled = True
        ToolStripButton4.Enabled = True


        ' In link mode (RadioButton3), the link button and ComboBox1 are enabled only when
        ' ListBox3 lists at least one file. The illustration controls are turned off in this mode.
        If Chargement.RadioButton3.Checked = True Then
            If Chargement.ListBox3.Items.Count > 0 Then
                ToolStripButton5.Enabled = True
                ToolStripComboBox1.Enabled = True
                ToolStripButton6.Enabled = False
                ToolStripComboBox2.Enabled = False
            Else
                ToolStripButton5.Enabled = False
                ToolStripComboBox1.Enabled = False
                ToolStripButton6.Enabled = False
                ToolStripComboBox2.Enabled = False
            End If

        End If


        ' Illustration mode (RadioButton1) is the mirror case: ToolStripButton6 and ComboBox2
        ' become usable when ListBox1 has files, and the link controls are off. If neither radio
        ' button is checked, the designer states remain.
        If Chargement.RadioButton1.Checked = True Then

            If Chargement.ListBox1.Items.Count > 0 Then
                ToolStripButton5.Enabled = False
                ToolStripComboBox1.Enabled = False
                ToolStripButton6.Enabled = True
                ToolStripComboBox2.Enabled = True
            Else
                ToolStripButton5.Enabled = False
                ToolStripComboBox1.Enabled = False
                ToolStripButton6.Enabled = False
                ToolStripComboBox2.Enabled = False
            End If

        End If


        ' The export menu follows the same rule. Only the item for the active mode's data is
        ' enabled, and both items are off when that mode's list is empty.
        If Chargement.RadioButton1.Checked = True Then

            If Chargement.ListBox1.Items.Count > 0 Then

                ExporterLesLiaisonsToolStripMenuItem.Enabled = False
                ExporterLesIllustrationsToolStripMenuItem.Enabled = True

            Else

                ExporterLesLiaisonsToolStripMenuItem.Enabled = False
                ExporterLesIllustrationsToolStripMenuItem.Enabled = False
            End If


        End If


        If Chargement.RadioButton3.Checked = True Then

            If Chargement.ListBox3.Items.Count > 0 Then

                ExporterLesLiaisonsToolStripMenuItem.Enabled = True
                ExporterLesIllustrationsToolStripMenuItem.Enabled = False

            Else

                ExporterLesLiaisonsToolStripMenuItem.Enabled = False
                ExporterLesIllustrationsToolStripMenuItem.Enabled = False



            End If


        End If


        ' sfag_P is treated as blocks of sfpb.NumShapes consecutive entries. With 60 shapes in
        ' sfag_P and 12 in sfpb there are 5 blocks, so nombre_model is 25 and tab_model has room
        ' for every ordered pair. The division is floating point, so sfpb must hold at least one
        ' shape for the sizes to be finite.
        Dim Nbre_lignes As Long = sfpb.NumShapes
        Dim Nbre_colonnes As Double = sfag_P.NumShapes / Nbre_lignes
        Dim nombre_model As Double
        nombre_model = Nbre_colonnes * Nbre_colonnes


        ' Each tab_model row holds one pair. Column 0 has the two labels joined by "<->", column 1
        ' the converted tab10_acp_ET0 distance, and column 2 the tab10_acp distance. The values
        ' are stored as strings and converted back wherever they are compared, summed or plotted.
        Dim tab_model(nombre_model, 2) As String
        Dim Id As Long = 0
        Dim modnumId As Long = 0
        Dim numi As Long
        Dim numj As Long
        Dim Ypj As Double
        Dim Yeij As Double
        Dim lignecompt As Long = 0
        Dim colonnecompt As Long = 0
        ' Nbre_cellules counts the blocks still to be paired with the current block. It drops by
        ' one per outer pass, so each block is compared only with itself and the blocks after it.
        Dim Nbre_cellules As Integer = Nbre_colonnes


        Dim j As Double
        Dim n, nn As Long
        Dim yej As Double
        Dim ypi As Double
        If Ajustement.CheckBox2.Checked = True Then
            ' At the start of pass j, lignecompt and colonnecompt both point at the first entry of
            ' block j, and Id steps over whole blocks. With 5 blocks, the passes compare block 0
            ' with blocks 0 to 4, block 1 with blocks 1 to 4, and so on, down to block 4 with
            ' itself alone.
            For j = 0 To Nbre_colonnes - 1


                Id = 0
                For icell As Integer = 0 To Nbre_cellules - 1

                    ' Row 0 at a block's first entry is its label. A pair is skipped when both
                    ' labels match, which drops every block paired with itself and any two blocks
                    ' sharing a label. With 5 distinct labels, modnumId therefore ends at 10.
                    If tab10_acp(0, lignecompt).ToString <> tab10_acp(0, colonnecompt + Id).ToString Then
                        tab_model(modnumId, 0) = tab10_acp(0, lignecompt).ToString + "<->" + tab10_acp(0, colonnecompt + Id).ToString
                        numi = lignecompt
                        numj = colonnecompt + Id
                        Ypj = 0

                        Yeij = 0
                        ' Both distances are Euclidean over every point of the block. The squared
                        ' x and y differences (rows 2 and 3) of corresponding points are summed
                        ' while numi and numj advance together, and the square root is taken after
                        ' the loop. Ypj accumulates from tab10_acp and Yeij from tab10_acp_ET0.
                        For n = 0 To Nbre_lignes - 1

                            yej = (((tab10_acp(2, numi) - (tab10_acp(2, numj))) ^ 2 + ((tab10_acp(3, numi) - (tab10_acp(3, numj))) ^ 2)))
                            ypi = (((tab10_acp_ET0(2, numi) - (tab10_acp_ET0(2, numj))) ^ 2 + ((tab10_acp_ET0(3, numi) - (tab10_acp_ET0(3, numj))) ^ 2)))
                            numi += 1
                            numj += 1
                            Ypj += yej
                            Yeij += ypi
                        Next
                        Ypj = Math.Sqrt(Ypj)
                        Yeij = Math.Sqrt(Yeij)
                        ' Treats the tab10_acp_ET0 distance as a chord of a unit sphere and turns
                        ' it into the angle between the two ends. For example, a chord of 1 gives
                        ' 2·Asin(0.5) ≈ 1.0472. Math.Asin returns NaN above 1, so the chord must
                        ' be at most 2.
                        Yeij = 2 * Math.Asin(Yeij / 2)

                        ' Column 1 gets the angle and becomes the chart's X value (curved space).
                        ' Column 2 gets the tab10_acp distance and becomes its Y value (tangent
                        ' space).
                        tab_model(modnumId, 2) = CStr(Ypj)
                        tab_model(modnumId, 1) = CStr(Yeij)
                        modnumId += 1

                    End If

                    Id += Nbre_lignes
                Next
                lignecompt += Nbre_lignes
                colonnecompt += Nbre_lignes
                Nbre_cellules -= 1
            Next
            ' From here on, only the modnumId pairs actually written are used, so nombre_model is
            ' reset to that count.
            nombre_model = modnumId
            Dim tabpentes(nombre_model) As String
            For nn = 0 To nombre_model - 1

                ' Each pair becomes a point in MapWinGIS serialized form: type 1, then x and y
                ' each followed by "|". A pair with values 1.05 and 0.98 gives "1;1.05|0.98|". The
                ' numbers come from CStr and so use the current culture's decimal separator.
                tabpentes(nn) = "1" + ";" + tab_model(nn, 1) + "|" + tab_model(nn, 2) + "|"

            Next

            ' The output base name depends on LN. The same data goes under a French or an English
            ' subfolder of PathPROJET, so each language writes its own set of files.
            If LN = "FR" Then
                outputpath = PathPROJET + "\Test ACP\test"
            Else
                outputpath = PathPROJET + "\PCA test\test"
            End If
            Dim outputpathpt As String = outputpath + "_pt"
            Dim outputpathpt2 As String = outputpath + "_pt.shp"
            Dim outputpathpt3 As String = outputpath + "_pt.dbf"
            Dim outputpathpt4 As String = outputpath + "_pt.shx"
            Dim outputpathpt5 As String = outputpath + "_pt.mwd"
            Dim outputpathpt6 As String = outputpath + "_pt.mwx"
            Dim outputpathpt7 As String = outputpath + "_pt.prj"

            ' TestACP_P is closed first so it no longer refers to the files that are deleted and
            ' recreated below.
            TestACP_P.Close()

            ' Every companion file of the point layer (.shp, .dbf, .shx, .mwd, .mwx, .prj) is
            ' removed. This makes CreateNew start from nothing, so no old table or projection is
            ' read back with the new geometry.
            If IO.File.Exists(outputpathpt2) Then
                IO.File.Delete(outputpathpt2)
            End If
            If IO.File.Exists(outputpathpt3) Then
                IO.File.Delete(outputpathpt3)
            End If
            If IO.File.Exists(outputpathpt4) Then
                IO.File.Delete(outputpathpt4)
            End If
            If IO.File.Exists(outputpathpt5) Then
                IO.File.Delete(outputpathpt5)
            End If
            If IO.File.Exists(outputpathpt6) Then
                IO.File.Delete(outputpathpt6)
            End If
            If IO.File.Exists(outputpathpt7) Then
                IO.File.Delete(outputpathpt7)
            End If

            ' Geometry editing and table editing must both be started before fields and shapes are
            ' inserted, and both stopped before SaveAs writes the files.
            TestACP_P.CreateNew(outputpathpt2, MapWinGIS.ShpfileType.SHP_POINT)
            TestACP_P.StartEditingShapes(True)

            TestACP_P.StartEditingTable()

            Dim fldIdx As Integer
            Dim fld As New MapWinGIS.Field
            Dim fldValue As New MapWinGIS.Field
            fld.Name = "ID_images"
            fld.Type = MapWinGIS.FieldType.STRING_FIELD

            ' ID_images is the only field, so field index 0 in EditCellValue below refers to it.
            TestACP_P.EditInsertField(fld, fldIdx)


            ' Each point is inserted at its pair's index and gets the pair label in ID_images.
            ' This keeps shape order the same as tab_model row order.
            For idx As Double = 0 To nombre_model - 1
                Dim shp As MapWinGIS.Shape
                shp = New MapWinGIS.Shape()
                shp.ShapeType = MapWinGIS.ShpfileType.SHP_POINT
                shp.CreateFromString(tabpentes(idx))
                Dim res As Boolean = TestACP_P.EditInsertShape(shp, idx)
                TestACP_P.EditCellValue(0, idx, tab_model(idx, 0))


            Next

            TestACP_P.StopEditingTable()
            TestACP_P.StopEditingShapes()
            TestACP_P.SaveAs(outputpathpt2)


            ' The maxima of columns 1 and 2 size the axis lines, the two drawn lines and the chart
            ' ranges. Each string cell is converted to Decimal for the comparison. The large
            ' negative start value lies below any distance, since distances are square roots and
            ' never negative.
            Dim max_pc As Decimal = -99999999999999999
            Dim max_pec As Decimal = -99999999999999999
            For idv As Double = 0 To nombre_model - 1

                If tab_model(idv, 1) > max_pc Then

                    max_pc = tab_model(idv, 1)

                End If

                If tab_model(idv, 2) > max_pec Then

                    max_pec = tab_model(idv, 2)

                End If
            Next

            Dim min_pc As Decimal = 99999999999999999
            For idv As Double = 0 To nombre_model - 1

                If tab_model(idv, 1) < min_pc Then

                    min_pc = tab_model(idv, 1)

                End If

            Next


            ' Writes a polyline layer holding two shapes, from (0,0) to (max_pc,0) and from (0,0)
            ' to (0,max_pec). Its files are replaced the same way as those of the point layer.
            Dim axeC1 As New MapWinGIS.Shape
            Dim axeC2 As New MapWinGIS.Shape
            If LN = "FR" Then
                outputpath = PathPROJET + "\Test ACP\test"
            Else
                outputpath = PathPROJET + "\PCA test\test"
            End If

            Dim outputpathaxes As String = outputpath

            outputpathpt2 = outputpath + "_Axes.shp"
            outputpathpt3 = outputpath + "_Axes.dbf"
            outputpathpt4 = outputpath + "_Axes.shx"
            outputpathpt5 = outputpath + "_Axes.mwd"
            outputpathpt6 = outputpath + "_Axes.mwx"
            outputpathpt7 = outputpath + "_Axes.prj"


            axestest.Close()

            If IO.File.Exists(outputpathpt2) Then
                IO.File.Delete(outputpathpt2)
            End If
            If IO.File.Exists(outputpathpt3) Then
                IO.File.Delete(outputpathpt3)
            End If
            If IO.File.Exists(outputpathpt4) Then
                IO.File.Delete(outputpathpt4)
            End If
            If IO.File.Exists(outputpathpt5) Then
                IO.File.Delete(outputpathpt5)
            End If
            If IO.File.Exists(outputpathpt6) Then
                IO.File.Delete(outputpathpt6)
            End If
            If IO.File.Exists(outputpathpt7) Then
                IO.File.Delete(outputpathpt7)
            End If

            axestest.CreateNew(outputpathpt2, MapWinGIS.ShpfileType.SHP_POLYLINE)
            axestest.StartEditingShapes(True)

            axestest.StartEditingTable()

            Dim fldIdxa As Integer
            Dim flda As New MapWinGIS.Field

            flda.Name = "ID"
            flda.Type = MapWinGIS.FieldType.INTEGER_FIELD
            axestest.EditInsertField(flda, fldIdxa)

            Dim idaxe As Integer = 0

            ' Serialized polyline: type 3, then 0, then the vertex coordinates as x|y pairs. With
            ' max_pc 1.8 this gives "3;0;0|0|1.8|0|".
            Dim C1 As String = "3" + ";" + "0" + ";" + "0" + "|" + "0" + "|" + max_pc.ToString + "|" + "0" + "|"


            axeC1.CreateFromString(C1)
            axestest.EditInsertShape(axeC1, idaxe)
            C1 = "3" + ";" + "0" + ";" + "0" + "|" + "0" + "|" + "0" + "|" + max_pec.ToString + "|"
            axeC2.CreateFromString(C1)

            axestest.EditInsertShape(axeC2, idaxe + 1)

            axestest.StopEditingShapes()
            axestest.StopEditingTable()
            axestest.SaveAs(outputpathpt2)

            '*******************************************************************************

            Dim Somme_grand_X As Double = 0
            Dim Somme_grand_Y As Double = 0
            ' The means of both columns feed the covariance and variances below. Dividing by the
            ' pair count makes these population statistics, and with zero pairs the division
            ' yields NaN.
            For po As Double = 0 To nombre_model - 1

                Somme_grand_X += tab_model(po, 1)
                Somme_grand_Y += tab_model(po, 2)

            Next

            Dim move_X As Double = Somme_grand_X / nombre_model
            Dim move_Y As Double = Somme_grand_Y / nombre_model
            Dim s1 As Double = 0
            Dim s2 As Double = 0
            Dim s3 As Double = 0
            ' s1 sums the products of the deviations from the means, while s2 and s3 sum the
            ' squared deviations of columns 1 and 2. After division by the pair count they are the
            ' covariance and the two variances.
            For pk As Double = 0 To nombre_model - 1
                s1 = s1 + (tab_model(pk, 1) - move_X) * (tab_model(pk, 2) - move_Y)
                s2 = s2 + (tab_model(pk, 1) - move_X) ^ 2
                s3 = s3 + (tab_model(pk, 2) - move_Y) ^ 2
            Next
            Dim covar As Double
            covar = s1 / nombre_model
            s2 = s2 / nombre_model
            s3 = s3 / nombre_model

            ' The slope is that of a line forced through the origin, Σxy/Σx². For pairs (1,2) and
            ' (2,4), Σxy is 10 and Σx² is 5, giving 2. These sums are kept in Single, so they
            ' carry fewer digits than the Double statistics above.
            Dim Sum_xy As Single = 0
            Dim Sum_x2 As Single = 0
            For tj As Double = 0 To nombre_model - 1
                Sum_xy = Sum_xy + tab_model(tj, 1) * tab_model(tj, 2)
                Sum_x2 = Sum_x2 + tab_model(tj, 1) * tab_model(tj, 1)
            Next

            Dim slope As Double = Sum_xy / Sum_x2
            Dim intercept As Double = move_Y - (slope * move_X)


            ' Both drawn lines start at the origin and end at x = max_pc. The regression line ends
            ' at height slope·max_pc and the reference line at max_pc. With max_pc 1.8 and slope
            ' 0.9, the regression line ends at (1.8, 1.62).
            Dim pointA1_x, pointA1_y, pointA2_x, pointA2_y, pointB1_x, pointB1_y, pointB2_x, pointB2_y As Double

            pointA1_x = 0
            pointA1_y = 0
            pointA2_x = CDbl(max_pc)
            pointA2_y = slope * CDbl(max_pc)

            pointB1_x = 0
            pointB1_y = 0
            pointB2_x = CDbl(max_pc)
            ' Second line, shown as the slope-1 reference.
            pointB2_y = CDbl(max_pc)

            Dim Droitanalys As New MapWinGIS.Shape
            Dim droitepourcent As New MapWinGIS.Shape

            ' The regression line goes to its own one-shape _Reg polyline layer, and earlier files
            ' are replaced as for the other layers.
            If LN = "FR" Then
                outputpath = PathPROJET + "\Test ACP\test"
            Else
                outputpath = PathPROJET + "\PCA test\test"
            End If

            Dim outputpathdroitreg As String = outputpath
            outputpathpt2 = outputpath + "_Reg.shp"
            outputpathpt3 = outputpath + "_Reg.dbf"
            outputpathpt4 = outputpath + "_Reg.shx"
            outputpathpt5 = outputpath + "_Reg.mwd"
            outputpathpt6 = outputpath + "_Reg.mwx"
            outputpathpt7 = outputpath + "_Reg.prj"

            Droitreg.Close()
            If IO.File.Exists(outputpathpt2) Then
                IO.File.Delete(outputpathpt2)
            End If
            If IO.File.Exists(outputpathpt3) Then
                IO.File.Delete(outputpathpt3)
            End If
            If IO.File.Exists(outputpathpt4) Then
                IO.File.Delete(outputpathpt4)
            End If
            If IO.File.Exists(outputpathpt5) Then
                IO.File.Delete(outputpathpt5)
            End If
            If IO.File.Exists(outputpathpt6) Then
                IO.File.Delete(outputpathpt6)
            End If
            If IO.File.Exists(outputpathpt7) Then
                IO.File.Delete(outputpathpt7)
            End If

            Droitreg.CreateNew(outputpathpt2, MapWinGIS.ShpfileType.SHP_POLYLINE)
            Droitreg.StartEditingShapes(True)
            Droitreg.StartEditingTable()

            Dim fldIdxreg As Integer
            Dim fldreg As New MapWinGIS.Field
            fldreg.Name = "ID"
            fldreg.Type = MapWinGIS.FieldType.INTEGER_FIELD

            Droitreg.EditInsertField(fldreg, fldIdxreg)
            Dim idreg As Integer = 0

            Dim S1reg As String = "3" + ";" + "0" + ";" + pointA1_x.ToString + "|" + pointA1_y.ToString + "|" + pointA2_x.ToString + "|" + pointA2_y.ToString + "|"


            droitepourcent.CreateFromString(S1reg)
            Droitreg.EditInsertShape(droitepourcent, idreg)

            Droitreg.StopEditingShapes()
            Droitreg.StopEditingTable()
            Droitreg.SaveAs(outputpathpt2)


            ' Pearson correlation: the covariance divided by the product of the two standard
            ' deviations. It is NaN when either column is constant, because the covariance and one
            ' standard deviation are then both zero.
            Dim R As Double = (covar) / (Math.Sqrt(s2) * Math.Sqrt(s3))
            Dim outputpathdroitS1 As String = outputpath

            ' The slope-1 reference goes to the _S1 layer, built the same way as _Reg.
            outputpathpt2 = outputpath + "_S1.shp"
            outputpathpt3 = outputpath + "_S1.dbf"
            outputpathpt4 = outputpath + "_S1.shx"
            outputpathpt5 = outputpath + "_S1.mwd"
            outputpathpt6 = outputpath + "_S1.mwx"
            outputpathpt7 = outputpath + "_S1.prj"

            DroitS1.Close()

            If IO.File.Exists(outputpathpt2) Then
                IO.File.Delete(outputpathpt2)
            End If
            If IO.File.Exists(outputpathpt3) Then
                IO.File.Delete(outputpathpt3)
            End If
            If IO.File.Exists(outputpathpt4) Then
                IO.File.Delete(outputpathpt4)
            End If
            If IO.File.Exists(outputpathpt5) Then
                IO.File.Delete(outputpathpt5)
            End If
            If IO.File.Exists(outputpathpt6) Then
                IO.File.Delete(outputpathpt6)
            End If
            If IO.File.Exists(outputpathpt7) Then
                IO.File.Delete(outputpathpt7)
            End If

            DroitS1.CreateNew(outputpathpt2, MapWinGIS.ShpfileType.SHP_POLYLINE)
            DroitS1.StartEditingShapes(True)
            DroitS1.StartEditingTable()
            Dim fldIdxreg2 As Integer
            Dim fldreg2 As New MapWinGIS.Field
            fldreg2.Name = "ID"
            fldreg2.Type = MapWinGIS.FieldType.INTEGER_FIELD
            DroitS1.EditInsertField(fldreg2, fldIdxreg2)
            Dim idreg2 As Integer = 0
            Dim S1reg2 As String = "3" + ";" + "0" + ";" + pointB1_x.ToString + "|" + pointB1_y.ToString + "|" + pointB2_x.ToString + "|" + pointB2_y.ToString + "|"

            Droitanalys.CreateFromString(S1reg2)
            DroitS1.EditInsertShape(Droitanalys, idreg2)
            DroitS1.StopEditingShapes()
            DroitS1.StopEditingTable()
            DroitS1.SaveAs(outputpathpt2)


            ' The toolbar label shows r and the through-origin slope, each rounded to five decimal
            ' places.
            If LN = "FR" Then
                ToolStripLabel1.Text = "r = " + CStr(Math.Round(R, 5)) + " ; pente =" + CStr(Math.Round(slope, 5))

            Else
                ToolStripLabel1.Text = "r = " + CStr(Math.Round(R, 5)) + " ; slope =" + CStr(Math.Round(slope, 5))

            End If


            ' Removes the chart's first series before the two lines and the scatter are added, so
            ' the chart must start with at least one series.
            Chart1.Series.RemoveAt(0)

            ' Both axes start at zero and extend 10% beyond the largest value, so a max_pc of 2.0
            ' gives an X maximum of 2.2. Ticks every 0.1 are staggered onto alternating rows so
            ' that neighbouring labels have more room.
            Chart1.ChartAreas(0).AxisX.Minimum = 0
            Chart1.ChartAreas(0).AxisX.Maximum = CDbl(max_pc + max_pc / 10)
            Chart1.ChartAreas(0).AxisY.Minimum = 0
            Chart1.ChartAreas(0).AxisY.Maximum = CDbl(max_pec + max_pec / 10)

            Chart1.ChartAreas(0).AxisX.Interval = 0.1
            Chart1.ChartAreas(0).AxisY.Interval = 0.1

            Chart1.ChartAreas(0).AxisX.LabelStyle.IsStaggered = True
            Chart1.ChartAreas(0).AxisY.LabelStyle.IsStaggered = True

            ' The blue slope-1 line is added before the red regression line, so the red line is
            ' drawn over it where they cross.
            Dim mySeries2 As System.Windows.Forms.DataVisualization.Charting.Series = New  _
            System.Windows.Forms.DataVisualization.Charting.Series()

            mySeries2.ChartType = DataVisualization.Charting.SeriesChartType.Line

            mySeries2.Points.AddXY(pointB1_x, pointB1_y)
            mySeries2.Points.AddXY(pointB2_x, pointB2_y)


            mySeries2.Color = Drawing.Color.Blue
            mySeries2.BorderWidth = 1
            If LN = "FR" Then
                mySeries2.Name = "Pente = 1"
            Else
                mySeries2.Name = "Slope = 1"
            End If


            Chart1.Series.Add(mySeries2)

            Dim mySeries As System.Windows.Forms.DataVisualization.Charting.Series = New  _
              System.Windows.Forms.DataVisualization.Charting.Series()

            mySeries.ChartType = DataVisualization.Charting.SeriesChartType.Line

            mySeries.Points.AddXY(pointA1_x, pointA1_y)
            mySeries.Points.AddXY(pointA2_x, pointA2_y)


            mySeries.Color = Drawing.Color.Red
            mySeries.BorderWidth = 1
            If LN = "FR" Then
                mySeries.Name = "Droite de régression"
            Else
                mySeries.Name = "Regression line"
            End If


            Chart1.Series.Add(mySeries)


            ' The scatter series is named after the pair count in quotes, for example "'10'". It
            ' is added by that name and then looked up by it, and it is kept out of the legend.
            Dim strTitle2 As String = "'" + nombre_model.ToString + "'"


            Chart1.Series.Add(strTitle2)

            Chart1.Series(strTitle2).IsVisibleInLegend = False

            Chart1.Series(strTitle2).ChartType = DataVisualization.Charting.SeriesChartType.Point

            Chart1.Series(strTitle2).MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle

            Chart1.Series(strTitle2).MarkerSize = 4
            Chart1.Series(strTitle2).MarkerBorderColor = Drawing.Color.Black
            Chart1.Series(strTitle2).MarkerBorderWidth = 1
            Chart1.Series(strTitle2).MarkerColor = Drawing.Color.White


            ' Each pair is plotted as (column 1, column 2). Double.Parse uses the current culture,
            ' as CStr did when the values were stored, so the strings read back as written.
            For nnn As Long = 0 To nombre_model - 1

                Chart1.Series(strTitle2).Points.AddXY(Double.Parse(tab_model(nnn, 1)), Double.Parse(tab_model(nnn, 2)))

            Next


            ' Chart and axis titles follow LN. The first existing legend is removed, so one must
            ' exist beforehand, and is replaced by a row legend docked at the bottom.
            If LN = "FR" Then

                Chart1.ChartAreas(0).AxisX.Title = "Espace courbe"
                Chart1.ChartAreas(0).AxisY.Title = "Espace tangent"
                Chart1.ChartAreas(0).BackColor = Drawing.Color.White
                Chart1.ChartAreas(0).BackSecondaryColor = Drawing.Color.White
                Chart1.ChartAreas(0).BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom
                Chart1.Titles.Add("Comparaison des distances entre images")
                Chart1.Titles(0).Font = New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
                Chart1.Legends.RemoveAt(0)

            Else

                Chart1.ChartAreas(0).AxisX.Title = "Curved space"
                Chart1.ChartAreas(0).AxisY.Title = "Tangent space"
                Chart1.ChartAreas(0).BackColor = Drawing.Color.White
                Chart1.ChartAreas(0).BackSecondaryColor = Drawing.Color.White
                Chart1.ChartAreas(0).BackGradientStyle = DataVisualization.Charting.GradientStyle.TopBottom
                Chart1.Titles.Add("Comparison of distances between images")
                Chart1.Titles(0).Font = New Drawing.Font("Arial", 12, Drawing.FontStyle.Bold)
                Chart1.Legends.RemoveAt(0)

            End If

            Dim Lgd As System.Windows.Forms.DataVisualization.Charting.Legend = New  _
             System.Windows.Forms.DataVisualization.Charting.Legend()

            Lgd.LegendStyle = DataVisualization.Charting.LegendStyle.Row
            Lgd.Docking = DataVisualization.Charting.Docking.Bottom

            Chart1.Legends.Add(Lgd)

            Chart1.Update()
        End If

        ' The French and English branches differ only in the link file prefix, liaison or link.
        ' Both read the file numbered by ComboBox1's selected index, which is 0 here, giving for
        ' example liaison0.txt.
        If LN = "FR" Then

            If Chargement.ListBox3.Items.Count > 0 Then

                ToolStripComboBox1.Enabled = True

                Dim datval As String
                Dim illustoui As Integer
                Dim nbligne1 As Integer
                ToolStripComboBox1.Items.Clear()
                ' Each combo entry is the file name without its folder and without its last four
                ' characters, so "C:\proj\links.txt" becomes "links". A path with no backslash
                ' keeps its whole name, because LastIndexOf returns -1 and the index becomes 0.
                For datIdx = 0 To Chargement.ListBox3.Items.Count - 1

                    Dim index As Integer = tablist3(datIdx).LastIndexOf("\") + 1
                    Dim datval1 As String = Strings.Right(tablist3(datIdx), Len(tablist3(datIdx)) - (index))

                    datval1 = Strings.Left(datval1, Len(datval1) - 4)

                    ToolStripComboBox1.Items.Add(datval1)


                Next

                ' acpliaisbol tells the map stage to draw link polylines. Selecting index 0 picks
                ' the first link file, and illustoui reads that index straight back.
                acpliaisbol = True
                ToolStripComboBox1.SelectedIndex = 0

                illustoui = ToolStripComboBox1.SelectedIndex
                datval = sfsc.ShapefileType
                nbligne1 = sfsc.NumShapes
                ' First pass over the file: compt becomes the largest number of ";"-separated
                ' fields on any line. The inner loop recomputes the same line's count lignesCount
                ' times, which leaves the maximum unchanged. Comparing a String with Nothing
                ' treats Nothing as empty text, so blank lines are skipped as well as the end of
                ' file.
                Dim lignesCount As Integer = (IO.File.ReadAllLines(PathPROJET & "\liaison" & illustoui.ToString & ".txt")).Length

                Dim lignesCount2 As Integer
                Dim nbelig As String
                nbelig = ""
                Dim nbelig2 As String
                Dim lignes() As String

                Dim sr1 As IO.StreamReader = New IO.StreamReader(PathPROJET & "\liaison" & illustoui.ToString & ".txt")
                Dim compt As Long = 0
                Dim nombre2 As Long = 0

                Do While nbelig IsNot Nothing

                    nbelig = sr1.ReadLine
                    If nbelig <> Nothing Then

                        For lignesCount2 = 0 To lignesCount - 1

                            lignes = nbelig.Split(New [Char]() {";"c})
                            nombre2 = lignes.Length

                            If nombre2 >= compt Then

                                compt = nombre2

                            End If

                        Next


                    End If
                Loop
                sr1.Close()
                ' nbelig is reset to a value other than Nothing so that the second read loop is
                ' entered.
                nbelig = ""

                ' Field 0 of each line is a count N, followed by N codes. modelb and illustr get
                ' one row per line and columns up to compt − 2. A line "3;a;b;c;" splits into five
                ' fields, because the trailing separator adds an empty one, so compt is 5 and
                ' columns 0 to 3 fit. N must not exceed compt − 2, and each line needs at least N
                ' + 1 fields.
                ReDim modelb(lignesCount, compt - 2)
                ReDim illustr(lignesCount, compt - 2)
                Dim lignecompt2 As Long = 0
                Dim colonnecompt2 As Long = 0
                Dim sr2 As IO.StreamReader = New IO.StreamReader(PathPROJET & "\liaison" & illustoui.ToString & ".txt")

                Do While nbelig IsNot Nothing
                    nbelig = sr2.ReadLine
                    If nbelig <> Nothing Then
                        lignes = nbelig.Split(New [Char]() {";"c})
                        Dim compteur As Long = 0
                        nbelig2 = lignes(0)
                        ' Copies fields 0 to N, the count and its codes, into the next modelb row.
                        ' lignecompt2 ends as the number of lines that are not blank.
                        For colonnecompt2 = 0 To nbelig2
                            modelb(lignecompt2, colonnecompt2) = lignes(compteur)
                            compteur += 1

                        Next
                        lignecompt2 += 1
                    End If
                Loop

                Dim lignaj As Long
                Dim colonai As Integer
                ' Codes become indices only in link mode. The first loop parses all three moyajust
                ' cells of every entry, so each cell must hold a number or Parse throws.
                If Chargement.RadioButton3.Checked = True Then

                    For lignaj = 0 To sfpb.NumShapes - 1

                        Dim Yrf As Double = Double.Parse(moyajust(memocherch(lignaj), 1))
                        Dim Yrca As Double = Double.Parse(moyajust(memocherch(lignaj), 2))
                        Dim num As Integer = Integer.Parse(moyajust(memocherch(lignaj), 0))

                    Next
                    colonai = 0
                    ' For each link line, illustr keeps the count in column 0. For each code, it
                    ' stores the memocherch value of the sfpb entry whose moyajust ID equals that
                    ' code. If several entries match, the last one wins. If none matches, the cell
                    ' keeps its default. These values are used later as DataArray columns.
                    For Idx = 0 To lignecompt2 - 1
                        colonai = 1
                        illustr(Idx, 0) = modelb(Idx, 0)
                        For colon = 1 To modelb(Idx, 0)

                            Dim code As String
                            code = modelb(Idx, colonai)
                            For ku = 0 To sfpb.NumShapes - 1

                                If moyajust(memocherch(ku), 0) = code Then
                                    illustr(Idx, colon) = memocherch(ku)
                                End If
                            Next
                            colonai = colonai + 1
                        Next
                    Next

                    ' nblignetot passes the number of link lines to the polyline builder further
                    ' down.
                    nblignetot = lignecompt2

                End If

            End If
        Else

            ' Same steps as the French branch, reading link0.txt instead of liaison0.txt.
            If Chargement.ListBox3.Items.Count > 0 Then

                ToolStripComboBox1.Enabled = True

                Dim datval As String
                Dim illustoui As Integer
                Dim nbligne1 As Integer
                ToolStripComboBox1.Items.Clear()
                For datIdx = 0 To Chargement.ListBox3.Items.Count - 1

                    Dim index As Integer = tablist3(datIdx).LastIndexOf("\") + 1
                    Dim datval1 As String = Strings.Right(tablist3(datIdx), Len(tablist3(datIdx)) - (index))

                    datval1 = Strings.Left(datval1, Len(datval1) - 4)

                    ToolStripComboBox1.Items.Add(datval1)


                Next
                acpliaisbol = True

                ToolStripComboBox1.SelectedIndex = 0

                illustoui = ToolStripComboBox1.SelectedIndex
                datval = sfsc.ShapefileType
                nbligne1 = sfsc.NumShapes
                Dim lignesCount As Integer = (IO.File.ReadAllLines(PathPROJET & "\link" & illustoui.ToString & ".txt")).Length

                Dim lignesCount2 As Integer
                Dim nbelig As String
                nbelig = ""
                Dim nbelig2 As String
                Dim lignes() As String

                Dim sr1 As IO.StreamReader = New IO.StreamReader(PathPROJET & "\link" & illustoui.ToString & ".txt")
                Dim compt As Long = 0
                Dim nombre2 As Long = 0

                Do While nbelig IsNot Nothing

                    nbelig = sr1.ReadLine
                    If nbelig <> Nothing Then

                        For lignesCount2 = 0 To lignesCount - 1

                            lignes = nbelig.Split(New [Char]() {";"c})
                            nombre2 = lignes.Length

                            If nombre2 >= compt Then

                                compt = nombre2

                            End If

                        Next


                    End If
                Loop
                sr1.Close()
                nbelig = ""

                ReDim modelb(lignesCount, compt - 2)
                ReDim illustr(lignesCount, compt - 2)
                Dim lignecompt2 As Long = 0
                Dim colonnecompt2 As Long = 0
                Dim sr2 As IO.StreamReader = New IO.StreamReader(PathPROJET & "\link" & illustoui.ToString & ".txt")

                Do While nbelig IsNot Nothing
                    nbelig = sr2.ReadLine
                    If nbelig <> Nothing Then
                        lignes = nbelig.Split(New [Char]() {";"c})
                        Dim compteur As Long = 0
                        nbelig2 = lignes(0)
                        For colonnecompt2 = 0 To nbelig2
                            modelb(lignecompt2, colonnecompt2) = lignes(compteur)
                            compteur += 1

                        Next
                        lignecompt2 += 1
                    End If

                Loop


                Dim lignaj As Long
                Dim colonai As Integer
                If Chargement.RadioButton3.Checked = True Then

                    For lignaj = 0 To sfpb.NumShapes - 1

                        Dim Yrf As Double = Double.Parse(moyajust(memocherch(lignaj), 1))
                        Dim Yrca As Double = Double.Parse(moyajust(memocherch(lignaj), 2))
                        Dim num As Integer = Integer.Parse(moyajust(memocherch(lignaj), 0))

                    Next
                    colonai = 0
                    For Idx = 0 To lignecompt2 - 1
                        colonai = 1
                        illustr(Idx, 0) = modelb(Idx, 0)
                        For colon = 1 To modelb(Idx, 0)

                            Dim code As String
                            code = modelb(Idx, colonai)
                            For ku = 0 To sfpb.NumShapes - 1

                                If moyajust(memocherch(ku), 0) = code Then
                                    illustr(Idx, colon) = memocherch(ku)
                                End If
                            Next
                            colonai = colonai + 1
                        Next
                    Next

                    nblignetot = lignecompt2
                End If

            End If
        End If


        ' Illustration files fill ComboBox2 the same way as the link files fill ComboBox1.
        ' ToolStripButton6 is checked and acpillbol is raised so the map stage draws the sfsc
        ' shapes. This runs in either mode whenever ListBox1 has items.
        If Chargement.ListBox1.Items.Count > 0 Then

            ToolStripComboBox2.Enabled = True

            ToolStripComboBox2.Items.Clear()

            For datIdx = 0 To Chargement.ListBox1.Items.Count - 1

                Dim index As Integer = tablist1(datIdx).LastIndexOf("\") + 1
                Dim datval1 As String = Strings.Right(tablist1(datIdx), Len(tablist1(datIdx)) - (index))

                datval1 = Strings.Left(datval1, Len(datval1) - 4)

                ToolStripComboBox2.Items.Add(datval1)


            Next
            ToolStripButton6.Checked = True
            acpillbol = True

            ToolStripComboBox2.SelectedIndex = 0

        End If


        Dim x_appro_ituni, y_appro_ituni As Double
        Dim DataArray(,) As Double
        Dim DATA_A As Double
        Dim i, G_p As Long
        Dim numquad As Long
        Dim delta2(,) As Double

        ' Everything from here to the end of the block needs shapes2. Without it, the form keeps
        ' only the controls and chart prepared above.
        If Not shapes2 Is Nothing Then
            Dim coordproj(1, 1) As Double
            ' DataArray has room for four times as many columns as sfpb has shapes, but only the
            ' first sfpb.NumShapes columns are filled. Row 0 holds a landmark's ID and rows 1 and
            ' 2 its computed x and y.
            ReDim DataArray(2, sfpb.NumShapes * 4)
            coordproj(0, 0) = projX2
            coordproj(0, 1) = projY2

            DATA_A = 0

            ' When Interfacex is 2 and selshapefile has shapes, the two scores come from the
            ' lower-left corner of shape id100's extents. These overwrite the shared projX2 and
            ' projY2 for this and later uses.
            If Interfacex = 2 And selshapefile.NumShapes > 0 Then
                projX2 = selshapefile.Shape(id100).Extents.xMin
                projY2 = selshapefile.Shape(id100).Extents.yMin
            End If
            coordproj(0, 0) = projX2
            coordproj(0, 1) = projY2
            DATA_A = 0
            ' Each landmark is its tab1b_acp base point moved by the two scores times vecto. G_p
            ' steps by 2 because each landmark uses column G_p for x and column G_p+1 for y. With
            ' base x 10, scores (2, −1), vecto(FX,0) = 0.5 and vecto(FY,0) = 0.3, x becomes 10 + 1
            ' − 0.3 = 10.7.
            If Chargement.RadioButton1.Checked = True Then

                i = 0
                x_appro_ituni = coordproj(i, 0)
                y_appro_ituni = coordproj(i, 1)
                G_p = 0
                For lignquad = 0 To sfpb.NumShapes - 1


                    numquad = memocherch(lignquad)
                    Dim cx_quad As Double = Double.Parse(tab1b_acp(2, numquad))
                    Dim cy_quad As Double = Double.Parse(tab1b_acp(3, numquad))
                    DataArray(0, DATA_A) = CDbl(tab1b_acp(0, numquad))
                    DataArray(1, DATA_A) = cx_quad + (x_appro_ituni * vecto(FX, G_p)) + (y_appro_ituni * vecto(FY, G_p))
                    DataArray(2, DATA_A) = cy_quad + (x_appro_ituni * vecto(FX, G_p + 1)) + (y_appro_ituni * vecto(FY, G_p + 1))
                    DATA_A = DATA_A + 1
                    G_p = G_p + 2
                Next
                scorexb = x_appro_ituni
                scoreyb = y_appro_ituni

            End If


            ' Link mode fills DataArray the same way but takes the ID from moyajust. Both blocks
            ' advance the same DATA_A counter, so at most one of the two radio buttons may be
            ' checked.
            If Chargement.RadioButton3.Checked = True Then

                i = 0
                x_appro_ituni = coordproj(i, 0)
                y_appro_ituni = coordproj(i, 1)
                G_p = 0
                For lignquad = 0 To sfpb.NumShapes - 1


                    numquad = memocherch(lignquad)
                    Dim cx_quad As Double = Double.Parse(tab1b_acp(2, numquad))
                    Dim cy_quad As Double = Double.Parse(tab1b_acp(3, numquad))
                    DataArray(0, DATA_A) = CDbl(moyajust(memocherch(lignquad), 0))
                    DataArray(1, DATA_A) = cx_quad + (x_appro_ituni * vecto(FX, G_p)) + (y_appro_ituni * vecto(FY, G_p))
                    DataArray(2, DATA_A) = cy_quad + (x_appro_ituni * vecto(FX, G_p + 1)) + (y_appro_ituni * vecto(FY, G_p + 1))
                    DATA_A = DATA_A + 1
                    G_p = G_p + 2
                Next
                scorexb = x_appro_ituni
                scoreyb = y_appro_ituni

            End If

            ' In link mode with a link file loaded, shapillust is rebuilt with an empty file name.
            ' It gets one polyline per link line, joining the computed positions of that line's
            ' codes in file order, each read from DataArray column illustr(z, a).
            If Chargement.RadioButton3.Checked = True And acpliaisbol = True Then


                result = shapillust.Close()
                result = shapillust.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POLYLINE)
                Dim fldp As New MapWinGIS.Field
                fldp.Name = "ID"

                fldp.Type = MapWinGIS.FieldType.INTEGER_FIELD
                shapillust.EditInsertField(fldp, 0)
                Dim ipp As Integer
                ipp = 0
                For z = 0 To nblignetot - 1

                    Dim targetLine As New MapWinGIS.Shape
                    targetLine.Create(MapWinGIS.ShpfileType.SHP_POLYLINE)
                    For a = 1 To modelb(z, 0)
                        Dim pt As New MapWinGIS.Point
                        Dim proj1 As Double = DataArray(1, illustr(z, a))
                        Dim proj2 As Double = DataArray(2, illustr(z, a))
                        pt.x = DataArray(1, illustr(z, a))
                        pt.y = DataArray(2, illustr(z, a))
                        targetLine.InsertPoint(pt, ipp)
                        ipp = ipp + 1
                    Next
                    shapillust.EditInsertShape(targetLine, z)


                Next

            End If
            Dim tab1acp(3, sfpb.NumShapes) As Double
            Dim Datamean(3, sfpb.NumShapes) As Double
            Dim RowCount2 As Integer = 0

            Dim nb_ligne As Integer = 0

            Dim rowCount4 As Long = 0

            Dim c As Long = 0
            nb_ligne = 0


            ' Datamean takes the first sfpb.NumShapes columns of DataArray, regrouped as x, y and
            ' ID. The loop tests its exit condition after the body, so sfpb must hold at least one
            ' shape.
            Do
                Datamean(0, c) = DataArray(1, rowCount4)
                Datamean(1, c) = DataArray(2, rowCount4)
                Datamean(2, c) = DataArray(0, rowCount4)
                rowCount4 = rowCount4 + 1

                c += 1
                nb_ligne = nb_ligne + 1
            Loop Until nb_ligne = sfpb.NumShapes
            Dim vv As Long


            ' tab1acp receives the base x, y and ID in Datamean's order by matching IDs against
            ' tab1b_acp. Each ID must appear exactly once there. A duplicate adds an extra column
            ' and shifts every later pair, which misaligns the displacements below.
            For lignfor = 0 To sfpb.NumShapes - 1
                Dim moyy As String = Datamean(2, lignfor)
                For spot = 0 To sfpb.NumShapes - 1
                    If tab1b_acp(0, spot) = moyy Then
                        tab1acp(0, vv) = Double.Parse(tab1b_acp(2, spot))
                        tab1acp(1, vv) = Double.Parse(tab1b_acp(3, spot))
                        tab1acp(2, vv) = Double.Parse(tab1b_acp(0, spot))
                        vv = vv + 1
                    End If
                Next
            Next

            ' delta holds each landmark's displacement, computed position minus base position, in
            ' one column for x and one for y. It is the right-hand side of the system solved
            ' below.
            G_p = c

            ReDim delta(G_p, 2)
            param = 1
            For gg = 0 To G_p - 1

                delta(gg, 0) = Datamean(0, gg) - tab1acp(0, gg)
                delta(gg, 1) = Datamean(1, gg) - tab1acp(1, gg)
            Next
            'Forward Elimination

            ReDim delta2(G_p, G_p)
            ReDim dist2(G_p, G_p)
            Dim aa_f As Long
            ' delta2 is the matrix of distances between base landmarks. Its diagonal is zero, so
            ' the elimination cannot use delta2(0,0) as its first pivot.
            For ii_f = 0 To G_p - 1
                Dim dX4, dy4, d4 As Double
                Dim x_O, y_O As Double
                x_O = tab1acp(0, ii_f)
                y_O = tab1acp(1, ii_f)
                For aa_f = 0 To G_p - 1

                    dX4 = x_O - tab1acp(0, aa_f)
                    dy4 = y_O - tab1acp(1, aa_f)
                    d4 = ((dX4 * dX4) + (dy4 * dy4)) ^ 0.5
                    delta2(ii_f, aa_f) = d4
                Next
            Next

            ' Rows 0 and 1 of delta2 and of delta are swapped, using dist2 row 0 and d0_x and d0_y
            ' as temporaries. After the swap, the first pivot is the distance between landmarks 1
            ' and 0, which is non-zero when they differ. Swapping equations leaves the unknowns in
            ' place, so the solution is unchanged. This needs at least two landmarks.
            For q_v = 0 To G_p - 1

                dist2(0, q_v) = delta2(0, q_v)
            Next

            Dim d0_x, d0_y As Double
            d0_x = delta(0, 0)
            d0_y = delta(0, 1)
            For sw = 0 To G_p - 1

                delta2(0, sw) = delta2(1, sw)
                delta2(1, sw) = dist2(0, sw)
            Next
            delta(0, 0) = delta(1, 0)
            delta(1, 0) = d0_x

            delta(0, 1) = delta(1, 1)
            delta(1, 1) = d0_y


            ' Elimination without any further row swaps: row i_f, scaled by f_f, is subtracted
            ' from each lower row to clear column j_f, and the same is done to both delta columns.
            ' A zero pivot later on gives an infinite or NaN factor.
            Dim i_f, j_f As Long
            i_f = 0
            j_f = 0
            For ligf = 0 To G_p - 1
                Dim jjj_f As Long
                Dim f_f As Double

                jjj_f = 0
                For jjj_f = i_f + 1 To G_p - 1
                    ' Multiplying factor of the elimination
                    f_f = delta2(jjj_f, j_f) / delta2(i_f, j_f)
                    For yq As Long = 0 To G_p - 1
                        delta2(jjj_f, yq) = delta2(jjj_f, yq) - f_f * delta2(i_f, yq)
                    Next
                    delta(jjj_f, 0) = delta(jjj_f, 0) - f_f * delta(i_f, 0)
                    delta(jjj_f, 1) = delta(jjj_f, 1) - f_f * delta(i_f, 1)
                Next
                i_f = i_f + 1
                j_f = j_f + 1
            Next

            'Back Substitution
            Dim X_back(G_p) As Double
            Dim Y_back(G_p) As Double
            Dim j_b As Integer
            j_b = G_p - 1

            ' Back substitution works upward from the last row. j_b trails one step behind, so
            ' after each decrement delta2(i_b, j_b) is row i_b's diagonal and the sum covers only
            ' unknowns already solved. Example: two landmarks 3 apart give swapped rows [3,0] and
            ' [0,3], so the weights are d1/3 and d0/3. At landmark 0 the weighted distance sum is
            ' 0·d1/3 + 3·d0/3 = d0, its own displacement.
            X_back(G_p - 1) = delta(G_p - 1, 0) / delta2(G_p - 1, G_p - 1)
            Y_back(G_p - 1) = delta(G_p - 1, 1) / delta2(G_p - 1, G_p - 1)
            For i_b = G_p - 2 To 0 Step -1
                X_back(i_b) = delta(i_b, 0)
                Y_back(i_b) = delta(i_b, 1)
                Dim sum_back, sum_backy As Double
                sum_backy = 0
                sum_back = 0
                For qa = G_p - 1 To j_b Step -1
                    sum_back = sum_back + (delta2(i_b, qa) * X_back(qa))
                    sum_backy = sum_backy + (delta2(i_b, qa) * Y_back(qa))
                Next
                j_b = j_b - 1
                X_back(i_b) = (X_back(i_b) - sum_back) / delta2(i_b, j_b)
                Y_back(i_b) = (Y_back(i_b) - sum_backy) / delta2(i_b, j_b)
            Next

            ' Both weight sets are scaled by paramacp before they are passed to interpol.
            For wer = 0 To G_p - 1
                X_back(wer) = X_back(wer) * paramacp
                Y_back(wer) = Y_back(wer) * paramacp
            Next

            ' cellindex2 sets the row count of the shape tables: twice the largest vertex count
            ' among the sfscg shapes, plus 5. A largest shape of 5 points gives 15, with its
            ' coordinates in rows 3 to 12. QuickPoints reports each shape's vertex count through
            ' nb_indice.
            Dim cellindex2 As Long = 0
            Dim nb_indice As Integer
            Dim iim As Integer
            If sfscg.NumShapes > 0 Then
                For iim = 0 To sfscg.NumShapes - 1

                    sfscg.QuickPoints(iim, nb_indice)
                    If nb_indice > cellindex2 Then
                        cellindex2 = nb_indice

                    End If
                Next

            End If

            cellindex2 = cellindex2 * 2
            cellindex2 = cellindex2 + 5

            Dim qj As Long = 0

            ReDim tab10cs(cellindex2, sfscg.NumShapes)
            ReDim tab1ics(sfscg.NumShapes)


            If sfscg.NumShapes > 0 Then

                ' Each sfscg shape's serialized text is cut after its last ";", leaving the
                ' coordinate list. "5;0;1|2|3|4|" leaves "1|2|3|4|", which splits into five parts
                ' including a trailing empty one, so Nbre_point is 2. Row 1 gets field 0's value,
                ' row 2 the point count, and rows 3 onward the x and y values in alternation.
                For imarchrec = 0 To sfscg.NumShapes - 1

                    s = sfscg.Shape(imarchrec)
                    posdeb = InStrRev(s.SerializeToString(), ";")
                    ch = s.SerializeToString()

                    Dim val1 As String
                    Dim val2 As String

                    Dim nlen As Long = Len(ch) - (posdeb)

                    coord = Mid(ch, posdeb + 1, nlen)
                    val1 = CStr(sfscg.CellValue(0, imarchrec))
                    val2 = CStr(sfscg.CellValue(-1, imarchrec))


                    tab1ics(qj) = val2
                    tab10cs(1, qj) = val1

                    Dim separ As Char = "|"
                    Dim part() = coord.Split(separ)

                    Dim Nbre_point As Double
                    Nbre_point = (part.Length - 1) / 2

                    tab10cs(2, qj) = Nbre_point
                    Dim vas As Integer = 0
                    For kml = 3 To 2 + Nbre_point * 2

                        tab10cs(kml, qj) = part(vas)
                        vas += 1

                    Next
                    qj += 1
                Next
            End If


            ' indobcs receives each shape's field value, count and coordinates in the same layout.
            ' It is passed to interpol together with the weights and the base landmarks.
            ReDim indobcs(cellindex2, qj)
            ReDim Interpol1cs(cellindex2, qj)

            Dim pos As Long = 0


            If sfscg.NumShapes > 0 Then

                For idx = 0 To qj - 1

                    indobcs(1, pos) = tab10cs(1, idx)
                    indobcs(2, pos) = tab10cs(2, idx)

                    For kmli = 3 To 2 + indobcs(2, pos) * 2

                        indobcs(kmli, pos) = tab10cs(kmli, idx)

                    Next

                    pos += 1
                Next
            End If


            If sfscg.NumShapes > 0 Then

                ReDim transfert(cellindex2, pos)
                ' The interpol result is copied into Interpol1cs column by column. Rows 0 and 2
                ' and the coordinates come from the result, and row 1 is set to individu2. Row 2
                ' of each result column must parse as a whole number, since it bounds the
                ' coordinate copy.
                transfert = interpol(X_back, Y_back, tab1acp, indobcs, G_p, pos, cellindex2, CStr(i))
                Dim i2 As Long = 0
                For i2 = 0 To pos - 1

                    Interpol1cs(0, i2) = transfert(0, i2)
                    Interpol1cs(1, i2) = individu2
                    Interpol1cs(2, i2) = transfert(2, i2)

                    For n2 = 3 To CLng(2 + Long.Parse(transfert(2, i2)) * 2)
                        Interpol1cs(n2, i2) = transfert(n2, i2)
                    Next
                Next
                transfert = Nothing
            End If
            ' These intermediate tables are released once Interpol1cs holds the result.
            tab10cs = Nothing
            tab1ics = Nothing


            ReDim SERIZcs(qj * 1)

            ' The link layer is added before the grid with transparency 200 and width 2, and again
            ' after the grid with transparency 254.
            If acpliaisbol = True Then
                shapillust.DefaultDrawingOptions.LineTransparency = 200
                shapillust.DefaultDrawingOptions.LineWidth = 2
                AxMap2.AddLayer(shapillust, True)
            End If

            ' sfgrillemodel is rebuilt empty, with no file name, and styled like the interpolated
            ' grid layer in Principal.AxMap1. That layer is matched by its full path under
            ' PathPROJET in the current language. The layer's first category's options are used
            ' when it has categories, otherwise its default options. If no layer matches, the
            ' defaults stay apart from the transparency set here.
            sfgrillemodel.Close()
            sfgrillemodel.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POLYGON)
            sfgrillemodel.DefaultDrawingOptions.LineTransparency = 200

            Dim sfgi_grillemodel As New MapWinGIS.Shapefile
            Dim y_layer As Integer
            Dim dlih As Integer

            ' Walks Principal.AxMap1's layers by position, turning each position into a layer
            ' handle to fetch that layer's shapefile.
            For lpck = 0 To Principal.AxMap1.NumLayers - 1

                y_layer = Principal.AxMap1.LayerPosition(lpck)
                dlih = Principal.AxMap1.LayerHandle(y_layer)
                sfgi_grillemodel = Principal.AxMap1.Shapefile(dlih)

                If LN = "FR" Then
                    If sfgi_grillemodel.Filename = PathPROJET + "\Données interpolées\Grille_G_ITP.shp" Then
                        If sfgi_grillemodel.Categories.Count > 0 Then
                            sfgrillemodel.DefaultDrawingOptions.FillColor = sfgi_grillemodel.Categories.Item(0).DrawingOptions.FillColor
                            sfgrillemodel.DefaultDrawingOptions.LineColor = sfgi_grillemodel.Categories.Item(0).DrawingOptions.LineColor
                            sfgrillemodel.DefaultDrawingOptions.LineWidth = sfgi_grillemodel.Categories.Item(0).DrawingOptions.LineWidth
                            sfgrillemodel.DefaultDrawingOptions.LineVisible = sfgi_grillemodel.Categories.Item(0).DrawingOptions.LineVisible
                            sfgrillemodel.DefaultDrawingOptions.FillVisible = sfgi_grillemodel.Categories.Item(0).DrawingOptions.FillVisible
                        Else
                            sfgrillemodel.DefaultDrawingOptions.FillColor = sfgi_grillemodel.DefaultDrawingOptions.FillColor
                            sfgrillemodel.DefaultDrawingOptions.LineColor = sfgi_grillemodel.DefaultDrawingOptions.LineColor
                            sfgrillemodel.DefaultDrawingOptions.LineWidth = sfgi_grillemodel.DefaultDrawingOptions.LineWidth
                            sfgrillemodel.DefaultDrawingOptions.LineVisible = sfgi_grillemodel.DefaultDrawingOptions.LineVisible
                            sfgrillemodel.DefaultDrawingOptions.FillVisible = sfgi_grillemodel.DefaultDrawingOptions.FillVisible
                        End If
                    End If
                Else
                    If sfgi_grillemodel.Filename = PathPROJET + "\Interpolated data\Grid_G_ITP.shp" Then
                        If sfgi_grillemodel.Categories.Count > 0 Then
                            sfgrillemodel.DefaultDrawingOptions.FillColor = sfgi_grillemodel.Categories.Item(0).DrawingOptions.FillColor
                            sfgrillemodel.DefaultDrawingOptions.LineColor = sfgi_grillemodel.Categories.Item(0).DrawingOptions.LineColor
                            sfgrillemodel.DefaultDrawingOptions.LineWidth = sfgi_grillemodel.Categories.Item(0).DrawingOptions.LineWidth
                            sfgrillemodel.DefaultDrawingOptions.LineVisible = sfgi_grillemodel.Categories.Item(0).DrawingOptions.LineVisible
                            sfgrillemodel.DefaultDrawingOptions.FillVisible = sfgi_grillemodel.Categories.Item(0).DrawingOptions.FillVisible
                        Else
                            sfgrillemodel.DefaultDrawingOptions.FillColor = sfgi_grillemodel.DefaultDrawingOptions.FillColor
                            sfgrillemodel.DefaultDrawingOptions.LineColor = sfgi_grillemodel.DefaultDrawingOptions.LineColor
                            sfgrillemodel.DefaultDrawingOptions.LineWidth = sfgi_grillemodel.DefaultDrawingOptions.LineWidth
                            sfgrillemodel.DefaultDrawingOptions.LineVisible = sfgi_grillemodel.DefaultDrawingOptions.LineVisible
                            sfgrillemodel.DefaultDrawingOptions.FillVisible = sfgi_grillemodel.DefaultDrawingOptions.FillVisible
                        End If
                    End If
                End If
            Next

            ' Each grid shape becomes a polygon string built from rows 3 to 12 of Interpol1cs.
            ' Every polygon therefore gets exactly five vertices, whatever count row 2 holds.
            Dim PolyArray(pos) As Object
            For P = 0 To pos - 1
                PolyArray(P) = "5;0;"
                For wz = 3 To 12

                    PolyArray(P) = PolyArray(P) & Interpol1cs(wz, P) & "|"
                Next
            Next


            ' Polygons are inserted in sfscg order, so each shape index equals its source shape's
            ' index.
            For idshp As Long = 0 To pos - 1
                Dim targetShp As New MapWinGIS.Shape()

                targetShp.CreateFromString(CStr(PolyArray(idshp)))

                sfgrillemodel.EditInsertShape(targetShp, idshp)
            Next

            AxMap2.AddLayer(sfgrillemodel, True)

            If acpliaisbol = True Then
                shapillust.DefaultDrawingOptions.LineTransparency = 254

                AxMap2.AddLayer(shapillust, True)
            End If

            '************************************************************************

            If sfsc.NumShapes > 0 And acpillbol = True Then
                Dim iim2 As Integer

                ' For illustrations, cellindex2 is recomputed from the sfsc vertex counts,
                ' starting from its grid value rather than from zero. A grid value of 15 and an
                ' sfsc maximum of 4 give max(15, 4)·2 + 5 = 35 rows.
                For iim2 = 0 To sfsc.NumShapes - 1

                    sfsc.QuickPoints(iim2, nb_indice)
                    If nb_indice > cellindex2 Then
                        cellindex2 = nb_indice

                    End If
                Next

                cellindex2 = cellindex2 * 2

                cellindex2 = cellindex2 + 5

                qj = 0

                ReDim tab10cs(cellindex2, sfsc.NumShapes)
                ReDim tab1ics(sfsc.NumShapes)

                ' sfsc shapes are parsed into tab10cs the same way as the grid shapes and then
                ' copied into indobcs, this time without row 1.
                For imarchrec = 0 To sfsc.NumShapes - 1

                    s = sfsc.Shape(imarchrec)


                    posdeb = InStrRev(s.SerializeToString(), ";")

                    ch = s.SerializeToString()

                    Dim val1 As String
                    Dim val2 As String
                    Dim nlen As Long = Len(ch) - (posdeb)

                    coord = Mid(ch, posdeb + 1, nlen)


                    val1 = CStr(sfsc.CellValue(0, imarchrec))

                    val2 = CStr(sfsc.CellValue(-1, imarchrec))


                    tab1ics(qj) = val2
                    tab10cs(1, qj) = val1

                    Dim separ As Char = "|"
                    Dim part() = coord.Split(separ)

                    Dim Nbre_point As Double
                    Nbre_point = (part.Length - 1) / 2

                    tab10cs(2, qj) = Nbre_point

                    Dim vas As Integer = 0
                    For kml = 3 To 2 + Nbre_point * 2

                        tab10cs(kml, qj) = part(vas)
                        vas += 1

                    Next
                    qj += 1
                Next

                ReDim indobcs(cellindex2, qj)
                ReDim Interpol1cs(cellindex2, qj)

                pos = 0

                For idx = 0 To qj - 1
                    indobcs(2, pos) = tab10cs(2, idx)
                    For kmli = 3 To 2 + indobcs(2, pos) * 2

                        indobcs(kmli, pos) = tab10cs(kmli, idx)

                    Next

                    pos += 1
                Next
                i = 0
                If sfsc.NumShapes > 0 Then

                    ReDim transfert(cellindex2, pos)
                    ' interpol is called again with the same weights and base landmarks. Only row
                    ' 2 and the coordinates of its result are kept.
                    transfert = interpol(X_back, Y_back, tab1acp, indobcs, G_p, pos, cellindex2, CStr(i))
                    Dim i2 As Long = 0
                    For i2 = 0 To pos - 1

                        Interpol1cs(2, i2) = transfert(2, i2)
                        For n2 = 3 To CLng(2 + Long.Parse(transfert(2, i2)) * 2)
                            Interpol1cs(n2, i2) = transfert(n2, i2)
                        Next
                    Next
                    transfert = Nothing
                End If

                Dim PolyArray2(pos) As Object
                shapillust2.Close()
                ' The serialized prefix follows sfsc's type: "1;" for points, "3;0;" for
                ' polylines, "5;0;" for polygons. It is followed by 2·count coordinates read from
                ' row 3 onward, so a point at 4, 7 becomes "1;4|7|". Any other shape type gets no
                ' prefix.
                For P = 0 To pos - 1

                    If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POINT Then
                        PolyArray2(P) = "1;"
                    End If

                    If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYLINE Then
                        PolyArray2(P) = "3;0;"
                    End If

                    If sfsc.ShapefileType = MapWinGIS.ShpfileType.SHP_POLYGON Then
                        PolyArray2(P) = "5;0;"
                    End If

                    ' G_p is reused here as the vertex count. The landmark count it held earlier
                    ' is no longer needed once the weights are solved.
                    G_p = Interpol1cs(2, P)
                    For wz = 3 To 3 + G_p * 2 - 1

                        PolyArray2(P) = PolyArray2(P) & Interpol1cs(wz, P) & "|"

                    Next
                Next

                ' shapillust2 is recreated with sfsc's shape type so that the strings built above
                ' parse into shapes of that type.
                shapillust2.CreateNewWithShapeID("", sfsc.ShapefileType)
                For idshp As Long = 0 To pos - 1
                    Dim targetShp As New MapWinGIS.Shape()

                    targetShp.CreateFromString(CStr(PolyArray2(idshp)))

                    shapillust2.EditInsertShape(targetShp, idshp)
                Next


                AxMap2.AddLayer(shapillust2, True)
            End If

            '************************************************************************

            If LN = "FR" Then
                ' And binds tighter than Or, so the test reads: (name ends in Images_EM.shp And a
                ' selection exists And Interfacex = 2) Or selshapefile3 has a selection Or
                ' selshapefile2 has one. When it holds, the title shows field 1 of sfACP_P at
                ' idview; otherwise it shows the two scores used above.
                If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                    Me.Text = "Approximation par le modèle ACP / code image : " + sfACP_P.CellValue(1, idview).ToString
                Else
                    Me.Text = "Approximation par le modèle ACP / x : " + CStr(scorexb) + " / y : " + CStr(scoreyb)
                End If
            Else
                ' The English branch tests for a name ending in Images_MS.shp instead of
                ' Images_EM.shp.
                If Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
                    Me.Text = "Approximation by the PCA model / image code : " + sfACP_P.CellValue(1, idview).ToString
                Else
                    Me.Text = "Approximation by the PCA model / x : " + CStr(scorexb) + " / y : " + CStr(scoreyb)
                End If

            End If
            AxMap2.ZoomToMaxExtents()

            Principal.Cursor = Cursors.Default

            ' The large intermediate arrays are released once the layers are on the map.
            interpol1cs = Nothing
            tab10cs = Nothing
            tab1ics = Nothing

            delta2 = Nothing

            dist2 = Nothing

            delta = Nothing

            indobcs = Nothing
            X_back = Nothing
            Y_back = Nothing
            Call axmap1coul()

            ' If none of the three selection shapefiles holds any shape, the layers just built are
            ' removed, leaving AxMap2 empty.
            If selshapefile.NumShapes = 0 And selshapefile2.NumShapes = 0 And selshapefile3.NumShapes = 0 Then
                AxMap2.RemoveAllLayers()
                AxMap2.Update()
                AxMap2.Refresh()
            End If
            Principal.Cursor = Cursors.Default

        End If


        ' Runs whether or not shapes2 was set, so the map is redrawn and Principal's cursor is
        ' reset on both paths.
        AxMap2.Update()
        AxMap2.Refresh()
        Principal.Cursor = Cursors.Default


    End Sub

End Class
