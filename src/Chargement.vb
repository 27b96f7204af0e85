' Loads point shapefiles through OpenFileDialog1 into three shared Shapefile objects: sfp holds
' the image points, sfpb the reference points and sfploc the image locations. It also keeps a list
' of background file paths in ListBox1. When a related control is clicked or gets focus, the
' matching file's attribute table is copied into a DataTable and shown in DataGridView1. The
' loading handlers check geometry type, shape count and field names, then fill path text boxes and
' field combos. The SelectionChangeCommitted handlers store the chosen identification field's name
' and index, and set the name to Nothing when the field is a string or double. ButtonPOINT_Click
' calls the two image-point validators directly and relies on that reset to detect a refusal.
Partial Public Class Chargement
    Inherits System.Windows.Forms.Form

#Region "formulaires vierges"
    ''' <summary>
    ''' Builds the attribute table of the reference points when their path box gets focus. sfb is
    ''' pointed at the shared sfpb object, so the loops read the loaded file. They add one column
    ''' per field and one row per shape.
    ''' </summary>
    Private Sub PathPOINTb_GotFocus(sender As Object, e As EventArgs) Handles PathPOINTb.GotFocus
        Dim tableb As New DataTable
        Dim rowb As DataRow
        Dim sfb As New MapWinGIS.Shapefile

        sfb = sfpb

        'Enregistrer l'attribut
        For i = 0 To (sfb.NumFields - 1)
            Dim test = sfb.Field(i).Name
            ' Columns keep the shapefile's field order, so column k matches field k in the row
            ' loop below. A repeated field name makes DataColumnCollection.Add throw.
            tableb.Columns.Add(sfb.Field(i).Name)
        Next
        For i = 0 To (sfb.NumShapes - 1)
            rowb = tableb.NewRow
            For k = 0 To (sfb.NumFields - 1)
                ' CellValue takes the field index first and the shape index second. A file with 3
                ' fields and 10 points yields 10 rows of 3 cells.
                rowb.Item(k) = sfb.CellValue(k, i)
            Next
            tableb.Rows.Add(rowb)
        Next
        ' Binding a fresh DataTable replaces whatever table the grid showed before, so the grid
        ' always reflects the control that last triggered a refresh.
        DataGridView1.DataSource = tableb
        'déselectionner les cellules
        DataGridView1.ClearSelection()

        'textbox1b
        PathPOINTb.SelectionStart = Len(PathPOINTb.Text)
        ' With the caret placed after the last character, scrolling keeps the end of a long path,
        ' the file name, visible in the box.
        PathPOINTb.ScrollToCaret()
    End Sub

    Private Sub PathPOINTb_TextChanged(sender As Object, e As EventArgs) Handles PathPOINTb.TextChanged

    End Sub

    ''' <summary>
    ''' Shows the reference-point attributes while the user picks the identification field from
    ''' ComboBox1b, so the values of each field can be seen before choosing.
    ''' </summary>
    Private Sub ComboBox1b_GotFocus(sender As Object, e As EventArgs) Handles ComboBox1b.GotFocus
        Dim tableb As New DataTable
        Dim rowb As DataRow
        Dim sfb As New MapWinGIS.Shapefile

        sfb = sfpb

        'Enregistrer l'attribut
        For i = 0 To (sfb.NumFields - 1)
            Dim test = sfb.Field(i).Name
            tableb.Columns.Add(sfb.Field(i).Name)
        Next
        For i = 0 To (sfb.NumShapes - 1)
            rowb = tableb.NewRow
            For k = 0 To (sfb.NumFields - 1)
                rowb.Item(k) = sfb.CellValue(k, i)
            Next
            tableb.Rows.Add(rowb)
        Next
        DataGridView1.DataSource = tableb
        'déselectionner les cellules
        DataGridView1.ClearSelection()
    End Sub

    ''' <summary>
    ''' Shows the image-point table from sfp. ButtonPOINT_Click also calls it directly once a file
    ''' passes its checks.
    ''' </summary>
    Private Sub PathPOINT_Click(sender As Object, e As EventArgs) Handles PathPOINT.Click
        Dim tab As New DataTable
        Dim row As DataRow
        Dim sf As New MapWinGIS.Shapefile

        sf = sfp

        'Enregistrer l'attribut
        For i = 0 To (sf.NumFields - 1)
            Dim test = sf.Field(i).Name
            tab.Columns.Add(sf.Field(i).Name)
        Next
        For i = 0 To (sf.NumShapes - 1)
            row = tab.NewRow
            For k = 0 To (sf.NumFields - 1)
                row.Item(k) = sf.CellValue(k, i)
            Next
            tab.Rows.Add(row)
        Next

        PathPOINT.SelectionStart = Len(PathPOINT.Text)
        PathPOINT.ScrollToCaret()

        DataGridView1.DataSource = tab

        'déselectionner les cellules
        DataGridView1.ClearSelection()

    End Sub

    Private Sub PathPOINT_GotFocus(sender As Object, e As EventArgs) Handles PathPOINT.GotFocus
    End Sub

    Private Sub PathPOINT_TextChanged(sender As Object, e As EventArgs) Handles PathPOINT.TextChanged
    End Sub

    ''' <summary>
    ''' Same table build as PathPOINT_Click, reading sfp, but without moving the path box caret.
    ''' </summary>
    Private Sub ComboBox1_GotFocus(sender As Object, e As EventArgs)
        Dim tab As New DataTable
        Dim row As DataRow
        Dim sf As New MapWinGIS.Shapefile

        sf = sfp

        'Enregistrer l'attribut
        For i = 0 To (sf.NumFields - 1)
            Dim test = sf.Field(i).Name
            tab.Columns.Add(sf.Field(i).Name)
        Next
        For i = 0 To (sf.NumShapes - 1)
            row = tab.NewRow
            For k = 0 To (sf.NumFields - 1)
                row.Item(k) = sf.CellValue(k, i)
            Next
            tab.Rows.Add(row)
        Next

        DataGridView1.DataSource = tab
        'déselectionner les cellules
        DataGridView1.ClearSelection()
    End Sub

    ''' <summary>
    ''' Validates the point identification field of sfp. It requires index 0, and exits without
    ''' touching fieldpoint when the index differs. A field of STRING_FIELD or DOUBLE_FIELD type
    ''' sets fieldpoint to Nothing and the index back to 0.
    ''' </summary>
    Private Sub ComboBox1_SelectionChangeCommitted(sender As Object, e As EventArgs)
        If fieldpointID <> 0 Then
            If LN = "FR" Then
                MsgBox("Le champ d'identification des points doit être en première position dans la table")
            Else
                MsgBox("The image identification field must be in the first position in the table")
            End If
            Exit Sub
        End If

        ' Only STRING_FIELD and DOUBLE_FIELD are refused, so any other field type passes. For
        ' example, a first field of type DOUBLE_FIELD shows the message, and ButtonPOINT_Click
        ' then closes sfp.
        If sfp.Field(fieldpointID).Type = MapWinGIS.FieldType.STRING_FIELD Or sfp.Field(fieldpointID).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
            If LN = "FR" Then
                MsgBox("Le champ d'identification doit être numérique entier !")
            Else
                MsgBox("The identification field must be integer numeric!")
            End If
            fieldpoint = Nothing
            fieldpointID = 0
            Exit Sub
        End If

        Dim i As Integer
        For i = 0 To (sfp.NumFields - 1)
            Dim test = sfp.Field(i).Name
        Next

    End Sub

    ''' <summary>
    ''' Stores the user's pick from ComboBox1b as the reference identification field and applies the
    ''' same integer rule as the other validators.
    ''' </summary>
    Private Sub ComboBox1b_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox1b.SelectionChangeCommitted
        fieldpointb = ComboBox1b.SelectedItem
        fieldpointIDb = ComboBox1b.SelectedIndex

        If sfpb.Field(fieldpointIDb).Type = MapWinGIS.FieldType.STRING_FIELD Or sfpb.Field(fieldpointIDb).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
            If LN = "FR" Then
                MsgBox("Le champ d'identification doit être numérique entier !")
            Else
                MsgBox("The identification field must be integer numeric!")
            End If
            fieldpointb = Nothing
            fieldpointIDb = 0
            ' Clearing the combo selection, together with the Nothing name and index 0, forces the
            ' user to pick another field after a refusal.
            ComboBox1b.SelectedItem = Nothing
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Refreshes the grid with the image-point attributes from sfp, built the same way as in
    ''' PathPOINT_Click.
    ''' </summary>
    Private Sub ComboBox4_GotFocus(sender As Object, e As EventArgs)
        Dim tab As New DataTable
        Dim row As DataRow
        Dim sf As New MapWinGIS.Shapefile

        sf = sfp

        'Enregistrer l'attribut
        For i = 0 To (sf.NumFields - 1)
            Dim test = sf.Field(i).Name
            tab.Columns.Add(sf.Field(i).Name)
        Next
        For i = 0 To (sf.NumShapes - 1)
            row = tab.NewRow
            For k = 0 To (sf.NumFields - 1)
                row.Item(k) = sf.CellValue(k, i)
            Next
            tab.Rows.Add(row)
        Next

        DataGridView1.DataSource = tab
        'déselectionner les cellules
        DataGridView1.ClearSelection()
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Validates the image identification field of sfp. It requires index 1 and exits without
    ''' changes otherwise. A string or double field sets fieldpoint_I to Nothing and fieldpointID_I
    ''' to 0.
    ''' </summary>
    Private Sub ComboBox4_SelectionChangeCommitted(sender As Object, e As EventArgs)
        If fieldpointID_I <> 1 Then
            If LN = "FR" Then
                MsgBox("Le champ d'identification des images doit être en seconde position dans la table")
            Else
                MsgBox("The image identification field must be in second position in the table")
            End If
            Exit Sub
        End If

        If sfp.Field(fieldpointID_I).Type = MapWinGIS.FieldType.STRING_FIELD Or sfp.Field(fieldpointID_I).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
            If LN = "FR" Then
                MsgBox("Le champ d'identification doit être numérique entier !")
            Else
                MsgBox("The identification field must be integer numeric!")
            End If
            fieldpoint_I = Nothing
            fieldpointID_I = 0
            Exit Sub
        End If
    End Sub


    Private Sub ListBox1_Click(sender As Object, e As EventArgs) Handles ListBox1.Click
        ' Click fires on every mouse click in the list, so indexajust is refreshed even when the
        ' click does not change the selection.
        indexajust = ListBox1.SelectedIndex 'pour corriger le problème de selection
    End Sub

    ''' <summary>
    ''' Opens the background file chosen in ListBox1 in a local Shapefile and copies its attributes
    ''' into a new table.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim tabl As New DataTable
        Dim l As DataRow

        Dim sf As New MapWinGIS.Shapefile

        Dim le_chemin = ListBox1.SelectedItem

        ' Open is called before Try, and its result is not tested. The Finally block closes the
        ' file after copying, even when building the table throws.
        sf.Open(le_chemin)
        Try

        'Enregistrer l'attribut
        For i = 0 To (sf.NumFields - 1)
            Dim test = sf.Field(i).Name
            tabl.Columns.Add(sf.Field(i).Name)
        Next
        For i = 0 To (sf.NumShapes - 1)
            l = tabl.NewRow
            For k = 0 To (sf.NumFields - 1)
                l.Item(k) = sf.CellValue(k, i)
            Next
            tabl.Rows.Add(l)
        Next
        Finally
            sf.Close()
        End Try
        ' The table holds copies of the cell values, so it stays usable after the shapefile was
        ' closed above.
        DataGridView1.DataSource = tabl
        'déselectionner les cellules
        DataGridView1.ClearSelection()
    End Sub

    ''' <summary>
    ''' Loads the image-location shapefile into sfploc. It clears the field combo and closes the
    ''' previous file first. Cancel resets the path box, the combo and the grid. On OK, a
    ''' successfully opened file is serialized shape by shape, then checked for type, emptiness and
    ''' a field named ID. When all checks pass, a spatial index is built and the field combo is
    ''' filled with the first field preselected.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim resultImport As Integer
        Dim i As Integer
        Dim fieldname As String

        'vider la combo
        ComboBox2.Items.Clear()

        'fermer provisoirement le shapefile d'import pour ne pas créer de problèmeq
        sfploc.Close()

        'charger le shapefile
        OpenFileDialog1.Filter = sfploc.CdlgFilter
        If LN = "FR" Then
            OpenFileDialog1.Title = "Chargement de la localisation des images"
        Else
            OpenFileDialog1.Title = "Loading image localizations"
        End If

        resultImport = OpenFileDialog1.ShowDialog()

        If resultImport = Windows.Forms.DialogResult.Cancel Then
            sfploc.Close()
            PathPOINTc.Text = ""
            ComboBox2.Items.Clear()
            DataGridView1.DataSource = Nothing
        ElseIf resultImport = Windows.Forms.DialogResult.OK Then

            ' When Open returns False nothing else happens, leaving the combo already cleared and
            ' the path box unchanged.
            If sfploc.Open(OpenFileDialog1.FileName) Then
                Dim varnum As Integer
                For i = 0 To sfploc.NumShapes - 1

                    Try
                        ' Every shape is serialized before any other check. A shape that raises
                        ' AccessViolationException stops the import with sfploc closed and the
                        ' path and combo cleared.
                        varnum = InStrRev(sfploc.Shape(i).SerializeToString(), ";")
                    Catch ex As AccessViolationException
                        If LN = "FR" Then
                            MsgBox("Impossible de sérialiser les coordonnées ! Modifiez l'emprise du shapefile.")
                        Else
                            MsgBox("Unable to serialize coordinates! Change the extent of the shapefile.")
                        End If

                        sfploc.Close()
                        PathPOINTc.Text = ""
                        ComboBox2.Items.Clear()
                        Exit Sub
                    End Try

                Next i

                ' Type codes follow the shapefile numbering: 1 is a plain point, and 11 and 21 are
                ' the point variants carrying Z or M values. Every other type falls into the final
                ' Else.
                If sfploc.ShapefileType = 1 Then
                    ' For an empty file the serialization loop above ran zero times, so this is
                    ' the first test that catches it.
                    If sfploc.NumShapes = 0 Then
                        If LN = "FR" Then
                            MsgBox("Aucune donnée dans le shapefile !")
                        Else
                            MsgBox("No data in the shapefile!")
                        End If
                        sfploc.Close()
                        PathPOINTc.Text = ""
                        ComboBox2.Items.Clear()
                        Exit Sub
                    End If

                    For i = 0 To (sfploc.NumFields - 1)
                        Dim test = sfploc.Field(i).Name
                        ' A field named ID ends the whole program through the End statement,
                        ' without returning to the form or closing sfploc.
                        If sfploc.Field(i).Name = "ID" Then
                            If LN = "FR" Then
                                MsgBox("Nom de champ 'ID' est protégé. Le programme va s'arrêter.")
                            Else
                                MsgBox("Field name 'ID' is protected. The program will stop.")
                            End If
                            End
                        End If
                    Next

                    ' The index is built only for files that passed every check.
                    sfploc.CreateSpatialIndex(OpenFileDialog1.FileName)
                    PathPOINTc.Text = OpenFileDialog1.FileName

                    'texte à droite
                    PathPOINTc.SelectionStart = Len(PathPOINTc.Text)
                    PathPOINTc.ScrollToCaret()

                    'remplir la combo
                    For i = 0 To (sfploc.NumFields - 1)
                        fieldname = sfploc.Field(i).Name
                        ComboBox2.Items.Add(fieldname)
                    Next
                    ' Setting the index in code does not raise SelectionChangeCommitted, so the
                    ' handler is called directly to store and type-check the preselected field.
                    ComboBox2.SelectedIndex = 0
                    ComboBox2_SelectionChangeCommitted(ComboBox2, EventArgs.Empty)
                    ' Opening the list lets the user replace the preselected first field at once.
                    ComboBox2.DroppedDown = True
                    ' chemloc receives the path only on success; both rejection branches below
                    ' reset it to an empty string.
                    chemloc = OpenFileDialog1.FileName
                ElseIf sfploc.ShapefileType = 21 Or sfploc.ShapefileType = 11 Then
                    If LN = "FR" Then
                        MsgBox("Le fichier ponctuel ne doit pas contenir de valeurs Z/M !")
                    Else
                        MsgBox("The point file must not contain Z/M values!")
                    End If
                    sfploc.Close()
                    PathPOINTc.Text = ""
                    chemloc = ""
                    Exit Sub
                Else
                    If LN = "FR" Then
                        MsgBox("Le fichier doit être un fichier shapefile de type ponctuel non multipoint !")
                    Else
                        MsgBox("The file must be a non-multipoint point shapefile!")
                    End If
                    sfploc.Close()
                    PathPOINTc.Text = ""
                    chemloc = ""
                    Exit Sub
                End If
            End If
        End If
    End Sub

    Private Sub TextBox3_Click(sender As Object, e As EventArgs) Handles PathPOINTc.Click

    End Sub

    ''' <summary>
    ''' Shows the reference-point attributes from sfpb, not the location file, in the grid.
    ''' </summary>
    Private Sub TextBox3_GotFocus(sender As Object, e As EventArgs)
        'pour avoir les informations du shapefile avant de l'avoir chargé'
        Dim tableb As New DataTable
        Dim rowb As DataRow
        Dim sfb As New MapWinGIS.Shapefile

        sfb = sfpb
        'Enregistrer l'attribut
        For i = 0 To (sfb.NumFields - 1)
            Dim test = sfb.Field(i).Name
            tableb.Columns.Add(sfb.Field(i).Name)
        Next
        For i = 0 To (sfb.NumShapes - 1)
            rowb = tableb.NewRow
            For k = 0 To (sfb.NumFields - 1)
                rowb.Item(k) = sfb.CellValue(k, i)
            Next
            tableb.Rows.Add(rowb)
        Next
        DataGridView1.DataSource = tableb
        'déselectionner les cellules
        DataGridView1.ClearSelection()
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles PathPOINTc.TextChanged

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs)
        ' Closes this form, then the Principal form instance.
        Me.Close()
        Principal.Close()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs)
        ' Only the controls are reset. sfploc, chemloc and fieldpoint_loc keep their values.
        PathPOINTc.Text = ""
        ComboBox2.SelectedItem = Nothing
        ComboBox2.Items.Clear()
        ComboBox2.Update()
    End Sub

    ''' <summary>
    ''' Shows the image-location attributes from sfploc. A closed or never-opened sfploc reports no
    ''' fields or shapes, which gives an empty grid.
    ''' </summary>
    Private Sub ComboBox2_GotFocus(sender As Object, e As EventArgs) Handles ComboBox2.GotFocus
        'pour avoir les informations du shapefile avant de l'avoir chargé'
        Dim tableb As New DataTable
        Dim rowb As DataRow
        Dim sfb As New MapWinGIS.Shapefile

        sfb = sfploc
        'Enregistrer l'attribut
        For i = 0 To (sfb.NumFields - 1)
            Dim test = sfb.Field(i).Name
            tableb.Columns.Add(sfb.Field(i).Name)
        Next
        For i = 0 To (sfb.NumShapes - 1)
            rowb = tableb.NewRow
            For k = 0 To (sfb.NumFields - 1)
                rowb.Item(k) = sfb.CellValue(k, i)
            Next
            tableb.Rows.Add(rowb)
        Next
        DataGridView1.DataSource = (tableb)
        'déselectionner les cellules
        DataGridView1.ClearSelection()
    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Stores the chosen location identification field. Button5_Click also calls it directly with
    ''' index 0. If that first field is a double, the message appears, the name becomes Nothing and
    ''' the selection is cleared, but the file stays loaded and its path stays shown.
    ''' </summary>
    Private Sub ComboBox2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboBox2.SelectionChangeCommitted
        fieldpoint_loc = ComboBox2.SelectedItem
        fieldpointID_loc = ComboBox2.SelectedIndex

        If sfploc.Field(fieldpointID_loc).Type = MapWinGIS.FieldType.STRING_FIELD Or sfploc.Field(fieldpointID_loc).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
            If LN = "FR" Then
                MsgBox("Le champ d'identification doit être numérique entier !")
            Else
                MsgBox("The identification field must be integer numeric!")
            End If
            fieldpoint_loc = Nothing
            fieldpointID_loc = 0
            ComboBox2.SelectedItem = Nothing
            Exit Sub
        End If
    End Sub
#End Region

    'Points images
    Private Sub ButtonPOINT_Click(sender As Object, e As EventArgs) Handles ButtonPOINT.Click
        ' sfp is closed before the dialog, so after a cancel or a failed open no image-point file
        ' remains open.
        sfp.Close()
        OpenFileDialog1.Filter = sfp.CdlgFilter
        If LN = "FR" Then
            OpenFileDialog1.Title = "Charger les points images"
        Else
            OpenFileDialog1.Title = "Load image points"
        End If
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        If Not sfp.Open(OpenFileDialog1.FileName) Then Exit Sub
        ' Only SHP_POINT passes, which excludes multipoint files and the Z/M point variants.
        If sfp.ShapefileType <> MapWinGIS.ShpfileType.SHP_POINT Then
            If LN = "FR" Then
                MsgBox("Le fichier doit être un fichier shapefile de type ponctuel non multipoint, sans valeurs Z/M !")
            Else
                MsgBox("The file must be a non-multipoint point shapefile without Z/M values!")
            End If
            sfp.Close()
            Exit Sub
        End If
        ' Fields 0 and 1 are read below, so fewer than two fields is refused. A file with points
        ' but a single field shows the message and is closed.
        If sfp.NumShapes = 0 Or sfp.NumFields < 2 Then
            If LN = "FR" Then
                MsgBox("Le fichier doit contenir des points et au moins deux champs : code du point puis code de l'image")
            Else
                MsgBox("The file must hold points and at least two fields: point code then image code")
            End If
            sfp.Close()
            Exit Sub
        End If

        ' Field 0 is the point code and field 1 the image code; both validators refuse a non-integer field.
        fieldpoint = sfp.Field(0).Name
        fieldpointID = 0
        ' Setting the index just before each call makes the position tests pass, so only the type
        ' test can refuse a field. Both validators always run, so two messages can appear in turn.
        ComboBox1_SelectionChangeCommitted(ButtonPOINT, e)
        fieldpoint_I = sfp.Field(1).Name
        fieldpointID_I = 1
        ComboBox4_SelectionChangeCommitted(ButtonPOINT, e)
        ' A refused field has its name set to Nothing by its validator, which is how this test
        ' detects it.
        If fieldpoint = Nothing Or fieldpoint_I = Nothing Then
            sfp.Close()
            Exit Sub
        End If

        ' chemimg and the path box change only after every check has passed.
        chemimg = OpenFileDialog1.FileName
        PathPOINT.Text = chemimg
        PathPOINT.SelectionStart = Len(PathPOINT.Text)
        PathPOINT.ScrollToCaret()
        PathPOINT_Click(PathPOINT, e)
    End Sub

    'Points de référence
    Private Sub ButtonPOINTb_Click(sender As Object, e As EventArgs) Handles ButtonPOINTb.Click
        ' Clears the field combo and fieldpointb before the dialog, so a cancelled load leaves no
        ' field chosen.
        sfpb.Close()
        ComboBox1b.Items.Clear()
        fieldpointb = Nothing
        OpenFileDialog1.Filter = sfpb.CdlgFilter
        If LN = "FR" Then
            OpenFileDialog1.Title = "Charger les points de référence"
        Else
            OpenFileDialog1.Title = "Load reference points"
        End If
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' A failed open exits before the path box is touched.
        If Not sfpb.Open(OpenFileDialog1.FileName) Then Exit Sub
        If sfpb.ShapefileType <> MapWinGIS.ShpfileType.SHP_POINT Or sfpb.NumShapes = 0 Then
            If LN = "FR" Then
                MsgBox("Le fichier doit être un fichier shapefile de type ponctuel non multipoint, sans valeurs Z/M !")
            Else
                MsgBox("The file must be a non-multipoint point shapefile without Z/M values!")
            End If
            sfpb.Close()
            PathPOINTb.Text = ""
            Exit Sub
        End If

        PathPOINTb.Text = OpenFileDialog1.FileName
        PathPOINTb.SelectionStart = Len(PathPOINTb.Text)
        PathPOINTb.ScrollToCaret()
        For i = 0 To sfpb.NumFields - 1
            ComboBox1b.Items.Add(sfpb.Field(i).Name)
        Next
        ' Giving focus raises ComboBox1b_GotFocus when the combo did not already have it, which
        ' fills the grid with sfpb before the list drops down.
        ComboBox1b.Focus()
        ComboBox1b.DroppedDown = True
    End Sub

    'Illustrations
    Private Sub ButtonC_Click(sender As Object, e As EventArgs) Handles ButtonC.Click
        ' Only the file in FileName is opened for the type check, and it is closed again at once.
        ' Every entry of FileNames is then appended to ListBox1.
        Dim sfc As New MapWinGIS.Shapefile
        OpenFileDialog1.Filter = sfc.CdlgFilter
        If LN = "FR" Then
            OpenFileDialog1.Title = "Charger des illustrations"
        Else
            OpenFileDialog1.Title = "Load backgrounds"
        End If
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        If Not sfc.Open(OpenFileDialog1.FileName) Then Exit Sub
        ' Accepts plain point, polyline and polygon files; any other type, such as Z/M or
        ' multipoint variants, is refused.
        If sfc.ShapefileType <> MapWinGIS.ShpfileType.SHP_POINT And sfc.ShapefileType <> MapWinGIS.ShpfileType.SHP_POLYLINE And sfc.ShapefileType <> MapWinGIS.ShpfileType.SHP_POLYGON Then
            If LN = "FR" Then
                MsgBox("Le fichier ne doit pas contenir de valeurs Z/M !")
            Else
                MsgBox("The file must not contain Z/M values!")
            End If
            sfc.Close()
            Exit Sub
        End If
        sfc.Close()

        ' maxsel and indexmax keep the last selection. Entries are appended without a duplicate
        ' test, so picking the same file twice lists it twice.
        maxsel = OpenFileDialog1.FileNames
        indexmax = maxsel.Count
        For index As Integer = 0 To indexmax - 1
            ' Slashes are turned into backslashes so every listed path uses the Windows separator.
            ListBox1.Items.Add(maxsel(index).Replace("/", "\"))
        Next
    End Sub

    Private Sub delc_Click(sender As Object, e As EventArgs) Handles delc.Click
        ' RemoveAt runs only with a selection. The grid is unbound because it may show the removed
        ' file's table.
        If ListBox1.SelectedIndex >= 0 Then
            ListBox1.Items.RemoveAt(ListBox1.SelectedIndex)
            DataGridView1.DataSource = Nothing
        End If
    End Sub

End Class
