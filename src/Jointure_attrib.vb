' Builds an attribute join between a map layer and a tab-separated text file, then writes the
' result as a new shapefile. On load the form picks a layer from one of the map controls on the
' Principal form and shows its attribute table. Button1 reads the text file into the shared
' tableau array, sets coljointure and lignejointure, and shows it in a grid. Button3 copies the
' layer's shapes and fields into the new file, adds one string field per imported column, and
' fills them from the first text row whose key matches. The two combo boxes choose the key columns
' and highlight them in their grids.
Imports System.IO
Public Class Jointure_attrib


    Private Sub Jointure_attrib_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Chargement de la table courante du projet
        Me.Owner = Principal
        Dim dtable As New DataTable
        Dim drok As DataRow
        Dim activeshapefile As New MapWinGIS.Shapefile

        ' Interfacex gives how many map controls exist and tabactif which one is active; if no
        ' branch matches, activeshapefile remains the object created above.
        If Interfacex = 3 Then
            If tabactif = 0 Then activeshapefile = Principal.AxMap1.GetObject(lay)
            If tabactif = 1 Then activeshapefile = Principal.AxMap2.GetObject(lay)
            If tabactif = 2 Then activeshapefile = Principal.AxMap3.GetObject(lay)
        End If
        If Interfacex = 2 Then
            If tabactif = 0 Then activeshapefile = Principal.AxMap1.GetObject(lay)
            If tabactif = 1 Then activeshapefile = Principal.AxMap2.GetObject(lay)
        End If
        If Interfacex = 1 Then
            If tabactif = 0 Then activeshapefile = Principal.AxMap1.GetObject(lay)
        End If
        ' Shapefile field types map to DataTable column types: integer to Int64, double to Double,
        ' and every other type to String.
        For i = 0 To activeshapefile.NumFields - 1
            If activeshapefile.Field(i).Type = MapWinGIS.FieldType.INTEGER_FIELD Then dtable.Columns.Add(activeshapefile.Field(i).Name, Type.GetType("System.Int64"))
            If activeshapefile.Field(i).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then dtable.Columns.Add(activeshapefile.Field(i).Name, Type.GetType("System.Double"))
            If activeshapefile.Field(i).Type <> MapWinGIS.FieldType.INTEGER_FIELD And activeshapefile.Field(i).Type <> MapWinGIS.FieldType.DOUBLE_FIELD Then dtable.Columns.Add(activeshapefile.Field(i).Name, Type.GetType("System.String"))

        Next
        For nn = 0 To activeshapefile.NumShapes - 1
            drok = dtable.NewRow
            For mm = 0 To activeshapefile.NumFields - 1
                ' Cells are written by position, so column mm of the row is field mm, matching the
                ' order the columns were added in.
                drok(mm) = activeshapefile.CellValue(mm, nn)
            Next
            dtable.Rows.Add(drok)
        Next

        DataGridView1.DataSource = dtable
        ComboBox1.Items.Clear()
        For i = 0 To activeshapefile.NumFields - 1
            ComboBox1.Items.Add(activeshapefile.Field(i).Name)
        Next
        ' Setting the index raises ComboBox1_SelectedIndexChanged, so the first field's header
        ' starts out bold.
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim dtable As New DataTable
        OpenFileDialog1.Filter = "Fichiers Texte tabulé (*.txt)|*.txt"
        OpenFileDialog1.Title = "Choisir un Fichier Texte tabulé"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then '... Si ouverture de fichier OK, on poursuit les traitements
            Dim sFileName As String '... Chemin et nom du fichier à ouvrir
            sFileName = OpenFileDialog1.FileName
            Dim drok As DataRow
            Dim rdr As StreamReader = New StreamReader(sFileName)
            Dim i As Integer = 0 '... compteur ligne du tableau d'import
            Dim j As Integer = 0 '... compteur colonne du tableau d'import
            ' coljointure takes the column count of the header line, the first line of the file.
            coljointure = 0
            While (Not rdr.EndOfStream)
                Dim s As String = rdr.ReadLine()
                Dim mots() As String


                mots = s.Split(vbTab)
                j = 0
                For Each mot As String In mots
                    ' Each tab-separated piece goes into row i of tableau at its column position,
                    ' so a field with no text between two tabs still takes a cell.
                    tableau(i, j) = mot
                    j = j + 1
                Next
                ' The header sets the width, and a shorter line gets empty cells up to it, so no
                ' cell of an earlier file is left.
                If i = 0 Then coljointure = j
                For jv As Integer = j To coljointure - 1
                    tableau(i, jv) = ""
                Next
                i = i + 1
            End While

            ComboBox2.Items.Clear()
            j = coljointure
            ' lignejointure counts the data lines after the header; a header plus 5 rows leaves i
            ' = 6 and lignejointure = 5, so the data sits in tableau rows 1 to 5.
            lignejointure = i - 1

            ' Grid columns and ComboBox2 items are both taken from the header in the same order,
            ' so ComboBox2.SelectedIndex is also a tableau column index.
            For nn = 0 To j - 1
                Dim dgcolum As New DataGridViewColumn
                dtable.Columns.Add(tableau(0, nn))
                ComboBox2.Items.Add(tableau(0, nn))
            Next
            ComboBox2.SelectedIndex = 0


            ' Starts at 1 because row 0 of tableau holds the header names.
            For nn = 1 To i - 1
                drok = dtable.NewRow
                For mm = 0 To j - 1
                    drok(mm) = tableau(nn, mm).ToString
                Next
                dtable.Rows.Add(drok)
            Next

        End If
        DataGridView2.DataSource = dtable
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim m_new As New MapWinGIS.Shapefile
        'Bouton ENREGISTRER
        'Tester si le fichier existe
        SaveFileDialog1.Filter = "Shapefile(*.shp)|*.shp"
        SaveFileDialog1.Title = "Jointure Attributaire"
        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            sFileName = Me.SaveFileDialog1.FileName

            If File.Exists(SaveFileDialog1.FileName) Then
                ' Le fichier existe déjà: On le supprime 
                Try
                    Dim short9, sNewDBF, sNewSHX, sNewPRJ As String
                    ' Dropping the last four characters removes the extension, so roads.shp gives
                    ' roads, and the companion files roads.DBF, roads.SHX and roads.PRJ are
                    ' deleted with it.
                    short9 = Strings.Left(sFileName, Len(sFileName) - 4)
                    sFileName = short9 + ".shp"
                    sNewDBF = short9 + ".DBF"
                    sNewSHX = short9 + ".SHX"
                    sNewPRJ = short9 + ".PRJ"
                    My.Computer.FileSystem.DeleteFile(sFileName)
                    If File.Exists(sNewDBF) Then My.Computer.FileSystem.DeleteFile(sNewDBF)
                    If File.Exists(sNewSHX) Then My.Computer.FileSystem.DeleteFile(sNewSHX)
                    If File.Exists(sNewPRJ) Then My.Computer.FileSystem.DeleteFile(sNewPRJ)
                Catch myexception As Exception
                    ' If a delete fails, the message is shown and the sub exits before the form is
                    ' closed.
                    MsgBox(myexception.ToString)
                    Exit Sub
                End Try
            End If
            ' layactif is called before activshapefile is read; that layer's shape type and fields
            ' define the new file.
            Call layactif()
            Dim nouv_st As MapWinGIS.ShpfileType

            nouv_st = activshapefile.ShapefileType

            result = m_new.CreateNew(sFileName, nouv_st)
            ' Shape and table editing must be started before fields, shapes and cell values can be
            ' added; both are stopped with saving at the end.
            m_new.StartEditingShapes(True)
            m_new.StartEditingTable()

            For nj = 0 To activshapefile.NumFields - 1
                Dim chai As String = activshapefile.Field(nj).Name
                Dim chail As MapWinGIS.FieldType = activshapefile.Field(nj).Type
                m_new.EditAddField(chai, chail, 10, 50)
            Next
            'Ajout des nouveaux noms d'attributs de la table auxiliaire
            'Attention : vérifier si les noms d'attributs n'existent pas déjà dans la table
            'Attibuer de nouveaux noms si nécessaire
            For nl = 0 To coljointure - 1
                Dim chai As String = tableau(0, nl)
                Dim chail As MapWinGIS.FieldType
                For nn = 0 To activshapefile.NumFields - 1
                    ' A name that equals a layer field gets a "1" suffix, so an imported NOM
                    ' becomes NOM1 when the layer already has NOM.
                    If chai = activshapefile.Field(nn).Name Then chai = chai & "1"
                Next
                ' Joined fields are always created as strings, whatever the text holds.
                chail = MapWinGIS.FieldType.STRING_FIELD
                m_new.EditAddField(chai, chail, 10, 50)
            Next

            'Copie des enregistrements
            For nl = 0 To activshapefile.NumShapes - 1
                Dim shpe As New MapWinGIS.Shape
                shpe = activshapefile.Shape(nl)
                ' The shape is inserted at the same index it has in the layer, so the cell values
                ' copied at (nj, nl) line up with it.
                m_new.EditInsertShape(shpe, nl)
                For nj = 0 To activshapefile.NumFields - 1
                    m_new.EditCellValue(nj, nl, activshapefile.CellValue(nj, nl))
                Next
            Next

            'Ajout des champs de la table auxiliaire
            Dim valeurchaine As String
            Dim nc As Integer = activshapefile.NumFields
            For nl = 0 To activshapefile.NumShapes - 1
                ' ComboBox1 was filled in field order, so its index is the layer's key field; the
                ' value is compared as a string against each imported row.
                valeurchaine = activshapefile.CellValue(ComboBox1.SelectedIndex, nl).ToString
                For nx = 1 To lignejointure
                    Dim valuejoint As String = tableau(nx, ComboBox2.SelectedIndex).ToString
                    If tableau(nx, ComboBox2.SelectedIndex).ToString = valeurchaine.ToString Then
                        ' Joined values go into the fields that start just after the layer's own
                        ' fields; a layer with 3 fields and a file with 2 columns fills fields 3
                        ' and 4.
                        nc = activshapefile.NumFields
                        For nf = 0 To coljointure - 1
                            Dim valeur = tableau(nx, nf).ToString
                            Dim vect6 As String = tableau(nx, nf).ToString
                            Dim vvect6 As Object = vect6
                            m_new.EditCellValue(nc, nl, vvect6)
                            nc = nc + 1
                        Next
                        ' Only the first matching text row is used; a shape with no match keeps
                        ' its joined fields empty.
                        Exit For
                    End If
                Next
            Next
            m_new.StopEditingShapes(True, True)
            m_new.StopEditingTable(True)
        End If



        ' The form closes whether the save went ahead or the dialog was cancelled.
        Me.Close()

    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Dim i As Integer
        ' Any failing statement, such as an index of -1 or a grid with no columns, is skipped
        ' instead of stopping the handler.
        On Error Resume Next
        ' Every header is reset to regular first so only the selected key column stays bold.
        For i = 0 To DataGridView1.ColumnCount - 1
            DataGridView1.Columns(i).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Regular)
        Next
        DataGridView1.Columns(ComboBox1.SelectedIndex).HeaderCell.Style.Font = New Font(DataGridView1.Font, FontStyle.Bold)
        ' Scrolls the grid so the selected key column is the first one shown.
        DataGridView1.FirstDisplayedScrollingColumnIndex = ComboBox1.SelectedIndex

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim i As Integer
        On Error Resume Next
        ' Same highlighting as for the layer grid, applied to the imported table and its key
        ' column.
        For i = 0 To DataGridView2.ColumnCount - 1
            DataGridView2.Columns(i).HeaderCell.Style.Font = New Font(DataGridView2.Font, FontStyle.Regular)
        Next
        DataGridView2.Columns(ComboBox2.SelectedIndex).HeaderCell.Style.Font = New Font(DataGridView2.Font, FontStyle.Bold)
        DataGridView2.FirstDisplayedScrollingColumnIndex = ComboBox2.SelectedIndex

    End Sub

End Class
