''' <summary>
''' Builds a field-calculator dialog. Load fills ListBox1 with every attribute field of the current
''' shapefile and ComboBox1 with all fields except ID. The user builds a bracketed expression in the
''' Calcul text box by double-clicking fields, pressing operator buttons or typing. The shared
''' positionToSearch value holds the insertion point: KeyUp and MouseUp copy the caret into it, and
''' every insert advances it by the inserted length. Button8 evaluates the expression per shape
''' through the shapefile table's Calculate, writes each result into the chosen field, then rebuilds
''' and rebinds the attribute grid taken from tables. Which shapefile is used depends on nomtable,
''' Interfacex and tabactif.
''' </summary>
Public Class Calculatrice

    Private Sub Calculatrice_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close path, including Button1's Me.Close.
        Call activmenutable()
    End Sub

    Private Sub Calculatrice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Making Principal the owner keeps the dialog above the main window and minimized with it.
        Me.Owner = Principal
        Dim j As Integer
        ListBox1.Items.Clear()
        ' The insertion point resets to 0, so the first insert goes at the start of an empty
        ' expression.
        positionToSearch = 0
        ' RadioButton1 is the default mode; Button8 treats anything other than RadioButton2 being
        ' checked as calculating every shape.
        Me.RadioButton1.Checked = True

        ' For Images_EM and images_EG under Interfacex 3, the fields come from selshapefile3 and
        ' selshapefile2 instead of a map layer, and the GoTo 10 after each loop skips the map
        ' lookup below. ListBox1 gets every field in order, so its index equals the field index
        ' used in ListBox1_DoubleClick, while ComboBox1 omits ID.
        If nomtable = "Images_EM" And Interfacex = 3 Then
            For j = 0 To selshapefile3.NumFields - 1
                Dim nom As String = selshapefile3.Field(j).Name
                ListBox1.Items.Add(nom)
                If Not nom = "ID" Then ComboBox1.Items.Add(nom)
            Next
            GoTo 10
        End If
        If nomtable = "images_EG" And Interfacex = 3 Then
            For j = 0 To selshapefile2.NumFields - 1
                Dim nom As String = selshapefile2.Field(j).Name
                ListBox1.Items.Add(nom)
                If Not nom = "ID" Then ComboBox1.Items.Add(nom)
            Next
            GoTo 10
        End If



        ' A fresh Shapefile is the fallback when no branch below matches, for example Interfacex 1
        ' with tabactif 1. Interfacex bounds which maps are searched for layer lay: 3 allows
        ' AxMap1 to AxMap3, 2 allows AxMap1 and AxMap2, 1 only AxMap1.
        Dim shapefile As MapWinGIS.Shapefile
        shapefile = New MapWinGIS.Shapefile
        If Interfacex = 3 Then
            If tabactif = 0 Then shapefile = Principal.AxMap1.GetObject(lay)
            If tabactif = 1 Then shapefile = Principal.AxMap2.GetObject(lay)
            If tabactif = 2 Then shapefile = Principal.AxMap3.GetObject(lay)
        End If

        If Interfacex = 2 Then
            If tabactif = 0 Then shapefile = Principal.AxMap1.GetObject(lay)
            If tabactif = 1 Then shapefile = Principal.AxMap2.GetObject(lay)
        End If

        If Interfacex = 1 Then
            If tabactif = 0 Then shapefile = Principal.AxMap1.GetObject(lay)
        End If

        ' ComboBox1 skips ID, so when ID is field 0 its index is one less than the field index;
        ' Button8 relies on that through calchamp + 1.
        For j = 0 To (shapefile.NumFields - 1)
            Dim nom As String = shapefile.Field(j).Name
            ListBox1.Items.Add(nom)
            If Not nom = "ID" Then ComboBox1.Items.Add(nom)
        Next
