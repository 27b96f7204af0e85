''' <summary>
''' Averages the positions of adjusted image points that share a value in a chosen attribute field,
''' and writes one averaged point per value to a new point shapefile. On load, the combo box is
''' filled with the field names of the project's adjusted point shapefile, so a combo index is also
''' a field index, and it is stored in moyindex when the selection changes. The export button
''' reopens that shapefile and reads each point's code and coordinates into a table. In the
''' selected-points mode, it first drops points whose image is not selected in activshapefile. It
''' then groups equal codes, averages them, and writes the result to a file the user names.
''' </summary>
Public Class Exporter_une_moyenne

    Private Sub Exporter_une_moyenne_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'The main form is the owner of the dialog
        Me.Owner = Principal

        ' The branch on LN picks French or English captions. The same test later picks the folder
        ' and file name of the point shapefile and the names of the output fields.
        If LN = "FR" Then
            Me.Text = "Exporter une moyenne"
            Me.GroupBox1.Text = "Appliquer la moyenne :"
            Me.RadioButton1.Text = "Sur tous les points"
            Me.RadioButton2.Text = "Sur les points sélectionnés"
            Me.Label1.Text = "Agréger sur le champ (code des points) :"
            Me.Button1.Text = "Exporter"
            Me.Button2.Text = "Annuler"
        Else
            Me.Text = "Export an average"
            Me.GroupBox1.Text = "Apply the average:"
            Me.RadioButton1.Text = "On all points"
            Me.RadioButton2.Text = "On the selected points"
            Me.Label1.Text = "Aggregate on the field (code of the points):"
            Me.Button1.Text = "Export"
            Me.Button2.Text = "Cancel"
        End If

        ' RadioButton1 is checked first, then the selection count of activshapefile decides. Any
        ' selected shape preselects the selected-points mode; otherwise all points are used.
        RadioButton1.Checked = True
        Me.ComboBox1.Items.Clear()

        If activshapefile.NumSelected > 0 Then
            RadioButton2.Checked = True
        Else
            RadioButton1.Checked = True
        End If

        ' The shapefile is opened only to read its field list, then closed. Names are added in
        ' field order, so ComboBox1.SelectedIndex equals the field index later used as moyindex.
        Dim pointshapefile As New MapWinGIS.Shapefile

        If LN = "FR" Then
            pointshapefile.Open(PathPROJET & "\Images ajustées\Points_images_AJ.shp")
        Else
            pointshapefile.Open(PathPROJET & "\Adjusted images\Image_points_AJ.shp")
        End If

        For i = 0 To pointshapefile.NumFields - 1
            Dim nom As String = pointshapefile.Field(i).Name
            Me.ComboBox1.Items.Add(nom)
        Next
        pointshapefile.Close()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' Reopens the same path as Load, so the field index taken from the combo box still
        ' matches. The Finally block closes it even when reading or writing throws.
        Dim pointshapefile As New MapWinGIS.Shapefile

        If LN = "FR" Then
            pointshapefile.Open(PathPROJET & "\Images ajustées\Points_images_AJ.shp")
        Else
            pointshapefile.Open(PathPROJET & "\Adjusted images\Image_points_AJ.shp")
        End If

        Dim tablepointsglobal As Double(,), parcours As Long, tableglob As String(), idglob As Long
        Dim tableaumoy As Double(,), maxlength As Long, maxip As Long, maxig As Long, jj As Integer, ligneglob As Long, ipappoint As Integer
        Dim x, y As Double, nb, cpt As Long, i As Integer

        Try
        If RadioButton1.Checked = True Then
            ' Row 0 holds the grouping code read from field moyindex, and rows 1 and 2 hold the x
            ' and y of the shape. With zero shapes, the upper bound -1 gives empty arrays, and
            ' nothing is grouped or written.
            ReDim tablepointsglobal(2, pointshapefile.NumShapes - 1)
            parcours = 0
            For i = 0 To pointshapefile.NumShapes - 1
                tablepointsglobal(0, i) = pointshapefile.CellValue(moyindex, i)
                Dim couchepointglob As MapWinGIS.Shape = pointshapefile.Shape(i)
                ' Coordinates come from the serialized shape text. Everything after the last ";"
                ' is split on "|", and the first two pieces become x and y. For example, a tail of
                ' ";12.5|40.2" gives coordb "12.5|40.2", so x = 12.5 and y = 40.2. With no ";",
                ' InStrRev returns 0 and the whole string is split.
                posdebb = InStrRev(couchepointglob.SerializeToString, ";")
                chb = couchepointglob.SerializeToString
                maxlength = Len(chb) - posdebb
                coordb = Mid(chb, posdebb + 1, maxlength)
                tableglob = coordb.Split("|")
                tablepointsglobal(1, i) = tableglob(0)
                tablepointsglobal(2, i) = tableglob(1)
                parcours = parcours + 1
            Next i

            ' tableaumoy has one column per shape, which is the most groups there can be.
            ' ligneglob counts the columns actually filled.
            ReDim tableaumoy(2, pointshapefile.NumShapes - 1)
            idglob = 0
            ligneglob = 0

            ' Each pass takes the code of the next unused row, sums every row with that code (the
            ' row itself included), marks those rows -1 so later passes skip them, and stores the
            ' mean. For example, codes 3, 5, 3 with x 10, 20, 30 give code 3 → (10+30)/2 = 20 and
            ' code 5 → 20, with ligneglob = 2. The starting row always matches itself, so idglob
            ' is at least 1. Because -1 marks used rows, points whose code is already -1 are never
            ' averaged.
            For maxig = 0 To parcours - 1
                ipappoint = tablepointsglobal(0, maxig)
                idglob = 0
                If ipappoint <> -1 Then
                    x = 0
                    y = 0
                    For maxip = 0 To parcours - 1
                        If tablepointsglobal(0, maxip) = ipappoint Then
                            x = x + tablepointsglobal(1, maxip)
                            y = y + tablepointsglobal(2, maxip)
                            tablepointsglobal(0, maxip) = -1
                            idglob = idglob + 1
                        End If
                    Next
                    tablepointsglobal(0, maxig) = -1
                    tableaumoy(0, ligneglob) = ipappoint
                    tableaumoy(1, ligneglob) = x / idglob
                    tableaumoy(2, ligneglob) = y / idglob
                    ligneglob = ligneglob + 1
                End If

            Next

            '----------------------------------- EXPORT DES points moyens --------------------------------
            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' The chosen name is used as a base to which each extension is appended. Any
                ' existing file with that base and extension is deleted before CreateNew, so no
                ' file from an earlier export with the same base name remains beside the new set.
                outputpath = SaveFileDialog1.FileName

                '--------------------------------------- Création d'un nouveau shapefile -------------------------------
                Dim nouveauCDP As New MapWinGIS.Shapefile

                Dim fileshp As String = outputpath & ".shp"
                Dim filedbf As String = outputpath & ".dbf"
                Dim fileshx As String = outputpath & ".shx"
                Dim filemwd As String = outputpath & ".mwd"
                Dim filemwx As String = outputpath & ".mwx"
                Dim fileprj As String = outputpath & ".prj"

                'On supprime les fichiers s'il y en a avant de créer de nouveaux
                If IO.File.Exists(fileshp) Then
                    System.IO.File.Delete(fileshp)
                End If

                If IO.File.Exists(filedbf) Then
                    System.IO.File.Delete(filedbf)
                End If

                If IO.File.Exists(fileshx) Then
                    System.IO.File.Delete(fileshx)
                End If

                If IO.File.Exists(filemwd) Then
                    System.IO.File.Delete(filemwd)
                End If

                If IO.File.Exists(filemwx) Then
                    System.IO.File.Delete(filemwx)
                End If

                If IO.File.Exists(fileprj) Then
                    System.IO.File.Delete(fileprj)
                End If

                '----------------------------------- Création de la shapefile de points ------------------------------------
                nouveauCDP.CreateNew(fileshp, MapWinGIS.ShpfileType.SHP_POINT)
                nouveauCDP.StartEditingShapes(True)
                nouveauCDP.StartEditingTable()

                Dim champ As New MapWinGIS.Field
                Dim champ_id As New MapWinGIS.Field

                champ.Type = MapWinGIS.FieldType.INTEGER_FIELD
                If LN = "FR" Then
                    champ.Name = "CODE_POINT"
                Else
                    champ.Name = "POINT_CODE"
                End If

                champ_id.Type = MapWinGIS.FieldType.INTEGER_FIELD
                If LN = "FR" Then
                    champ_id.Name = "CODE_IMAGE"
                Else
                    champ_id.Name = "IMAGE_CODE"
                End If

                ' Both fields are inserted at the index held in fieldIdx_d. The image field goes
                ' first and the point field second. The cell writes below treat field 0 as the
                ' point code and field 1 as the image code.
                Dim fieldIdx_d As Integer
                nouveauCDP.EditInsertField(champ_id, fieldIdx_d)
                nouveauCDP.EditInsertField(champ, fieldIdx_d)

                ' Each averaged entry becomes one point shape at index j. Its image code cell is
                ' set to 0, and its point code cell gets the group's code, stored in an integer
                ' field.
                For j = 0 To ligneglob - 1

                    Dim composantedepoint As New MapWinGIS.Shape
                    composantedepoint.ShapeType = MapWinGIS.ShpfileType.SHP_POINT
                    Dim point As New MapWinGIS.Point
                    point.x = tableaumoy(1, j)
                    point.y = tableaumoy(2, j)
                    composantedepoint.InsertPoint(point, 0)
                    nouveauCDP.EditInsertShape(composantedepoint, j)
                    nouveauCDP.EditCellValue(1, j, 0)
                    nouveauCDP.EditCellValue(0, j, tableaumoy(0, j))
                Next j
                nouveauCDP.StopEditingTable()
                nouveauCDP.StopEditingShapes(True, True)
                nouveauCDP.Close()

            End If
            '---------------------------------------------------------------------------------------------------
        Else

            ' tableaullmoy gets a fourth row: the value of field 1 of each point. It is compared
            ' later with the image id of the shapes in activshapefile. idglob counts the rows
            ' read, which equals NumShapes.
            Dim tableaullmoy As Double(,), nrow As Long, tableaumoygl As Double(,)

            ReDim tableaullmoy(3, pointshapefile.NumShapes - 1)
            idglob = 0

            For jj = 0 To pointshapefile.NumShapes - 1
                tableaullmoy(0, jj) = pointshapefile.CellValue(moyindex, jj)
                Dim rr As MapWinGIS.Shape = pointshapefile.Shape(jj)
                posdebb = InStrRev(rr.SerializeToString, ";")
                chb = rr.SerializeToString
                maxlength = Len(chb) - posdebb
                coordb = Mid(chb, posdebb + 1, maxlength)

                tableglob = coordb.Split("|")

                tableaullmoy(1, jj) = tableglob(0)
                tableaullmoy(2, jj) = tableglob(1)
                tableaullmoy(3, jj) = pointshapefile.CellValue(1, jj)

                idglob = idglob + 1
            Next

            ReDim tableaumoygl(2, pointshapefile.NumShapes - 1)

            Dim somoyglx, somoygly As Double, idpoints As Object, nbpoints As Long, id_image As Integer, idshapefile As Object
            nrow = 0
            nb = activshapefile.NumSelected
            nbpoints = selshapefile.NumSelected

            ' Looks for the image id field under either of two names. If both exist, the later one
            ' wins. If neither exists, id_image stays 0 and field 0 is read.
            For kk = 0 To activshapefile.NumFields - 1
                If activshapefile.Field(kk).Name = "ID_Image" Or activshapefile.Field(kk).Name = "Image_ID" Then
                    id_image = kk
                End If
            Next

            ' For each unselected shape of activshapefile, every point whose row 3 equals that
            ' shape's image id gets code -1, so the grouping below skips it. For example, with
            ' image 7 selected and image 8 not, the points of image 8 are dropped. Points whose
            ' image id matches no shape keep their code.
            For h = 0 To activshapefile.NumShapes - 1
                idshapefile = activshapefile.CellValue(id_image, h)
                If activshapefile.ShapeSelected(h) = False Then
                    For kk = 0 To idglob - 1
                        If tableaullmoy(3, kk) = idshapefile Then
                            tableaullmoy(0, kk) = -1
                        End If
                    Next
                End If
            Next

            ' Uses the same grouping as the all-points mode, but over the filtered table. Results
            ' go into tableaumoygl, counted by nrow, and the starting row again guarantees
            ' idpoints is at least 1.
            For maxig = 0 To idglob - 1
                ipappoint = tableaullmoy(0, maxig)
                idpoints = 0
                If ipappoint <> -1 Then
                    somoyglx = 0
                    somoygly = 0
                    idpoints = 0
                    For cpt = 0 To idglob - 1

                        If tableaullmoy(0, cpt) = ipappoint Then
                            somoyglx = somoyglx + tableaullmoy(1, cpt)
                            somoygly = somoygly + tableaullmoy(2, cpt)
                            idshapefile = tableaullmoy(3, cpt)
                            tableaullmoy(0, cpt) = -1
                            idpoints = idpoints + 1

                        End If
                    Next
                    tableaullmoy(0, maxig) = -1
                    tableaumoygl(0, nrow) = ipappoint
                    tableaumoygl(1, nrow) = somoyglx / idpoints
                    tableaumoygl(2, nrow) = somoygly / idpoints
                    nrow = nrow + 1
                End If

            Next

            '----------------------------------- EXPORT DES points moyens --------------------------------

            If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Follows the same output steps as the all-points mode. Files with the base name
                ' are removed, and a point shapefile is created with the point code at field 0 and
                ' the image code at field 1. Each averaged entry is written with image code 0.
                outputpath = SaveFileDialog1.FileName

                '--------------------------------------- Création d'un nouveau shapefile -------------------------------
                Dim nouvpoints As New MapWinGIS.Shapefile

                Dim fileshp As String = outputpath & ".shp"
                Dim filedbf As String = outputpath & ".dbf"
                Dim fileshx As String = outputpath & ".shx"
                Dim filemwd As String = outputpath & ".mwd"
                Dim filemwx As String = outputpath & ".mwx"
                Dim fileprj As String = outputpath & ".prj"

                'On supprime les fichiers s'il y en a avant de créer de nouveaux
                If IO.File.Exists(fileshp) Then
                    System.IO.File.Delete(fileshp)
                End If

                If IO.File.Exists(filedbf) Then
                    System.IO.File.Delete(filedbf)
                End If

                If IO.File.Exists(fileshx) Then
                    System.IO.File.Delete(fileshx)
                End If

                If IO.File.Exists(filemwd) Then
                    System.IO.File.Delete(filemwd)
                End If

                If IO.File.Exists(filemwx) Then
                    System.IO.File.Delete(filemwx)
                End If

                If IO.File.Exists(fileprj) Then
                    System.IO.File.Delete(fileprj)
                End If

                '----------------------------------- Création de la shapefile de points ------------------------------------
                nouvpoints.CreateNew(fileshp, MapWinGIS.ShpfileType.SHP_POINT)
                nouvpoints.StartEditingShapes(True)
                nouvpoints.StartEditingTable()

                Dim champ1 As New MapWinGIS.Field
                Dim champ2 As New MapWinGIS.Field

                champ1.Type = MapWinGIS.FieldType.INTEGER_FIELD
                If LN = "FR" Then
                    champ1.Name = "CODE_POINT"
                    champ2.Type = MapWinGIS.FieldType.INTEGER_FIELD
                    champ2.Name = "CODE_IMAGE"
                Else
                    champ1.Name = "POINT_CODE"
                    champ2.Type = MapWinGIS.FieldType.INTEGER_FIELD
                    champ2.Name = "IMAGE_CODE"
                End If

                Dim fieldIdx_d As Integer
                nouvpoints.EditInsertField(champ2, fieldIdx_d)
                nouvpoints.EditInsertField(champ1, fieldIdx_d)

                For j = 0 To nrow - 1

                    Dim composantedepoint As New MapWinGIS.Shape
                    composantedepoint.ShapeType = MapWinGIS.ShpfileType.SHP_POINT
                    Dim point As New MapWinGIS.Point
                    point.x = tableaumoygl(1, j)
                    point.y = tableaumoygl(2, j)
                    composantedepoint.InsertPoint(point, 0)
                    nouvpoints.EditInsertShape(composantedepoint, j)
                    nouvpoints.EditCellValue(1, j, 0)
                    nouvpoints.EditCellValue(0, j, tableaumoygl(0, j))

                Next j
                nouvpoints.StopEditingTable()
                nouvpoints.StopEditingShapes(True, True)
                nouvpoints.Close()
            End If
        End If
        Finally
            ' Closes the source shapefile on every exit, including exceptions. Me.Close below runs
            ' after an export or a cancelled save dialog, but not when an exception leaves the
            ' method.
            pointshapefile.Close()
        End Try

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes the dialog without reading or writing any shapefile.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The combo box lists fields in index order, so the selected index is the field index read
        ' from the point shapefile on export.
        moyindex = Me.ComboBox1.SelectedIndex
    End Sub

    Private Sub Exporter_une_moyenne_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub
End Class
