' Handles the start button of the loading form. It checks the chosen inputs, clears the legends of
' the maps used by the current mode (Interfacex 1, 2 or 3), and creates the project subfolders
' with French or English names according to LN. It then copies the image point, reference,
' illustration and geographic shapefiles into the project folder. The image point file sfp is
' reopened, validated and given an ID block field; in modes 2 and 3 it is also sorted by point
' code inside each image block and rewritten. Link shapefiles are matched against the selected
' image's points and written out as text files. Much shared state is read and written here (sfp,
' sfpb, the field indexes, the tablist arrays, PathPROJET), and several steps depend on earlier
' ones, such as field indexes being found again after each ID field insertion.
Imports MapWinGIS
Imports MapWinGeoProc
Imports MapWinInterfaces
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

Partial Public Class Chargement
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every check ends with Exit Sub, but the checks placed after the folders and copies are made
    ''' stop only after that work is done, so a rejection there leaves those files in the project
    ''' folder.
    ''' </summary>
    Private Sub Button3_Click_1(sender As System.Object, e As System.EventArgs) Handles Button3.Click


        ' With RadioButton1 checked, a reference file path in PathPOINTb is required. Every
        ' message in this handler is in French when LN is "FR" and in English for any other value.
        If RadioButton1.Checked = True And PathPOINTb.Text = "" Then
            If LN = "FR" Then
                MsgBox("Le fichier de la référence externe est manquant", , )
            Else
                MsgBox("The external reference file is missing", , )
            End If
            Exit Sub
        Else
        End If

        ' In mode 1, a missing reference field name in fieldpointb ends the handler without a
        ' message. The other branches stop on a missing image point path, on a missing reference
        ' path in mode 1, or on link files listed in ListBox3 with RadioButton3 checked but no
        ' template chosen in ComboBox3.
        If fieldpointb = Nothing And Interfacex = 1 Then
            Exit Sub
        ElseIf PathPOINT.Text = "" Then
            If LN = "FR" Then
                MsgBox("Un fichier de points Images est nécéssaire aux calculs", , )
            Else
                MsgBox("An Images point file is necessary for calculations", , )
            End If
            Exit Sub
        ElseIf (PathPOINTb.Text = "" And Interfacex = 1) Then
            If LN = "FR" Then
                MsgBox("Un fichier de points de référence est nécéssaire aux calculs", , )
            Else
                MsgBox("A reference point file is necessary for calculations", , )
            End If
            Exit Sub
        ElseIf (ListBox3.Items.Count > 0) And (ComboBox3.SelectedIndex = -1) And RadioButton3.Checked = True Then
            If LN = "FR" Then
                MsgBox("Une image modèle doit être choisie", , )
            Else
                MsgBox("A template image must be chosen", , )
            End If
            Exit Sub
        Else
        End If

        ' sfp must already hold the image point file here. Its first field is taken as the point
        ' code field and its second as the image code field. These names are looked up again by
        ' name after the file is reopened and after the ID field shifts the columns.
        fieldpoint = sfp.Field(0).Name
        fieldpointID = 0
        fieldpoint_I = sfp.Field(1).Name
        fieldpointID_I = 1

        ' When neither link files (ListBox3) nor illustration files (ListBox1) are listed, the
        ' user must confirm before going on; any answer other than Yes cancels.
        If (ListBox3.Items.Count = 0) And (ListBox1.Items.Count = 0) Then
            If LN = "FR" Then
                Dim Message7, Default7
                Message7 = "Aucun fichier supplémentaire. Seule une grille sera déformée par les traitements. Continuer ?"  ' Définit le message.
                Default7 = 308 ' Définit une valeur par défaut.
                If MsgBox(Message7, Default7) = MsgBoxResult.Yes Then
                Else
                    Exit Sub
                End If
            Else
                Dim Message7, Default7
                Message7 = "No additional files. Only one grid will be distorted by the treatments. Continue ?"  ' Définit le message.
                Default7 = 308 ' Définit une valeur par défaut.
                If MsgBox(Message7, Default7) = MsgBoxResult.Yes Then
                Else
                    Exit Sub
                End If
            End If

        End If

        ' Mode 2 only: the scans folder under PathPROJET, named according to LN, is checked for
        ' existence, and its absence asks for confirmation.
        If Interfacex = 2 Then
            If LN = "FR" Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Numérisations") Then
                    Dim Message7, Default7
                    Message7 = "Aucun fichier scanné détecté. Continuer ?"  ' Définit le message.
                    Default7 = 308 ' Définit une valeur par défaut.
                    If MsgBox(Message7, Default7) = MsgBoxResult.Yes Then
                    Else
                        Exit Sub
                    End If
                End If
            Else
                If Not System.IO.Directory.Exists(PathPROJET & "\Scans") Then
                    Dim Message7, Default7
                    Message7 = "No scanned files detected. Continue?"  ' Définit le message.
                    Default7 = 308 ' Définit une valeur par défaut.
                    If MsgBox(Message7, Default7) = MsgBoxResult.Yes Then
                    Else
                        Exit Sub
                    End If
                End If

            End If
        End If

        ' Layers are removed from the last position down to 0, so each removal does not shift
        ' positions still to be visited. The handle is taken from AxMap1, the map that Legend1 is
        ' bound to further down.
        Dim ilayer1 As Integer
        For ilayer1 = (Contrôle.Legend1.Layers.Count - 1) To (0) Step -1
            Dim ihandle As Integer = Principal.AxMap1.LayerHandle(ilayer1)
            Contrôle.Legend1.Layers.Remove(ihandle)
        Next

        If RadioButton1.Checked = True And CheckBox2.Checked = False Then
            ' TabPage2 of TestEspaceTangent2 is hidden when RadioButton1 is checked and CheckBox2
            ' is not, which is the opposite CheckBox2 setting from the one that later turns on
            ' coordinate rescaling.
            TestEspaceTangent2.TabPage2.Hide()
        End If
        Principal.AxMap1.Refresh()
        Principal.AxMap1.Update()
        Contrôle.Legend1.Refresh()
        Contrôle.Legend1.Update()

        ' Map 2 and its legend are cleared in modes 2 and 3, and map 3 only in mode 3; mode 1
        ' touches map 1 alone.
        If Interfacex = 2 Or Interfacex = 3 Then
            Dim ilayer2 As Integer
            For ilayer2 = (Contrôle.Legend2.Layers.Count - 1) To (0) Step -1
                Dim ihandle As Integer = Principal.AxMap2.LayerHandle(ilayer2)
                Contrôle.Legend2.Layers.Remove(ihandle)
            Next
            Principal.AxMap2.Refresh()
            Principal.AxMap2.Update()
            Contrôle.Legend2.Refresh()
            Contrôle.Legend2.Update()
        End If

        If Interfacex = 3 Then
            Dim ilayer3 As Integer
            For ilayer3 = (Contrôle.Legend3.Layers.Count - 1) To (0) Step -1
                Dim ihandle As Integer = Principal.AxMap3.LayerHandle(ilayer3)
                Contrôle.Legend3.Layers.Remove(ihandle)
            Next
            Principal.AxMap3.Refresh()
            Principal.AxMap3.Update()
            Contrôle.Legend3.Refresh()
            Contrôle.Legend3.Update()
        End If

        ' Subfolders are created only when missing, so rerunning on an existing project keeps
        ' their content. Every later save path uses the folder names of the same language, so LN
        ' must stay unchanged through the rest of the handler. Modes 1 to 3 get the common set,
        ' modes 2 and 3 add axes and link folders, and mode 3 adds location and geographic data
        ' folders; any other Interfacex value creates none.
        If LN = "FR" Then

            If Interfacex = 1 Or Interfacex = 2 Or Interfacex = 3 Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Images ajustées") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Images ajustées")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Vecteurs de déplacement") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Vecteurs de déplacement")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Grilles") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Grilles")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Illustrations") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Illustrations")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Références") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Références")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Images") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Images")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Données interpolées") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Données interpolées")
                End If
            End If
            If Interfacex = 2 Or Interfacex = 3 Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Axes") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Axes")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Liaisons") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Liaisons")
                End If
            End If
            If Interfacex = 3 Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Localisation") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Localisation")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Données géographiques") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Données géographiques")
                End If
            End If
        Else
            If Interfacex = 1 Or Interfacex = 2 Or Interfacex = 3 Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Adjusted images") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Adjusted images")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Displacement vectors") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Displacement vectors")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Grids") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Grids")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Background") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Background")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\References") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\References")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Images") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Images")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Interpolated data") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Interpolated data")
                End If
            End If
            If Interfacex = 2 Or Interfacex = 3 Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Axes") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Axes")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Links") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Links")
                End If
            End If
            If Interfacex = 3 Then
                If Not System.IO.Directory.Exists(PathPROJET & "\Location") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Location")
                End If
                If Not System.IO.Directory.Exists(PathPROJET & "\Geographic data") Then
                    System.IO.Directory.CreateDirectory(PathPROJET & "\Geographic data")
                End If
            End If


        End If

        If PathPOINT.Text = "" Then
            If LN = "FR" Then
                MsgBox("Un fichier de points Images est nécéssaire aux calculs", , )
            Else
                MsgBox("An Images point file is necessary for calculations", , )
            End If
            Exit Sub
        End If

        Dim indexp As Integer

        indexp = chemimg.LastIndexOf("\")

        ' Both point files are reloaded from the paths in the text boxes, so the rest of the
        ' handler works on their content on disk. The field names captured above are now resolved
        ' to indexes in the reloaded files.
        sfp.Close()
        sfp.Open(PathPOINT.Text)
        sfpb.Close()
        sfpb.Open(PathPOINTb.Text)


        Dim id As Integer
        ' If the image code name is absent, fieldpointID_I keeps its earlier value 1; when a name
        ' occurs more than once, the last match wins.
        For id = (0) To (sfp.NumFields - 1)
            If sfp.Field(id).Name = fieldpoint_I Then
                fieldpointID_I = id
            End If
        Next

        Dim id_p As Integer
        ' The same lookup is done for the reference field name fieldpointb in sfpb; fieldpointIDb
        ' keeps its previous value if no field matches.
        For id_p = (0) To (sfpb.NumFields - 1)
            If sfpb.Field(id_p).Name = fieldpointb Then
                fieldpointIDb = id_p
            End If
        Next

        ' Mode 1 runs three checks over all rows. Point codes in column 0 must be unique, columns
        ' 0 and 1 must hold a value in every row, and every row must carry the image code of row
        ' 0, because mode 1 handles a single image.
        If Interfacex = 1 Then
            Dim idsfp As Integer
            Dim idsfpb2, idsfp1, idsfp2, idsfpb As Integer
            For idsfp = (0) To (sfp.NumShapes - 1)
                Dim laliais1 As Integer
                ' Each code is compared with every later code, so the work grows with the square
                ' of the point count; the first duplicate found stops the handler.
                laliais1 = sfp.CellValue(0, idsfp)
                For idsfpb2 = (idsfp + 1) To (sfp.NumShapes - 1)
                    If sfp.CellValue(0, idsfpb2) = laliais1 Then
                        If LN = "FR" Then
                            MsgBox("Doublon détecté dans les codes des points images.", , )
                        Else
                            MsgBox("Duplicate detected in image point codes.", , )
                        End If
                        Exit Sub
                    End If
                Next
            Next
            For idsfp1 = (0) To (sfp.NumShapes - 1)
                If (sfp.CellValue(1, idsfp1) = Nothing) Or (sfp.CellValue(0, idsfp1) = Nothing) Then
                    If LN = "FR" Then
                        MsgBox("Une donnée est absente dans le fichier des points images.", , )
                    Else
                        MsgBox("A data is missing in the image points file.", , )
                    End If
                    Exit Sub
                End If
            Next
            Dim laliais As Integer
            laliais = sfp.CellValue(1, 0)
            For idsfp2 = (0) To (sfp.NumShapes - 1)
                If sfp.CellValue(1, idsfp2) <> laliais Then
                    If LN = "FR" Then
                        MsgBox("Le code image doit être identique pour tous les points.", , )
                    Else
                        MsgBox("The image code must be the same for all points.", , )
                    End If
                    Exit Sub
                End If
            Next
        End If
        ' imageliais holds the selected image code as text. It is compared with CStr of the image
        ' field below, and in the link step it is parsed with Integer.Parse, which throws unless
        ' it is integer text.
        imageliais = memolist
        Dim Countliais0 As Integer

        ' Countliais0 counts the leading run of rows that share row 0's image code. Example: codes
        ' 5,5,5,7 give two increments before rows 2 and 3 differ, and the final +1 makes 3.
        ' tabliais0 uses that value as its upper bound, so it has Countliais0+1 rows of three
        ' columns: point code, x and y.
        Countliais0 = 0
        Dim count, y As Long
        For y = (0) To (sfp.NumShapes - 1)
            If sfp.CellValue(fieldpointID_I, count) <> sfp.CellValue(fieldpointID_I, (count + 1)) Then
                Exit For
            Else
                count = count + 1
                Countliais0 = Countliais0 + 1
            End If
        Next
        Countliais0 = Countliais0 + 1
        ReDim tabliais0(Countliais0, 2)
        Dim z As Integer
        z = 0

        Dim idglobal As Integer
        ' Rows of the selected image are copied into tabliais0, and z ends as the number of rows
        ' stored, which bounds the searches below. Coordinates come from the serialized shape
        ' text: the part after its last ';' is split on '|'. For a text such as 1;12.5|30.2|, the
        ' same form this handler builds later for CreateFromString, x is 12.5 and y is 30.2, with
        ' an empty trailing item.
        For idglobal = (0) To (sfp.NumShapes - 1)
            Dim mshape As Shape
            mshape = sfp.Shape(idglobal)
            Dim idpoint As Long
            idpoint = mshape.numPoints
            If CStr(sfp.CellValue(fieldpointID_I, idglobal)) = imageliais Then
                tabliais0(z, 0) = sfp.CellValue(fieldpointID, idglobal)
                Dim posdeb As Integer
                posdeb = InStrRev(mshape.SerializeToString(), ";")
                Dim chx = mshape.SerializeToString()
                Dim lon As Long
                lon = Len(chx) - posdeb
                coord = Mid(chx, posdeb + 1, lon)
                Dim tabcoordx() As String
                tabcoordx = coord.Split("|")
                tabliais0(z, 1) = tabcoordx(0)
                tabliais0(z, 2) = tabcoordx(1)
                z = z + 1
            End If
        Next

        ' tablist3 receives the link file paths and nbtablist3 their count. tablist3 is used again
        ' at the end to match map layers by file path.
        Dim counterlist3 As Integer
        For counterlist3 = (0) To (ListBox3.Items.Count - 1)
            tablist3(counterlist3) = ListBox3.Items(counterlist3).ToString
        Next

        nbtablist3 = ListBox3.Items.Count

        Dim justch, nomliaison As String
        justch = ""

        ' A text file liaison<j>.txt or link<j>.txt is written to the project folder for each link
        ' shapefile. It has one line per shape: the shape's vertex count and ';', then the codes
        ' of the selected image's points found at its vertices, each followed by ';'.
        If nbtablist3 > 0 Then
            Dim nbenr3, j As Integer
            Dim nbpt As Integer
            Dim nbptx As Double
            nbptot = 0
            nblignetot = 0
            For j = (0) To (nbtablist3 - 1)
                ' A new ShapefileClass is opened for each list entry, and the output name uses the
                ' index j, so the j-th entry of ListBox3 always maps to the j-th text file.
                Dim sf As New ShapefileClass
                sf.Open(tablist3(j))
                Dim str As String
                If LN = "FR" Then
                    str = PathPROJET & "\liaison" & j.ToString & ".txt"
                Else
                    str = PathPROJET & "\link" & j.ToString & ".txt"
                End If
                Dim maxcolpt As Long
                maxcolpt = 0
                Dim idsf As Integer
                If sf.NumShapes > 0 Then

                    Dim idquick As Integer
                    For idquick = (0) To (sf.NumShapes - 1)
                        ' QuickPoints returns the vertex count of shape idquick through nbpt, and
                        ' maxcolpt keeps the largest. maxcolpt then becomes a column count of two
                        ' per vertex plus two, which matches strtabcoordnumpt's shape type and
                        ' count columns.
                        sf.QuickPoints(idquick, nbpt)

                        If nbpt > maxcolpt Then
                            maxcolpt = nbpt
                        End If
                    Next
                End If

                maxcolpt = maxcolpt * 2 + 2

                ' nblignetot keeps the largest number of shapes over all link files processed so
                ' far.
                If sf.NumShapes > nblignetot Then
                    nblignetot = sf.NumShapes
                End If

                Dim strtabcoordnumpt(sf.NumShapes, maxcolpt) As String
                ' Integer.Parse requires imageliais to be integer text. An exception here leaves
                ' the handler after the folders have been created.
                Dim imagewsld = Integer.Parse(imageliais)
                Dim idsliais2 As Integer
                idsliais2 = 0
                Dim nbenrliais2 As Double
                Dim tablenr2, idhl, idpl As Integer
                Dim lon As Integer
                For idhl = (0) To (sf.NumShapes - 1)
                    s = sf.Shape(idhl)
                    posdeb = InStrRev(s.SerializeToString(), ";")
                    ch = s.SerializeToString()
                    lon = Len(ch) - posdeb
                    coord = Mid(ch, posdeb + 1, lon)
                    strtabcoordnumpt(idsliais2, 0) = s.ShapeType.ToString()
                    tabcoordcs = coord.Split("|")
                    ' The vertex count comes from the split coordinate text, which ends with an
                    ' empty item after its last '|'. A two-vertex line has 4 numbers and so 5
                    ' items, giving (5-1)/2 = 2. nbptot keeps the largest count over all shapes.
                    nbenrliais2 = (tabcoordcs.Length - 1) / 2
                    nbptx = nbenrliais2
                    If (nbenrliais2 > nbptot) Then
                        nbptot = nbenrliais2
                    End If
                    strtabcoordnumpt(idsliais2, 1) = nbenrliais2
                    tablenr2 = 1 + (nbenrliais2 * 2)

                    Dim idligne, compt As Integer
                    idligne = 0
                    ' Each line starts with the shape's vertex count. Example: 3;12;15;9; for a
                    ' three-vertex shape whose vertices match points 12, 15 and 9.
                    justch = justch & CStr(nbenrliais2) & ";"

                    Dim k As Double
                    Dim lav, loa As Double
                    ' Each vertex is rounded to two decimals and compared with every stored point
                    ' of the selected image, also rounded. Each match appends that point's code,
                    ' so a vertex can add no code, one code or several. Example: a vertex at
                    ' 12.3449, 30.2012 matches a point stored as 12.3412, 30.1951, because both
                    ' round to 12.34 and 30.2.
                    For k = (0) To (nbenrliais2 - 1)
                        lav = Math.Round(Double.Parse(tabcoordcs(idligne)), 2)
                        loa = Math.Round(Double.Parse(tabcoordcs(idligne + 1)), 2)
                        For compt = (0) To (z - 1)
                            If (lav = Math.Round(Double.Parse(tabliais0(compt, 1)), 2) And loa = Math.Round(Double.Parse(tabliais0(compt, 2)), 2)) Then
                                justch = justch & tabliais0(compt, 0) & ";"
                            End If
                        Next

                        ' idligne moves through the split items two at a time, x then y.
                        idligne = idligne + 2
                    Next
                    ' When justch still holds only the count and ';', the shape matched nothing.
                    ' Because justch accumulates across shapes, this can only be true for the
                    ' first shape of the file, and it ends the shape loop there.
                    If (justch = CStr(nbenrliais2) & ";") Then
                        Exit For
                    Else
                        justch = justch & vbNewLine

                    End If

                Next
                ' The text is written as UTF-16 through UnicodeEncoding and replaces any earlier
                ' file of the same name.
                Dim encd As New System.Text.UnicodeEncoding
                File.WriteAllText(str, justch, encd)

                If LN = "FR" Then
                    ' The text file is already on disk when this check runs and stops the handler.
                    ' nbptx holds the count of the last shape read, which is the first shape when
                    ' the loop ended early.
                    If (justch = CStr(nbptx) & ";" & vbNewLine) Or (justch = CStr(nbptx) & ";") Then
                        MsgBox("Un fichier de laison n'a pas de point correspondant avec ceux de l'image indiquée.", , )
                        Exit Sub
                    End If
                Else
                    If (justch = CStr(nbptx) & ";" & vbNewLine) Or (justch = CStr(nbptx) & ";") Then
                        MsgBox("A link file has no corresponding points With those In the indicated image.", , )
                        Exit Sub
                    End If

                End If
                ' justch is reset so the next link file starts with empty text, which the
                ' first-shape test above relies on.
                justch = ""

            Next

        End If

        ' The image points are saved into the project's Images folder and reopened from there, so
        ' all the edits below change the copy and not the user's source file.
        Dim nbenr As Integer
        Dim chnomfich As String
        If LN = "FR" Then
            chnomfich = "\Points_images.shp"
            sfp.SaveAs(PathPROJET & "\Images" & chnomfich)
            sfp.Close()
            sfp.Open(PathPROJET & "\Images" & chnomfich)
        Else
            chnomfich = "\Image_points.shp"
            sfp.SaveAs(PathPROJET & "\Images" & chnomfich)
            sfp.Close()
            sfp.Open(PathPROJET & "\Images" & chnomfich)
        End If


        ' Numeric cleanup: in each field with a Type code of 1 or 2, any cell that is neither
        ' above nor below zero, including an empty one, is written as an explicit 0.
        sfp.StartEditingTable()

        Dim inumfield, jnumshape As Integer
        For inumfield = (0) To (sfp.NumFields - 1)
            Dim InFieldFile As MapWinGIS.Field
            InFieldFile = sfp.Field(inumfield)
            If InFieldFile.Type = 2 Or InFieldFile.Type = 1 Then
                For jnumshape = (0) To (sfp.NumShapes) Step +1
                    If sfp.CellValue(inumfield, jnumshape) > 0 Or sfp.CellValue(inumfield, jnumshape) < 0 Then
                    Else
                        sfp.EditCellValue(inumfield, jnumshape, 0)
                    End If
                Next
            Else
            End If

        Next

        ' Only the first field named ID is deleted. A fresh integer ID field is then inserted at
        ' index 0, which shifts every other field one place to the right, so all cached field
        ' indexes are out of date until the lookups below.
        Dim inumfield2 As Integer
        For inumfield2 = (0) To (sfp.NumFields - 1)
            Dim namfield = sfp.Field(inumfield2).Name
            If sfp.Field(inumfield2).Name = "ID" Then
                sfp.EditDeleteField(inumfield2)
                Exit For
            Else
            End If
        Next
        sfp.StartEditingShapes()
        sfp.StartEditingTable()
        Dim fieldID = New MapWinGIS.Field
        fieldID.Name = "ID"
        fieldID.Type = FieldType.INTEGER_FIELD
        Dim ifieldid As Integer
        ifieldid = 0
        sfp.EditInsertField(fieldID, ifieldid)
        sfp.StopEditingShapes(True, True)
        sfp.StopEditingTable()


        Dim c As Integer
        Dim cptvf, cpts, icpti, jcptv, compt2 As Integer
        Dim laliainterf As MapWinGIS.Shape
        Dim cptinterf, counterinterf As Integer
        Dim descchinterf As String
        Dim nomliaistamp As String
        cptvf = 0
        c = 0
        ' After the shift, the point code and image code fields are found again by name. With the
        ' original layout, they move from positions 0 and 1 to positions 1 and 2.
        For inumfield = (0) To (sfp.NumFields - 1)
            If sfp.Field(inumfield).Name = fieldpoint_I Then
                fieldpointID_I = inumfield
            Else
            End If
        Next

        For inumfield = (0) To (sfp.NumFields - 1)
            If sfp.Field(inumfield).Name = fieldpoint Then
                fieldpointID = inumfield
            Else
            End If
        Next


        ' compim counts image blocks. It starts at 1 and grows wherever a row's image code differs
        ' from the next row's, so rows must be grouped by image. nbtripts is the number of points
        ' per image. In mode 1 no counting is done, and the file is treated as one block of all
        ' rows.
        Dim compim, nbtripts, compts, rno, comptvf As Long
        compim = 1
        nbtripts = sfp.NumShapes
        If Interfacex = 2 Or Interfacex = 3 Then
            Dim icompim As Integer
            For icompim = (0) To (sfp.NumShapes - 2)
                Dim valvf = sfp.CellValue(fieldpointID_I, icompim)
                Dim valvfsuiv = sfp.CellValue(fieldpointID_I, (icompim + 1))
                If sfp.CellValue(fieldpointID_I, icompim) <> sfp.CellValue(fieldpointID_I, (icompim + 1)) Then
                    compim = compim + 1
                Else
                End If
            Next
            ' The division gives a Double that is rounded when assigned to a Long; the check below
            ' rejects any count that does not divide evenly.
            nbtripts = sfp.NumShapes / compim
            ' Each image must have nbtripts points: every row has the image code of the first row
            ' of its block.
            For icompim = (0) To (sfp.NumShapes - 1)
                ' Example: codes A,A,A,B,B,B give compim 2 and nbtripts 3, and row 4 is compared
                ' with row 3. Codes A,A,B,B,B,B also give two blocks of 3, but row 2 (B) is
                ' compared with row 0 (A), so the file is rejected.
                If sfp.NumShapes Mod compim <> 0 OrElse sfp.CellValue(fieldpointID_I, icompim) <> sfp.CellValue(fieldpointID_I, icompim - icompim Mod nbtripts) Then
                    If LN = "FR" Then
                        MsgBox("Les images n'ont pas toutes le même nombre de points.", , )
                    Else
                        MsgBox("The images do not all have the same number of points.", , )
                    End If
                    Exit Sub
                End If
            Next

        End If

        ' The new ID column 0 gets the block number. The first nbtripts rows get 0, the next
        ' nbtripts get 1, and so on, e.g. 0,0,0,1,1,1 for two images of three points each. From
        ' here on, the ID field, not the original image code, tells images apart.
        sfp.StartEditingTable()
        For cpts = (0) To (compim - 1)
            For compts = (0) To (nbtripts - 1)
                sfp.EditCellValue(0, c, cptvf)
                c = c + 1
            Next
            cptvf = cptvf + 1
        Next

        sfp.StopEditingTable()
        ' nomimage and ancienfieldPOINTID_I keep the original image field's name and index.
        ' fieldpointID_I is then pointed at the ID field, while tabposfield_I keeps the current
        ' index of the original image field for the copy below.
        nomimage = sfp.Field(fieldpointID_I).Name
        ancienfieldPOINTID_I = fieldpointID_I
        Dim ifield As Integer
        For ifield = (0) To (sfp.NumFields - 1)
            If sfp.Field(ifield).Name = "ID" Then
                fieldpointID_I = ifield
            Else
            End If
        Next

        For ifield = (0) To (sfp.NumFields - 1)
            If sfp.Field(ifield).Name = fieldpoint Then
                fieldpointID = ifield
            Else
            End If
        Next

        Dim tabposfield_I As Integer
        For ifield = (0) To (sfp.NumFields - 1)
            If sfp.Field(ifield).Name = fieldpoint_I Then
                tabposfield_I = (ifield)
            Else
            End If
        Next

        ' iid counts the leading run of equal ID values, plus one. For IDs 0,0,0,1,... the loop
        ' stops after two increments, so iid ends at 3. The reference point count is checked
        ' against it.
        Dim idshp As Integer
        Dim iid As Long
        iid = 0
        Dim cpt, jid As Long
        cpt = 0
        For idshp = (0) To (sfp.NumShapes - 1)
            If sfp.CellValue(fieldpointID_I, cpt) <> sfp.CellValue(fieldpointID_I, (cpt + 1)) Then
                Exit For
            Else
                cpt = cpt + 1
                iid = iid + 1
            End If
        Next
        iid = iid + 1

        ' A mismatch between the image and reference point counts ends the whole application
        ' through End rather than returning to the form. Mode 1 expects iid - 1 reference points,
        ' and mode 2 with RadioButton1 expects iid.
        If Interfacex = 1 Then
            If LN = "FR" Then
                If sfpb.NumShapes <> (iid - 1) Then
                    MsgBox("Le nombre de points images homologues est différent de celui des points de référence homologues. Le programme va s'arrêter.", , )
                    End
                End If
            Else
                If sfpb.NumShapes <> (iid - 1) Then
                    MsgBox("The number of homologous image points is different from that of homologous reference points. The program will stop.", , )
                    End
                End If
            End If

        End If
        If Interfacex = 2 And RadioButton1.Checked = True Then
            If LN = "FR" Then
                If sfpb.NumShapes <> (iid) Then
                    MsgBox("Le nombre de points images homologues est différent de celui des points de référence homologues. Le programme va s'arrêter.", , )
                    End
                End If
            Else
                If sfpb.NumShapes <> (iid) Then
                    MsgBox("The number of homologous image points is different from that of homologous reference points. The program will stop.", , )
                    End
                End If
            End If
        End If


        ' Modes 2 and 3 rewrite the image points sorted by point code inside each image block.
        ' imat holds one block with one column per point: row 0 is the ID, row 1 the point code,
        ' row 2 the original image code, rows 3 and 4 x and y, and rows from 5 the fields from
        ' index 3 on. mat collects all rows in sorted order, and coordperm holds their point text.
        If Interfacex = 3 Or Interfacex = 2 Then
            Dim imat(sfp.NumFields + 2, nbtripts - 1) As String
            Dim mat(sfp.NumFields + 1, sfp.NumShapes - 1) As String
            Dim cabo, cab As Long
            cabo = 0
            cab = 0
            Dim coordperm(sfp.NumShapes) As String
            Dim cid As Long
            Do
                cid = 0
                Dim b, d As Long


                ' cabo is the first row of the current block. The loop ends when cabo reaches
                ' NumShapes, which the block check above makes an exact multiple of nbtripts.
                For d = (cabo) To (cabo + nbtripts - 1)
                    imat(0, cid) = sfp.CellValue(fieldpointID_I, d)
                    imat(1, cid) = sfp.CellValue(fieldpointID, d)
                    imat(2, cid) = sfp.CellValue(tabposfield_I, d)
                    imat(3, cid) = sfp.Shape(d).Point(0).x
                    imat(4, cid) = sfp.Shape(d).Point(0).y

                    cab = 5
                    For b = (3) To (sfp.NumFields - 1)
                        imat(cab, cid) = sfp.CellValue(b, d)
                        cab = cab + 1
                    Next
                    cid = cid + 1

                Next
                ' This is a selection sort. Each pass picks the smallest point code still
                ' available, using <= so the last of several equal codes wins. The chosen entry is
                ' then set to a value above the initial minimum, so it is never picked again.
                ' Point codes must parse as Long and stay below the initial minimum. Example:
                ' codes 7,3,5 are written as 3,5,7.
                For b2 = (0) To (nbtripts - 1)
                    Dim minch = 999999999999999
                    Dim jp2 As Long
                    For idtriid = (0) To (nbtripts - 1)
                        If Long.Parse(imat(1, idtriid)) <= minch Then
                            minch = Long.Parse(imat(1, idtriid))
                            jp2 = idtriid

                        End If
                    Next

                    mat(0, rno) = imat(0, jp2)
                    mat(1, rno) = imat(1, jp2)
                    mat(2, rno) = imat(2, jp2)
                    mat(3, rno) = imat(3, jp2)
                    mat(4, rno) = imat(4, jp2)

                    ' The point text 1;x|y| has the same form that was read from SerializeToString
                    ' above, and CreateFromString rebuilds the point from it.
                    coordperm(rno) = 1 & ";" & imat(3, jp2) & "|" & imat(4, jp2) & "|"

                    For idmat = (5) To (sfp.NumFields + 1)
                        mat(idmat, rno) = imat(idmat, jp2)
                    Next
                    ' Sorting puts equal codes side by side, so comparing each row with the
                    ' previously written row finds duplicates. At a block boundary, this compares
                    ' the last code of the previous block with the first code of the next.
                    If rno > 0 Then
                        If (mat(1, rno) = mat(1, rno - 1)) Then
                            If LN = "FR" Then
                                MsgBox("Doublon détecté dans les codes des points images.", , )
                            Else
                                MsgBox("Duplicate detected in image point codes.", , )
                            End If
                            Exit Sub
                        End If
                    End If
                    rno = rno + 1
                    imat(1, jp2) = 9999999999999999

                Next


                cabo = cabo + nbtripts

            Loop Until (cabo = sfp.NumShapes)

            ' All shapes are deleted, and the emptied file is saved and reopened, so the sorted
            ' rows go into an empty table with the same fields. numpsfppoint keeps the row count
            ' taken before clearing.
            sfp.StartEditingShapes()
            sfp.StartEditingTable()
            Dim numpsfppoint As Long
            numpsfppoint = sfp.NumShapes
            sfp.EditClear()
            sfp.StopEditingShapes(True, True)
            sfp.StopEditingTable()
            sfp.Save()
            sfp.Close()
            sfp.Open(PathPROJET & "\Images" & chnomfich)
            sfp.StartEditingShapes()
            sfp.StartEditingTable()

            Dim sum2, sum1 As Long
            sum1 = 0
            Dim j2 As Long

            For j2 = (0) To (numpsfppoint - 1)

                Dim k2 As Integer
                Dim shap2 As MapWinGIS.Shape
                shap2 = New Shape
                shap2.ShapeType = ShpfileType.SHP_POINT
                shap2.CreateFromString(coordperm(j2))
                sfp.EditInsertShape(shap2, sum1)

                ' Columns 0 to 2 take the ID, point code and original image code from mat rows 0
                ' to 2. This lines up because the ID insertion moved the first two source fields
                ' to positions 1 and 2. Each field k from 3 on takes mat row k+2.
                sfp.EditCellValue(0, sum1, mat(0, j2))
                sfp.EditCellValue(1, sum1, mat(1, j2))
                sfp.EditCellValue(2, sum1, mat(2, j2))
                For k2 = (3) To (sfp.NumFields - 1)
                    sfp.EditCellValue(k2, sum1, mat(k2 + 2, j2))
                Next
                sum1 = sum1 + 1

            Next

            sfp.StopEditingShapes(True, True)
            sfp.StopEditingTable()
            sfp.Save()
            sfp.Close()
        End If

        ' The sorted copy is added to Legend1 only when RadioButton3 or RadioButton1 is checked.
        ' Its legend name ends with (0/N), N being the shape count, a pattern repeated for every
        ' layer added here.
        If RadioButton3.Checked = True Or RadioButton1.Checked = True Then

            Dim layimg As Integer

            sfp.Open(PathPROJET & "\Images" & chnomfich)
            layimg = Contrôle.Legend1.Layers.Add(sfp, True, 1)
            Contrôle.Legend1.Map.LayerName(layimg) = System.IO.Path.GetFileNameWithoutExtension(sfp.Filename)

            Dim chlay As String
            If LN = "FR" Then
                chlay = "Points_images (0/" & sfp.NumShapes.ToString & ")"
            Else
                chlay = "Image_points (0/" & sfp.NumShapes.ToString & ")"
            End If
            Contrôle.Legend1.Map.LayerName(layimg) = chlay

            Contrôle.Legend1.SelectedLayer = lay
            Contrôle.Legend1.Refresh()
            Principal.AxMap1.ZoomToMaxExtents()

        End If

        ' Every shape and cell of sfp is copied into sfp0 and saved as Images_originales.shp or
        ' Original_images.shp, next to the working copy in the Images folder.
        sfp0 = sfp.Clone


        Dim shp As New Shape
        For i = 0 To sfp.NumShapes - 1

            shp = sfp.Shape(i)

            sfp0.EditInsertShape(shp, i)
            For j = 0 To sfp.NumFields - 1
                sfp0.EditCellValue(j, i, sfp.CellValue(j, i))
            Next
        Next i

        If LN = "FR" Then
            sfp0.SaveAs(PathPROJET & "\Images\Images_originales.shp")
        Else
            sfp0.SaveAs(PathPROJET & "\Images\Original_images.shp")
        End If
        sfp0.Close()

        ' Mode 3 requires a localization file path in PathPOINTc.
        If (PathPOINTc.Text = "" And Interfacex = 3) Then
            If LN = "FR" Then
                MsgBox("Un fichier de localisation des images est nécéssaire aux caculs", , )
            Else
                MsgBox("An image localization file is necessary for calculations", , )
            End If

            Exit Sub
        Else
        End If

        ' RadioButton1 requires a reference field in ComboBox1b and a reference path, and mode 3
        ' requires a location field in ComboBox2.
        If ComboBox1b.SelectedItem = Nothing And RadioButton1.Checked = True Then
            If LN = "FR" Then
                MsgBox("choisissez un champ point  (code référence)", , )
            Else
                MsgBox("choose a point field (reference code)", , )
            End If
            Exit Sub
        ElseIf (Interfacex = 3) AndAlso (ComboBox2.SelectedItem = Nothing) Then
            If LN = "FR" Then
                MsgBox("choisissez un champ point  (code de localisation)", , )
            Else
                MsgBox("choose a point field (location code)", , )
            End If
            Exit Sub
        ElseIf PathPOINTb.Text = "" And RadioButton1.Checked = True Then
            If LN = "FR" Then
                MsgBox("Choisissez un fichier de référence externe", , )
            Else
                MsgBox("Choose an external reference file", , )
            End If
            Exit Sub
        Else
        End If

        Dim tabvariaux1, tabvariaux2 As String

        Dim tab0(3, sfp.NumShapes) As String

        Dim counterlist1 As Integer

        ' tablist1 and tablist2 take the illustration and geographic file paths. Their entries are
        ' later replaced by the paths of the copies made in the project folder.
        For counterlist1 = (0) To (ListBox1.Items.Count - 1)
            tablist1(counterlist1) = ListBox1.Items(counterlist1).ToString
        Next

        nbtablist1 = ListBox1.Items.Count

        Dim counterlist2 As Integer
        For counterlist2 = (0) To (ListBox2.Items.Count - 1)
            tablist2(counterlist2) = ListBox2.Items(counterlist2).ToString
        Next
        nbtablist2 = ListBox2.Items.Count

        Dim ip As Integer
        Dim indexxy As Integer
        Dim testcyc As Boolean
        ' Modes 2 and 3 need at least two images: testcyc stays True only when every consecutive
        ' pair of rows shares the same ID. With fewer than two rows the loop does not run, testcyc
        ' stays False, and the check passes.
        If Interfacex = 3 Or Interfacex = 2 Then
            For ip = (0) To (sfp.NumShapes - 2)
                Dim valeurx = sfp.CellValue(fieldpointID_I, ip)
                Dim valeury = sfp.CellValue(fieldpointID_I, ip + 1)
                If sfp.CellValue(fieldpointID_I, ip) <> sfp.CellValue(fieldpointID_I, ip + 1) Then
                    testcyc = False
                    Exit For
                Else
                    testcyc = True
                End If
            Next
            If testcyc = True Then
                If LN = "FR" Then
                    MsgBox("Une seule image est présente dans le fichier des points images", , )
                Else
                    MsgBox("Only one image is present in the image points file", , )
                End If

                Exit Sub
            End If

        End If

        ' Mode 1 accepts exactly one image: the first change of ID between consecutive rows stops
        ' the handler.
        If Interfacex = 1 Then
            Dim valeurx
            For ip = (0) To (sfp.NumShapes - 2)
                valeurx = sfp.CellValue(fieldpointID_I, ip)
                Dim valeury
                valeury = sfp.CellValue(fieldpointID_I, ip + 1)
                If sfp.CellValue(fieldpointID_I, ip) <> sfp.CellValue(fieldpointID_I, ip + 1) Then
                    If LN = "FR" Then
                        MsgBox("Plusieurs images sont présentes dans le fichier des points images", , )
                    Else
                        MsgBox("Several images are present in the image points file", , )
                    End If
                    Exit Sub
                Else
                End If
            Next
        End If

        ' File names, meaning the text after the last backslash, must be unique among the
        ' illustrations. Every copy is saved into one project folder under a name derived from the
        ' file name, so two sources with the same name would produce the same target file.
        Dim inumlayer11, inumlayer01 As Integer
        For inumlayer01 = (0) To (nbtablist1 - 1)
            Dim nbchar1 As Long
            Dim chemfich1, chnom1 As String
            chemfich1 = tablist1(inumlayer01)
            indexp = InStrRev(chemfich1, "\")
            nbchar1 = Len(chemfich1) - indexp
            chnom1 = Mid(chemfich1, indexp + 1)
            For inumlayer11 = (inumlayer01 + 1) To (nbtablist1 - 1)
                Dim nbchar11 As Long
                Dim chemfich11, chnom11 As String
                chemfich11 = tablist1(inumlayer11)
                indexp = InStrRev(chemfich11, "\")
                nbchar11 = Len(chemfich11) - indexp
                chnom11 = Mid(chemfich11, indexp + 1)
                If chnom1 = chnom11 Then
                    If LN = "FR" Then
                        MsgBox("Doublons dans les noms des fichiers d'illustration de forme !", , )
                    Else
                        MsgBox("Duplicates in illustration file names!", , )
                    End If
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                Else
                End If
            Next
        Next

        ' The same uniqueness rule applies to the geographic files, which are copied under their
        ' unchanged names into one folder.
        Dim inumlayer12, inumlayer02 As Integer
        For inumlayer02 = (0) To (nbtablist2 - 1)
            Dim nbchar2 As Long
            Dim chemfich2, chnom2 As String
            chemfich2 = tablist2(inumlayer02)
            indexp = InStrRev(chemfich2, "\")
            nbchar2 = Len(chemfich2) - indexp
            chnom2 = Mid(chemfich2, indexp + 1)
            For inumlayer12 = (inumlayer02 + 1) To (nbtablist2 - 1)
                Dim nbchar22 As Long
                Dim chemfich22, chnom22 As String
                chemfich22 = tablist2(inumlayer12)
                indexp = InStrRev(chemfich22, "\")
                nbchar22 = Len(chemfich22) - indexp
                chnom22 = Mid(chemfich22, indexp + 1)
                If chnom2 = chnom22 Then
                    If LN = "FR" Then
                        MsgBox("Doublons dans les noms des fichiers géographiques !", , )
                    Else
                        MsgBox("Duplicates in geographic file names!", , )
                    End If
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                Else
                End If
            Next
        Next

        ' When mode 2 or 3, RadioButton1 and CheckBox2 are all set, reference coordinates are
        ' centered and scaled. mx and myb are the means, and denreponsesqrt is the square root of
        ' the sum over points of (x - mx)² + (y - myb)². Each coordinate becomes its offset from
        ' the mean divided by that root. Example: points (0,0) and (2,0) give mean (1,0), sum 2,
        ' root about 1.414, and x values -0.707 and 0.707.
        Dim myb, mx, n, xavirgule, yavirgule As Double
        Dim sumdenreponse, denreponsesqrt As Double
        myb = 0
        mx = 0
        If (Interfacex = 2 Or Interfacex = 3) And RadioButton1.Checked = True And CheckBox2.Checked = True Then
            If LN = "FR" Then
                ' The reference file is first saved into the references folder and reopened, so
                ' the rescaling edits the copy.
                sfpb.SaveAs(PathPROJET & "\Références\Points_de_référence.shp")
                sfpb.Close()
                sfpb.Open(PathPROJET & "\Références\Points_de_référence.shp")
            Else
                sfpb.SaveAs(PathPROJET & "\References\Reference_points.shp")
                sfpb.Close()
                sfpb.Open(PathPROJET & "\References\Reference_points.shp")
            End If
            Dim tabresponse(,) As Double, idb, jd As Integer

            ReDim tabresponse(1, sfpb.NumShapes - 1)
            Dim nbchars, lar As Long
            lar = 0
            Dim lon As Long
            Dim tabcoordcs() As String
            Dim nbenrliais As Double

            ' x and y are read from each shape's serialized text in the same way as for the image
            ' points, taking only the first pair.
            For idb = (0) To (sfpb.NumShapes - 1)
                s = sfpb.Shape(idb)
                posdeb = InStrRev(s.SerializeToString(), ";")
                ch = s.SerializeToString()
                lon = Len(ch) - posdeb
                coord = Mid(ch, posdeb + 1, lon)
                tabcoordcs = coord.Split("|")
                nbenrliais = (tabcoordcs.Length - 1) / 2
                tabresponse(0, lar) = tabcoordcs(0)
                tabresponse(1, lar) = tabcoordcs(1)
                lar = lar + 1

            Next

            For jd = (0) To (sfpb.NumShapes - 1)
                mx = mx + Double.Parse(tabresponse(0, jd))
                myb = myb + Double.Parse(tabresponse(1, jd))

            Next


            mx = mx / (sfpb.NumShapes)
            myb = myb / (sfpb.NumShapes)

            Dim numerateur As Double
            numerateur = 0
            Dim denumerateur As Double
            denumerateur = 0
            Dim ix As Integer
            Dim ty As Integer


            For ix = (0) To (sfpb.NumShapes - 1)

                numerateur = ((Double.Parse(tabresponse(0, ix)) - mx) * (Double.Parse(tabresponse(0, ix)) - mx))
                denumerateur = ((Double.Parse(tabresponse(1, ix)) - myb) * (Double.Parse(tabresponse(1, ix)) - myb))
                sumdenreponse = sumdenreponse + numerateur + denumerateur
            Next

            ' The scale is a single root over both axes, so x and y are divided by the same number
            ' and shapes keep their proportions.
            denreponsesqrt = Math.Sqrt(sumdenreponse)

            For ty = (0) To (sfpb.NumShapes - 1)
                tabresponse(0, ty) = ((Double.Parse(tabresponse(0, ty)) - mx) / denreponsesqrt)
                tabresponse(1, ty) = ((Double.Parse(tabresponse(1, ty)) - myb) / denreponsesqrt)
            Next


            ' Only the first point of each shape is changed, and the edit session is closed with
            ' its changes applied. mx, myb and denreponsesqrt stay set for the illustrations
            ' below.
            sfpb.StartEditingShapes()
            Dim ij, jshape As Integer
            For ij = (0) To (sfpb.NumShapes - 1)
                sfpb.Shape(ij).Point(0).x = tabresponse(0, ij)
                sfpb.Shape(ij).Point(0).y = tabresponse(1, ij)
            Next
            sfpb.StopEditingShapes(True, True)
        End If

        Dim msf2 As MapWinGIS.Shapefile

        ' Each illustration file is copied into the illustrations folder with an _IL suffix (or
        ' into the background folder with _BG in English), reloaded, given a fresh ID field and
        ' added to Legend1.
        If nbtablist1 > 0 Then

            ' The bar is reset for each file and again for each phase within it, so it only shows
            ' progress inside the current step.
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = (nbtablist1 - 1)
            ProgressBar1.Minimum = 0
            ProgressBar1.Step = 1

            If LN = "FR" Then
                Label10.Text = "Importation des illustrations"
            Else
                Label10.Text = "Importing backgrounds"
            End If

            Dim jz, ix As Integer
            For ix = (0) To (nbtablist1 - 1)

                sfpplus.Open(tablist1(ix))

                Dim index2, nbchar As Integer
                Dim chemfich, chposter As String
                ' index2 is the 0-based position of the last slash or backslash, so Right keeps
                ' the separator with the name, and Left then drops the four extension characters.
                ' Example: C:\a\map.shp gives index2 4, then \map.shp, then \map, then
                ' \map_IL.shp, which is appended directly to the folder path.
                index2 = tablist1(ix).ToString.LastIndexOfAny("\/".ToCharArray())
                chposter = Microsoft.VisualBasic.Right(tablist1(ix), Len(tablist1(ix)) - index2)
                chposter = Microsoft.VisualBasic.Left(chposter, Len(chposter) - 4)
                If LN = "FR" Then
                    chposter = chposter & "_IL.shp"
                    sfpplus.SaveAs(PathPROJET & "\Illustrations" & chposter)
                    sfpplus.Close()
                    sfpplus.Open(PathPROJET & "\Illustrations" & chposter)
                    ' tablist1 now holds the copy's path, which the final loop compares with the
                    ' map's layer file names.
                    tablist1(ix) = PathPROJET & "\Illustrations" & chposter
                Else
                    chposter = chposter & "_BG.shp"
                    sfpplus.SaveAs(PathPROJET & "\Background" & chposter)
                    sfpplus.Close()
                    sfpplus.Open(PathPROJET & "\Background" & chposter)
                    tablist1(ix) = PathPROJET & "\Background" & chposter
                End If

                ' Under the same settings as the reference rescaling, every vertex of the
                ' illustration is shifted by mx and myb and divided by denreponsesqrt, placing it
                ' in the same scaled frame as the reference points.
                If (Interfacex = 2 Or Interfacex = 3) And RadioButton1.Checked = True And CheckBox2.Checked = True Then
                    sfpplus.StartEditingShapes()
                    sfpplus.StartEditingTable()
                    Dim counterinterf1, counterinterf2 As Integer
                    Dim xsfpb, ysfpb As Double
                    For counterinterf1 = (0) To (sfpplus.NumShapes - 1)
                        For counterinterf2 = (0) To (sfpplus.Shape(counterinterf1).numPoints - 1)
                            xsfpb = (sfpplus.Shape(counterinterf1).Point(counterinterf2).x - mx) / denreponsesqrt
                            ysfpb = (sfpplus.Shape(counterinterf1).Point(counterinterf2).y - myb) / denreponsesqrt
                            sfpplus.Shape(counterinterf1).Point(counterinterf2).x = xsfpb
                            sfpplus.Shape(counterinterf1).Point(counterinterf2).y = ysfpb
                        Next
                    Next
                    sfpplus.StopEditingShapes(True, True)
                    sfpplus.StopEditingTable()
                    sfpplus.Save()
                End If

                Dim strplus As String
                strplus = sfpplus.Filename
                Dim inumloadfile As Integer
                Dim sfp3 As New ShapefileClass
                ' Legend1 is bound to AxMap1 before the illustration layer is added, and the final
                ' handle loop reads AxMap1.
                Contrôle.Legend1.Map = Principal.AxMap1.GetOcx
                sfp3.Open(strplus)
                ' This is the same numeric cleanup as for the image points, with the progress bar
                ' following the field index.
                sfp3.StartEditingTable()

                ProgressBar1.Value = 0
                ProgressBar1.Maximum = (sfp3.NumFields - 1)
                ProgressBar1.Minimum = 0
                ProgressBar1.Step = 1
                For inumfield = (0) To (sfp3.NumFields - 1)
                    ProgressBar1.Value = (inumfield)
                    Dim InFieldFile As MapWinGIS.Field
                    InFieldFile = sfp3.Field(inumfield)
                    If InFieldFile.Type = 2 Or InFieldFile.Type = 1 Then
                        For jnumshape = (0) To (sfp3.NumShapes) Step +1
                            If sfp3.CellValue(inumfield, jnumshape) > 0 Or sfp3.CellValue(inumfield, jnumshape) < 0 Then
                            Else
                                sfp3.EditCellValue(inumfield, jnumshape, 0)
                            End If

                        Next
                    Else
                    End If

                Next

                ' The first ID field is replaced by a new integer ID at index 0, which is filled
                ' with the row index 0 to n-1.
                Dim inumfield3, jnumshape3 As Integer
                For inumfield3 = (0) To (sfp3.NumFields - 1)
                    Dim namfield = sfp3.Field(inumfield3).Name
                    If sfp3.Field(inumfield3).Name = "ID" Then
                        sfp3.EditDeleteField(inumfield3)
                        Exit For
                    Else
                    End If
                Next


                Dim fieldID2 As MapWinGIS.Field
                fieldID2 = New MapWinGIS.Field
                fieldID2.Name = "ID"
                fieldID2.Type = FieldType.INTEGER_FIELD
                Dim numfield As Integer
                numfield = 0
                sfp3.EditInsertField(fieldID2, numfield)

                Dim j As Integer
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = (sfp3.NumShapes - 1)
                ProgressBar1.Minimum = 0
                ProgressBar1.Step = 1
                For j = (0) To (sfp3.NumShapes - 1)
                    ProgressBar1.Value = (j)
                    sfp3.EditCellValue(numfield, j, j)

                Next
                sfp3.StopEditingTable()

                sfp3.Open(strplus)


                Dim p As Integer
                p = Contrôle.Legend1.Layers.Add(sfp3, True, 1)

                Contrôle.Legend1.Map.LayerName(p) = System.IO.Path.GetFileNameWithoutExtension(sfp3.Filename)
                Dim chlegend As String
                ' The legend name is the file name without its extension, followed by (0/N).
                chlegend = Contrôle.Legend1.Map.LayerName(p) & " (0/" & sfp3.NumShapes.ToString & ")"
                Contrôle.Legend1.Map.LayerName(p) = chlegend
                Contrôle.Legend1.SelectedLayer = lay
                Contrôle.Legend1.Refresh()
            Next


        End If

        ' With RadioButton1, the reference points are saved into the references folder and
        ' reopened. They then get the same numeric cleanup and a fresh ID field as the other
        ' layers.
        If RadioButton1.Checked = True Then

            If LN = "FR" Then
                sfpb.SaveAs(PathPROJET & "\Références\Points_de_référence.shp")
                sfpb.Close()
                sfpb.Open(PathPROJET & "\Références\Points_de_référence.shp")
            Else
                sfpb.SaveAs(PathPROJET & "\References\Reference_points.shp")
                sfpb.Close()
                sfpb.Open(PathPROJET & "\References\Reference_points.shp")
            End If
            sfpb.StartEditingTable()

            Dim jz As Integer

            For jz = (0) To (sfpb.NumFields - 1)

                Dim InFieldFile As MapWinGIS.Field
                InFieldFile = sfpb.Field(jz)
                If InFieldFile.Type = 2 Or InFieldFile.Type = 1 Then
                    For jnumshape = (0) To (sfpb.NumShapes) Step +1
                        If sfpb.CellValue(jz, jnumshape) > 0 Or sfpb.CellValue(jz, jnumshape) < 0 Then
                        Else
                            sfpb.EditCellValue(jz, jnumshape, 0)
                        End If
                    Next
                Else
                End If
            Next

            For jz = (0) To (sfpb.NumFields - 1)
                Dim namfield = sfpb.Field(jz).Name
                If sfpb.Field(jz).Name = "ID" Then
                    sfpb.EditDeleteField(jz)
                    Exit For
                Else
                End If
            Next

            Dim fieldID6 As MapWinGIS.Field
            fieldID6 = New MapWinGIS.Field
            fieldID6.Name = "ID"
            fieldID6.Type = FieldType.INTEGER_FIELD
            Dim numfieldref As Integer
            ' numfieldref is never assigned, so it is 0 and the ID field goes to index 0 like the
            ' others. fieldpointIDb is then looked up again because every field has shifted.
            sfpb.EditInsertField(fieldID6, numfieldref)

            Dim j As Integer
            For j = (0) To (sfpb.NumShapes - 1)
                sfpb.EditCellValue(numfieldref, j, j)
            Next

            sfpb.StopEditingTable()

            Dim p As Integer

            For p = (0) To (sfpb.NumFields - 1)
                If sfpb.Field(p).Name = fieldpointb Then
                    fieldpointIDb = p
                Else
                End If
            Next

            ' handleref keeps the reference layer's handle in shared state, and map 1 zooms to
            ' that layer.
            Dim hndref As Integer
            hndref = Contrôle.Legend1.Layers.Add(sfpb, True, 1)
            Contrôle.Legend1.Map.LayerName(hndref) = System.IO.Path.GetFileNameWithoutExtension(sfpb.Filename)
            Dim chlegend As String
            chlegend = Contrôle.Legend1.Map.LayerName(hndref) & " (0/" & sfpb.NumShapes.ToString & ")"
            Contrôle.Legend1.Map.LayerName(hndref) = chlegend
            Contrôle.Legend1.SelectedLayer = lay
            Contrôle.Legend1.Refresh()
            Principal.AxMap1.ZoomToLayer(hndref)
            handleref = hndref
        End If

        Dim msf3 As MapWinGIS.Shapefile
        Dim inumlayer13, inumlayer03 As Integer
        ' Legend3 is bound to AxMap3, and Contrôle's TabControl1 switches to the page with index 2
        ' before the geographic files are loaded.
        Contrôle.Legend3.Map = Principal.AxMap3.GetOcx
        Contrôle.TabControl1.SelectedIndex = 2

        ' Mode 3 copies each geographic file under its own name into the geographic data folder;
        ' as with the illustrations, Right keeps the leading separator.
        If Interfacex = 3 Then

            If LN = "FR" Then
                Label10.Text = "Importation des fichiers géographiques"
            Else
                Label10.Text = "Importing geographic files"
            End If
            Me.Update()
            Dim maxid As Integer
            For inumlayer03 = (0) To (nbtablist2 - 1)
                sfpplusgeo.Open(tablist2(inumlayer03))
                Dim index2a, index2c As Integer
                index2a = tablist2(inumlayer03).ToString.LastIndexOfAny("\/".ToCharArray())
                ProgressBar1.Maximum = (100)
                ProgressBar1.Minimum = 0
                ProgressBar1.Step = 1
                ProgressBar1.Value = 0
                Dim chposta As String
                chposta = Microsoft.VisualBasic.Right(tablist2(inumlayer03), Len(tablist2(inumlayer03)) - index2a)
                Dim inumposh As Integer
                ' The progress bar steps from 0 to 50 before the save and from 50 to 100 after it,
                ' with 1 ms pauses; the steps are not tied to any measure of the save itself.
                For inumposh = (0) To (50)
                    ProgressBar1.Value = (inumposh)
                    System.Threading.Thread.Sleep(1)
                Next
                If LN = "FR" Then
                    sfpplusgeo.SaveAs(PathPROJET & "\Données géographiques" & chposta)
                Else
                    sfpplusgeo.SaveAs(PathPROJET & "\Geographic data" & chposta)
                End If
                For inumposh = (50) To (100)
                    ProgressBar1.Value = (inumposh)
                    System.Threading.Thread.Sleep(1)
                Next
                Dim chinplusgeo As String
                chinplusgeo = sfpplusgeo.Filename
                ' As for the illustrations, the list now holds the copied path.
                tablist2(inumlayer03) = chinplusgeo
                sfpplusgeo.Close()
                Dim sfpplusgeo2 As New ShapefileClass
                sfpplusgeo2.Open(chinplusgeo)
                sfpplusgeo2.StartEditingTable()

                ProgressBar1.Value = 0
                ProgressBar1.Maximum = (sfpplusgeo2.NumFields - 1)
                ProgressBar1.Minimum = 0
                ProgressBar1.Step = 1
                For inumfield = (0) To (sfpplusgeo2.NumFields - 1)
                    ProgressBar1.Value = (inumfield)
                    Dim InFieldFile As MapWinGIS.Field

                    InFieldFile = sfpplusgeo2.Field(inumfield)
                    If InFieldFile.Type = 2 Or InFieldFile.Type = 1 Then
                        For jnumshape = (0) To (sfpplusgeo2.NumShapes) Step +1
                            If sfpplusgeo2.CellValue(inumfield, jnumshape) > 0 Or sfpplusgeo2.CellValue(inumfield, jnumshape) < 0 Then
                            Else
                                sfpplusgeo2.EditCellValue(inumfield, jnumshape, 0)
                            End If
                        Next
                    Else
                    End If
                Next


                Dim inumfield4 As Integer
                For inumfield4 = (0) To (sfpplusgeo2.NumFields - 1)
                    Dim namfield = sfpplusgeo2.Field(inumfield4).Name
                    If sfpplusgeo2.Field(inumfield4).Name = "ID" Then
                        sfpplusgeo2.EditDeleteField(inumfield4)
                        Exit For
                    Else
                    End If
                Next

                ' maxid is never assigned, so the ID field is inserted at index 0 and filled with
                ' row indexes, as for the illustrations.
                Dim fieldID3 As MapWinGIS.Field
                fieldID3 = New MapWinGIS.Field
                fieldID3.Name = "ID"
                fieldID3.Type = FieldType.INTEGER_FIELD
                sfpplusgeo2.EditInsertField(fieldID3, maxid)

                Dim jx As Integer
                ProgressBar1.Value = 0
                ProgressBar1.Maximum = (sfpplusgeo2.NumShapes - 1)
                ProgressBar1.Minimum = 0
                ProgressBar1.Step = 1
                For jx = (0) To (sfpplusgeo2.NumShapes - 1)
                    ProgressBar1.Value = (jx)
                    sfpplusgeo2.EditCellValue(maxid, jx, jx)

                Next
                sfpplusgeo2.StopEditingTable()
                sfpplusgeo2.Open(chinplusgeo)

                Dim p2 As Integer
                ' Geographic layers go into Legend3, with 0 as the third argument of Layers.Add
                ' instead of the 1 used for Legend1.
                p2 = Contrôle.Legend3.Layers.Add(sfpplusgeo2, True, 0)
                Contrôle.Legend3.Map.LayerName(p2) = System.IO.Path.GetFileNameWithoutExtension(sfpplusgeo2.Filename)
                Dim chlegend2 As String
                chlegend2 = Contrôle.Legend3.Map.LayerName(p2) & " (0/" & sfpplusgeo2.NumShapes.ToString & ")"
                Contrôle.Legend3.Map.LayerName(p2) = chlegend2
                Contrôle.Legend3.SelectedLayer = lay
                Contrôle.Legend3.Refresh()

            Next

        End If


        ' Map 1's layers are walked, and each layer whose file name equals a path in tablist1 has
        ' its handle stored in tabhndillust, in map order. Matching is an exact string comparison,
        ' which is why tablist1 was rewritten with the copies' paths.
        Dim compteurbis4, ipolybis4 As Integer
        compteurbis4 = 0
        For ipolybis4 = (0) To (Principal.AxMap1.NumLayers - 1)
            posit = Principal.AxMap1.LayerPosition(ipolybis4)
            Dim hndpolybis4 = Principal.AxMap1.LayerHandle(posit)
            Dim posfilepolybis4 = Principal.AxMap1.LayerFilename(hndpolybis4)
            Dim icompt4 As Integer
            For icompt4 = (0) To (nbtablist1 - 1)
                If posfilepolybis4 = tablist1(icompt4) Then
                    tabhndillust(compteurbis4) = hndpolybis4
                    compteurbis4 = compteurbis4 + 1
                Else
                End If
            Next

        Next

        ' The same gathering is done for AxMap3 against tablist2, storing handles in tabhndgeo.
        Dim comptgeo, ipolygeo As Integer
        comptgeo = 0

        For ipolygeo = (0) To (Principal.AxMap3.NumLayers - 1)

            posit = Principal.AxMap3.LayerPosition(ipolygeo)
            Dim hndpolygeo = Principal.AxMap3.LayerHandle(posit)
            Dim posfilepolygeo = Principal.AxMap3.LayerFilename(hndpolygeo)
            Dim icomptgeo As Integer
            For icomptgeo = (0) To (nbtablist2 - 1)
                If posfilepolygeo = tablist2(icomptgeo) Then
                    tabhndgeo(comptgeo) = hndpolygeo
                    comptgeo = comptgeo + 1
                Else
                End If
            Next

        Next

        ' The same again for AxMap1 against tablist3, storing handles in tabhndliai; the tablist3
        ' entries are still the paths picked in ListBox3.
        Dim compteurbis3, ipolybis3 As Integer
        compteurbis3 = 0
        For ipolybis3 = (0) To (Principal.AxMap1.NumLayers - 1)
            posit = Principal.AxMap1.LayerPosition(ipolybis3)
            Dim hndpolybis3 = Principal.AxMap1.LayerHandle(posit)
            Dim posfilepolybis3 = Principal.AxMap1.LayerFilename(hndpolybis3)
            Dim icompt3 As Integer
            For icompt3 = (0) To (nbtablist3 - 1)
                If posfilepolybis3 = tablist3(icompt3) Then
                    tabhndliai(compteurbis3) = hndpolybis3
                    compteurbis3 = compteurbis3 + 1
                Else
                End If
            Next

        Next

        ' The form hides and the main window takes over. The adjustment menu item is enabled, and
        ' the interpolation and ACP items are disabled.
        Me.Hide()

        Dim aja As Boolean
        If RadioButton1.Checked Then
            aja = True
        End If
        If RadioButton3.Checked Then
            aja = True
        End If

        Principal.AjustementToolStripMenuItem1.Enabled = True
        Principal.InterpolationToolStripMenuItem1.Enabled = False
        Principal.ACPToolStripMenuItem.Enabled = False
        ' With RadioButton3, the input controls on this form are disabled so the loaded selection
        ' cannot be edited there.
        If RadioButton3.Checked = True Then
            ButtonPOINT.Enabled = False
            ButtonPOINTb.Enabled = False
            Button5.Enabled = False
            PathPOINTb.Enabled = False
            ComboBox1b.Enabled = False
            GroupBox2.Enabled = False
            ButtonC.Enabled = False
            ListBox1.Enabled = False
            delc.Enabled = False

        End If
        ' Principal is enabled here only in mode 1. Contrôle is made invisible while Principal is
        ' shown and activated, then made visible again.
        If Interfacex = 1 Then
            Principal.Enabled = True
        End If
        Contrôle.Enabled = True
        Contrôle.Visible = False
        Principal.Show()
        Principal.Activate()
        Contrôle.Visible = True
        axmap1coul()

        Principal.ToolStripButton23.Enabled = False
        ' The view fits all layers of map 1 and then zooms out by 3/10.
        Principal.AxMap1.ZoomToMaxExtents()
        Principal.AxMap1.ZoomOut(3 / 10)

    End Sub

End Class