10:     ComboBox1.SelectedItem = Nothing
    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        ' k is a field index because Load added every field to ListBox1 in field order; -1 means
        ' nothing is selected.
        Dim k As Integer = ListBox1.SelectedIndex
        If k < 0 Then Exit Sub
        Dim chaine As String
        ' layactif runs first, before activshapefile is read below.
        Call layactif()
        If (Not nomtable = "Images_EM" And Not nomtable = "images_EG") Or (nomtable = "Images_EM" And Interfacex = 2) Then chaine = activshapefile.Field(k).Name
        If nomtable = "images_EG" Then chaine = selshapefile2.Field(k).Name
        If nomtable = "Images_EM" And Interfacex = 3 Then chaine = selshapefile3.Field(k).Name
        ' Example: field Surface becomes "[Surface]", nine characters long.
        chaine = "[" & chaine & "]"
        Calcul.Focus()
        ' With a selection, the bracketed name replaces it; otherwise it is inserted at
        ' positionToSearch. Example: empty text at position 0 plus "[Surface]" gives that text and
        ' moves the position to 9.
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = chaine
            ' After a selection is replaced, SelectionStart sits just after the new text, so the
            ' stored position follows it.
            positionToSearch = Calcul.SelectionStart
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, chaine)
            Calcul.SelectionStart = positionToSearch + Len(chaine)
            ' The stored position moves past the bracketed name.
            positionToSearch = positionToSearch + Len(chaine)
        End If
    End Sub

    ''' <summary>
    ''' Each operator button (+, -, *, /, parentheses) follows the same pattern: replace the
    ''' selection, or insert one character at positionToSearch and move both caret and position on
    ''' by 1. Example: text "[A]" at position 3 becomes "[A]+" with position 4.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Calcul.Focus()
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = "+"
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, "+")
            Calcul.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Calcul.Focus()
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = "-"
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, "-")
            Calcul.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Calcul.Focus()
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = "*"
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, "*")
            Calcul.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Calcul.Focus()
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = "/"
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, "/")
            Calcul.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Calcul.Focus()
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = "("
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, "(")
            Calcul.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Calcul.Focus()
        If Calcul.SelectionLength > 0 Then
            Calcul.SelectedText = ")"
        Else
            Calcul.SelectionStart = positionToSearch
            Calcul.Text = Calcul.Text.Insert(Calcul.SelectionStart, ")")
            Calcul.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    ''' <summary>
    ''' Typing or arrow keys move the caret, so the stored insertion point is refreshed after every
    ''' key release.
    ''' </summary>
    Private Sub Calcul_KeyUp(sender As Object, e As KeyEventArgs) Handles Calcul.KeyUp
        positionToSearch = Calcul.SelectionStart
    End Sub


    ''' <summary>
    ''' Applies the expression in Calcul to an attribute table and writes each result to the field
    ''' chosen in ComboBox1. Each of the three branches ends with GoTo 10 or falls through to the
    ''' label, so at most one of them runs.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim chaine As String
        Dim resultat As Object, valid As String

        ' Default branch: layers other than the two image tables, plus Images_EM when Interfacex
        ' is 2. Not binds tighter than And, so the first part reads as (not Images_EM) and (not
        ' images_EG).
        If (Not nomtable = "Images_EM" And Not nomtable = "images_EG") Or (nomtable = "Images_EM" And Interfacex = 2) Then
            If ComboBox1.SelectedItem = Nothing Then
                MsgBox("Choisissez un champ de destination pour le calcul")
                Exit Sub
            End If
            Call layactif()
            Call tabact()
            ' The grid key joins tab and layer as text. For example, tabactif 1 and lay 3 give
            ' "13", which is looked up in tables below.
            cletabsel = tabactif.ToString() & lay.ToString()
            valid = "calcul invalide"

            chaine = Calcul.Text
            selshapefile.StartEditingTable()
            selshapefile.StartEditingShapes()
            ' RadioButton2 limits the calculation to the selected shapes of selshapefile;
            ' otherwise every shape of activshapefile is computed.
            If RadioButton2.Checked Then
                If selshapefile.NumSelected > 0 Then
                    For i = 0 To selshapefile.NumShapes - 1
                        If selshapefile.ShapeSelected(i) Then
                            ' Calculate evaluates the expression for row i and returns the value
                            ' in resultat and any error text in valid. In VB, comparing a String
                            ' to Nothing tests for an empty string, so any non-empty error message
                            ' aborts the run.
                            selshapefile.Table.Calculate(chaine, i, resultat, valid)
                            If Not valid = Nothing Then
                                MsgBox("Calcul invalide")
                                ' Passing False ends editing without applying changes, so results
                                ' already written to earlier rows in this pass are not kept.
                                selshapefile.StopEditingTable(False)
                                selshapefile.StopEditingShapes(False)
                                Exit Sub
                            End If
                            ' calchamp + 1 skips the ID field left out of ComboBox1. Results are
                            ' stored as text through ToString, whatever the field type.
                            selshapefile.EditCellValue(calchamp + 1, i, resultat.tostring)
                        End If
                    Next
                    selshapefile.StopEditingTable()
                    selshapefile.StopEditingShapes()
                Else
                    MsgBox("La sélection est vide")
                    Exit Sub
                End If
            Else
                activshapefile.StartEditingTable()
                activshapefile.StartEditingShapes()
                For i = 0 To activshapefile.NumShapes - 1
                    activshapefile.Table.Calculate(chaine, i, resultat, valid)
                    If Not valid = Nothing Then
                        MsgBox("Calcul invalide")
                        activshapefile.StopEditingTable(False)
                        activshapefile.StopEditingShapes(False)
                        Exit Sub
                    End If
                    activshapefile.EditCellValue(calchamp + 1, i, resultat.tostring)
                Next
                activshapefile.StopEditingTable()
                activshapefile.StopEditingShapes()
            End If

            ' A new DataTable is filled from activshapefile and bound to the grid under cletabsel,
            ' so the computed values appear.
            Dim data, dataSel As New DataTable
            Dim datatable2 As New DataTable
            Dim row As DataRow

            tablex = tables.Item(cletabsel)
            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            For j = 0 To activshapefile.NumFields - 1

                ' Column types follow the field types: INTEGER_FIELD maps to Int64, DOUBLE_FIELD
                ' to Double, and anything else to String.
                If activshapefile.Field(j).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    data.Columns.Add(activshapefile.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf activshapefile.Field(j).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    data.Columns.Add(activshapefile.Field(j).Name, Type.GetType("System.Double"))
                Else
                    data.Columns.Add(activshapefile.Field(j).Name, Type.GetType("System.String"))
                End If
            Next

            For i = 0 To activshapefile.NumShapes - 1
                row = data.NewRow
                For j = 0 To activshapefile.NumFields - 1
                    row.Item(j) = activshapefile.CellValue(j, i)
                Next
                data.Rows.Add(row)
            Next

            ' Rebinding replaces the grid's previous source. ClearSelection drops the default
            ' selection before rows are selected again from shapes.
            tablex.DataGridView1.DataSource = data
            tablex.DataGridView1.ClearSelection()
            ' The grid scrolls so the calculated column is the first one visible, unless that
            ' column is frozen.
            If tablex.DataGridView1.Columns(calchamp + 1).Frozen = False Then
                ' Once set, Resume Next stays active for the rest of the handler, so a failing
                ' scroll or row selection below is skipped without a message.
                On Error Resume Next 'permet de continuer la procédure en cas d'erreur
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = calchamp + 1
            End If
            If selshapefile.NumSelected = 0 Then
                Exit Sub
            End If
            ' Rows are selected again only when codeactiv equals codeselect. shapes holds the row
            ' indices and rowsel the row to scroll to.
            If codeactiv = codeselect Then
                For i = 0 To shapes.Length - 1
                    tablex.DataGridView1.Rows(shapes(i)).Selected = True
                Next
            End If
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel

            ' Jumps to the final Exit Sub so the image-table branches are not also tested.
            GoTo 10
        End If

        ' images_EG branch: the same steps on selshapefile2, computing over the selected shapes or
        ' all shapes, then refreshing the grid stored under cletabsel3.
        If nomtable = "images_EG" Then

            If ComboBox1.SelectedItem = Nothing Then
                MsgBox("Choisissez un champ de destination pour le calcul")
                Exit Sub
            End If
            Dim resultat2 As Object, valid2 As String
            valid2 = "calcul invalide"

            chaine = Calcul.Text
            selshapefile2.StartEditingTable()
            selshapefile2.StartEditingShapes()
            If RadioButton2.Checked Then
                If selshapefile2.NumSelected > 0 Then
                    For i = 0 To selshapefile2.NumShapes - 1
                        If selshapefile2.ShapeSelected(i) Then
                            selshapefile2.Table.Calculate(chaine, i, resultat2, valid2)
                            If Not valid2 = Nothing Then
                                MsgBox("Calcul invalide")
                                selshapefile2.StopEditingTable(False)
                                selshapefile2.StopEditingShapes(False)
                                Exit Sub
                            End If
                            selshapefile2.EditCellValue(calchamp + 1, i, resultat2.tostring)
                        End If
                    Next
                    selshapefile2.StopEditingTable()
                    selshapefile2.StopEditingShapes()
                Else
                    MsgBox("La sélection est vide")
                    Exit Sub
                End If
            Else
                ' In all-shapes mode this branch computes on selshapefile2 itself, whose editing
                ' was already started above.
                For i = 0 To selshapefile2.NumShapes - 1
                    selshapefile2.Table.Calculate(chaine, i, resultat2, valid2)
                    If Not valid2 = Nothing Then
                        MsgBox("Calcul invalide")
                        selshapefile2.StopEditingTable(False)
                        selshapefile2.StopEditingShapes(False)
                        Exit Sub
                    End If
                    selshapefile2.EditCellValue(calchamp + 1, i, resultat2.tostring)
                Next
                selshapefile2.StopEditingTable()
                selshapefile2.StopEditingShapes()
            End If

            Dim data2, dataSel2 As New DataTable
            Dim datatable3 As New DataTable
            Dim row2, rowsel2 As DataRow

            tablex = tables.Item(cletabsel3)

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            For j = 0 To selshapefile2.NumFields - 1
                If selshapefile2.Field(j).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    data2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile2.Field(j).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    data2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.Double"))
                Else
                    data2.Columns.Add(selshapefile2.Field(j).Name, Type.GetType("System.String"))
                End If
            Next

            For i = 0 To selshapefile2.NumShapes - 1
                row2 = data2.NewRow
                For j = 0 To selshapefile2.NumFields - 1
                    row2.Item(j) = selshapefile2.CellValue(j, i)
                Next
                data2.Rows.Add(row2)
            Next

            ' The rebuilt table mirrors selshapefile2 row for row, so shape index i is grid row i.
            tablex.DataGridView1.DataSource = data2

            tablex.DataGridView1.ClearSelection()
            If tablex.DataGridView1.Columns(calchamp + 1).Frozen = False Then
                On Error Resume Next 'permet de continuer la procédure en cas d'erreur
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = calchamp + 1
            End If

            If selshapefile2.NumSelected = 0 Then
                Exit Sub
            End If
            ' Here the rows in shapes are selected again whenever selshapefile2 has a selection,
            ' with no codeactiv check.
            For i = 0 To shapes.Length - 1
                tablex.DataGridView1.Rows(shapes(i)).Selected = True
            Next
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
            GoTo 10
        End If

        ' Images_EM under Interfacex 3: the same steps on selshapefile3, refreshing the grid
        ' stored under cletabsel2.
        If nomtable = "Images_EM" And Interfacex = 3 Then

            If ComboBox1.SelectedItem = Nothing Then
                MsgBox("Choisissez un champ de destination pour le calcul")
                Exit Sub
            End If
            Dim resultat3 As Object, valid3 As String

            valid3 = "calcul invalide"

            chaine = Calcul.Text
            selshapefile3.StartEditingTable()
            selshapefile3.StartEditingShapes()
            If RadioButton2.Checked Then
                If selshapefile3.NumSelected > 0 Then
                    For i = 0 To selshapefile3.NumShapes - 1
                        If selshapefile3.ShapeSelected(i) Then
                            selshapefile3.Table.Calculate(chaine, i, resultat3, valid3)
                            If Not valid3 = Nothing Then
                                MsgBox("Calcul invalide")
                                selshapefile3.StopEditingTable(False)
                                selshapefile3.StopEditingShapes(False)
                                Exit Sub
                            End If
                            ' As in the other branches, calchamp + 1 turns the ComboBox1 index
                            ' into the field index.
                            selshapefile3.EditCellValue(calchamp + 1, i, resultat3.tostring)
                        End If
                    Next
                    selshapefile3.StopEditingTable()
                    selshapefile3.StopEditingShapes()
                Else
                    MsgBox("La sélection est vide")
                    Exit Sub
                End If
            Else
                For i = 0 To selshapefile3.NumShapes - 1
                    selshapefile3.Table.Calculate(chaine, i, resultat3, valid3)
                    If Not valid3 = Nothing Then
                        MsgBox("Calcul invalide")
                        selshapefile3.StopEditingTable(False)
                        selshapefile3.StopEditingShapes(False)
                        Exit Sub
                    End If
                    selshapefile3.EditCellValue(calchamp + 1, i, resultat3.tostring)
                Next
                selshapefile3.StopEditingTable()
                selshapefile3.StopEditingShapes()
            End If

            Dim data3, dataSel3 As New DataTable
            Dim datatable4 As New DataTable
            Dim row3, rowsel3 As DataRow

            tablex = tables.Item(cletabsel2)

            tablex.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
            tablex.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.BackColor = Color.White
            tablex.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

            For j = 0 To selshapefile3.NumFields - 1
                If selshapefile3.Field(j).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    data3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.Int64"))
                ElseIf selshapefile3.Field(j).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                    data3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.Double"))
                Else
                    data3.Columns.Add(selshapefile3.Field(j).Name, Type.GetType("System.String"))
                End If
            Next

            For i = 0 To selshapefile3.NumShapes - 1
                row3 = data3.NewRow
                For j = 0 To selshapefile3.NumFields - 1
                    row3.Item(j) = selshapefile3.CellValue(j, i)
                Next
                data3.Rows.Add(row3)
            Next

            tablex.DataGridView1.DataSource = data3

            tablex.DataGridView1.ClearSelection()
            If tablex.DataGridView1.Columns(calchamp + 1).Frozen = False Then
                On Error Resume Next 'permet de continuer la procédure en cas d'erreur
                tablex.DataGridView1.FirstDisplayedScrollingColumnIndex = calchamp + 1
            End If

            ' With no selection, the handler ends after the refresh; otherwise the rows in shapes
            ' are selected and the grid scrolls to rowsel.
            If selshapefile3.NumSelected = 0 Then
                Exit Sub
            End If
            For i = 0 To shapes.Length - 1
                tablex.DataGridView1.Rows(shapes(i)).Selected = True
            Next
            tablex.DataGridView1.FirstDisplayedScrollingRowIndex = rowsel
        End If

10:     Exit Sub
    End Sub

    ''' <summary>
    ''' Clicking in Calcul moves the caret, so the insertion point follows it.
    ''' </summary>
    Private Sub Calcul_MouseUp(sender As Object, e As MouseEventArgs) Handles Calcul.MouseUp
        positionToSearch = Calcul.SelectionStart
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' calchamp is -1 after Load clears ComboBox1. Button8 refuses to run until an item is
        ' chosen, so calchamp is at least 0 whenever it is used there.
        calchamp = ComboBox1.SelectedIndex
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Closing raises FormClosed, which calls activmenutable.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Selecting an item inserts nothing; fields are added to the expression only on double-click.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub
End Class
