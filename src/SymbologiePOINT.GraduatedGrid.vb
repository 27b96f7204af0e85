' Handles the graduated-class grid and point-symbol controls of a point symbology form. Each edit
' is written straight into the categories or default drawing options of the shared activshapefile,
' and then the map and legend chosen by tabactif and Interfacex are redrawn. In the grid, clicking
' column 2 picks a fill colour, editing column 3 renames a category, and editing column 4 is
' parsed into a numeric range expression. That expression is applied, its shapes are counted, and
' the discretisation statistics are reprinted. ComboBox2 supplies the field name the range
' expressions are built on.
Imports MapWinGIS
Partial Public Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents ComboBox2 As ComboBox
    ''' <summary>
    ''' Grid rows line up one-to-one with activshapefile.Categories by index; column 2 shows the
    ''' fill colour, 3 the class name, 4 the range expression and 5 the number of shapes in the
    ''' class.
    ''' </summary>
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents CheckBox9 As CheckBox
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents ListView3 As ListView

    ''' <summary>
    ''' RowIndex is used directly as the category index, and the header row (-1) is excluded. The
    ''' map refresh below runs on every click, even when the dialog is cancelled or another column
    ''' was clicked.
    ''' </summary>
    Private Sub DataGridView2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick
        If e.ColumnIndex = 2 And e.RowIndex >= 0 Then
            Dim colora As New System.Drawing.Color
            Dim a, b, c As Integer
            Dim d As New Color
            If Principal.ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                colora = Principal.ColorDialog1.Color
                a = colora.R
                b = colora.G
                c = colora.B
                ' RGB packs red into the low byte (R + G*256 + B*65536), the same ordering
                ' FromWin32 reads back, so pure red 255,0,0 gives 255 both as FillColor and as the
                ' cell colour.
                colP = Convert.ToUInt32(RGB(a, b, c))

                Activshapefile.Categories(e.RowIndex).DrawingOptions.FillColor = colP

                d = System.Drawing.ColorTranslator.FromWin32(colP)
                DataGridView2.Rows(e.RowIndex).Cells(2).Style.BackColor = d
                DataGridView2.Rows(e.RowIndex).Cells(2).Selected = False
                DataGridView2.Rows(e.RowIndex).Cells(2).ToString()
            End If

        End If
        DataGridView2.Refresh()
        DataGridView2.Update()

        '****Actualisation carte et legende****
        Select Case tabactif
            ' tabactif picks the map/legend pair: 0 is AxMap1/Legend1 and 2 is AxMap3/Legend3. For
            ' 1, Interfacex values 0 to 3 use AxMap2/Legend2 and 4 uses AxMap3/Legend3. Any other
            ' value redraws nothing.
            Case 0
                Principal.AxMap1.Redraw()
                Contrôle.Legend1.Refresh()

            Case 1
                If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Or Interfacex = 2 Then
                    Principal.AxMap2.Redraw()
                    Contrôle.Legend2.Refresh()
                End If
                If Interfacex = 4 Then
                    Principal.AxMap3.Redraw()
                    Contrôle.Legend3.Refresh()
                End If

                Exit Select
            Case 2
                Principal.AxMap3.Redraw()
                Contrôle.Legend3.Refresh()
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' The ListView item index selects the default point symbol, and the index is also kept in
    ''' shapeu. SelectedIndexChanged also fires when the selection is cleared; intSelIndex then
    ''' keeps its default 0, so the square case runs.
    ''' </summary>
    Private Sub ListView3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView3.SelectedIndexChanged
        Dim sk As tkDefaultPointSymbol
        Dim intSelIndex As Integer
        If ListView3.SelectedItems.Count > 0 Then
            intSelIndex = ListView3.SelectedItems(0).Index
            shapeu = intSelIndex
        End If

        Select Case intSelIndex
            Case 0
                sk = tkDefaultPointSymbol.dpsSquare
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 1
                sk = tkDefaultPointSymbol.dpsCircle
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 2
                sk = tkDefaultPointSymbol.dpsDiamond
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 3
                sk = tkDefaultPointSymbol.dpsTriangleUp
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 4
                sk = tkDefaultPointSymbol.dpsTriangleDown
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 5
                sk = tkDefaultPointSymbol.dpsTriangleLeft
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 6
                sk = tkDefaultPointSymbol.dpsTriangleRight
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 7
                sk = tkDefaultPointSymbol.dpsCross
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
                ' Items 7 and 10 share the cross shape and differ only in PointSidesRatio (0.5 vs
                ' 0.1), as do 8/11 and 12/13. Cases that set no ratio keep whatever ratio an
                ' earlier choice left.
                activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5
            Case 8
                sk = tkDefaultPointSymbol.dpsXCross
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
                activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5
            Case 9
                sk = tkDefaultPointSymbol.dpsStar
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
            Case 10
                sk = tkDefaultPointSymbol.dpsCross
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
                activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.1
            Case 11
                sk = tkDefaultPointSymbol.dpsXCross
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
                activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.1
            Case 12
                sk = tkDefaultPointSymbol.dpsAsterisk
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
                activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5
            Case 13
                sk = tkDefaultPointSymbol.dpsAsterisk
                activshapefile.DefaultDrawingOptions.SetDefaultPointSymbol(sk)
                activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.1
        End Select

    End Sub

    ''' <summary>
    ''' Column 3 edits only rename the category. Column 4 edits rebuild the class range from
    ''' whatever numbers the user typed, clamp them to min/max, apply the expression, recount shapes
    ''' and refresh statistics and map.
    ''' </summary>
    Private Sub DataGridView2_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellValidated
        Dim comp As Integer
        Dim a As Integer
        Dim expression As String
        Dim f As Integer = ComboBox2.SelectedIndex
        Dim var As String = ComboBox2.SelectedItem
        Dim y As String
        Dim val As String
        If e.ColumnIndex = 3 Then
            ' From here on, any runtime error, such as calling ToString on an empty cell, skips to
            ' the next statement for the rest of the procedure.
            On Error Resume Next
            val = DataGridView2.Rows(e.RowIndex).Cells(3).Value.ToString()
            activshapefile.Categories(e.RowIndex).Name = val
            Select Case tabactif
                Case 0
                    Contrôle.Legend1.Refresh()
                Case 1
                    If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Or Interfacex = 2 Then
                        Contrôle.Legend2.Refresh()
                    End If
                    If Interfacex = 4 Then
                        Contrôle.Legend3.Refresh()
                    End If
                Case 2
                    Contrôle.Legend3.Refresh()
            End Select
        End If
        If e.ColumnIndex = 4 Then
            ' Up to 51 parsed numbers fit in r, but only r(0) and r(1) are used as the lower and
            ' upper bounds; a bound that was never parsed stays 0.
            Dim r As Double() = New Double(50) {}
            Dim k As Integer = 0
            Dim i As Integer = e.RowIndex
            Dim n As Integer

            If DataGridView2.Rows(e.RowIndex).Cells(4).Value Is Nothing Then
                ' An empty cell is treated as the range 0 to 0, which clamping then moves into
                ' [min, max].
                val = "0 0"
            Else
                val = DataGridView2.Rows(e.RowIndex).Cells(4).Value.ToString()

            End If

            ' The stripping turns either an expression or a class name into space-separated
            ' numbers. With var "POP", "[POP]>=10 AND [POP]<20" becomes "10  20", and "[10 ; 20["
            ' becomes "10   20". Splitting on spaces leaves empty tokens, which IsNumeric rejects.
            ' "<=" has already lost its "<" here, so the "=" removal deletes the rest.
            y = val
            y = Replace(y, "[", "")
            y = Replace(y, "]", "")
            y = Replace(y, ">=", "")
            y = Replace(y, "<", "")
            y = Replace(y, var, "")
            y = Replace(y, "<=", "")
            y = Replace(y, "AND", "")
            y = Replace(y, "=", "")
            y = Replace(y, "/", " ")
            y = Replace(y, "\", " ")
            y = Replace(y, "*", " ")
            y = Replace(y, "_", " ")
            y = Replace(y, ";", " ")
            'Découpage de la chaine de caractère dés qu'un espace est détecté
            On Error Resume Next
            activshapefile.Categories(i).Name = y
            y = activshapefile.Categories(i).Name.ToString
            Dim chaine As String() = Split(y, " ")
            Dim val1 As String
            k = 0

            ' Each numeric token is clamped into the shared min and max, so with min 0 and max 100
            ' the input "-5 120" gives bounds 0 and 100.
            For n = 0 To chaine.Length - 1
                val1 = chaine(n)
                If IsNumeric(chaine(n)) Then
                    r(k) = Double.Parse(chaine(n))
                    If r(k) < min Then
                        r(k) = min
                    End If
                    If r(k) > max Then
                        r(k) = max
                    End If
                    k += 1
                End If
            Next
            ' Every class but the last is half-open (>= lower AND < upper); the last uses <= so a
            ' value equal to the upper bound still falls into a class. For example, "[POP]>=80 AND
            ' [POP]<=100".
            If i < activshapefile.Categories.Count - 1 Then
                expression = "[" & var & "]" & ">=" & r(0) & " AND " & "[" & var & "]" & "<" & r(1)
            Else
                expression = "[" & var & "]" & ">=" & r(0) & " AND " & "[" & var & "]" & "<=" & r(1)
            End If
            activshapefile.Categories(e.RowIndex).Name = expression
            activshapefile.Categories(e.RowIndex).Expression = expression
            DataGridView2.Rows(e.RowIndex).Cells(4).Value = expression
            activshapefile.Categories(e.RowIndex).Expression = expression
            'Application des restrictions apportées pour chaque categorie
            activshapefile.Categories.ApplyExpressions()
            ' The display name uses interval notation, "[10 ; 20[" or "[10 ; 20]" for the last
            ' class, which the stripping above can parse again on a later edit.
            If i < activshapefile.Categories.Count - 1 Then
                activshapefile.Categories(i).Name = "[" & r(0).ToString & " ; " & r(1) & "["
            Else
                activshapefile.Categories(i).Name = "[" & r(0).ToString & " ; " & r(1) & "]"
            End If
            DataGridView2.Rows(e.RowIndex).Cells(3).Value = activshapefile.Categories(i).Name.ToString()
            DataGridView2.Refresh()

            'Enregistrer dans la datagridview le nombre de polygones par categorie (effectif)
            For n = 0 To activshapefile.NumShapes - 1
                ' Counts the shapes whose category index equals this row. The result goes into
                ' column 5, and comp is reset afterwards.
                a = activshapefile.ShapeCategory(n)
                If (a = e.RowIndex) Then
                    comp = comp + 1
                End If
            Next

            On Error Resume Next
            DataGridView2.Rows(e.RowIndex).Cells(5).Value = comp
            comp = 0

            Dim colora As System.Drawing.Color
            ' The fill colour is taken back from column 2's background so the category keeps the
            ' colour shown in the grid after its expression changes.
            colora = DataGridView2.Rows(e.RowIndex).Cells(2).Style.BackColor
            Dim Rg, V, B As Integer
            Rg = colora.R
            V = colora.G
            B = colora.B
            Dim colorP As Integer = Convert.ToUInt32(RGB(Rg, V, B))
            activshapefile.Categories(e.RowIndex).DrawingOptions.FillColor = colorP
            ' The statistics printed next are shared fields read right after vardiscret. Several
            ' are rounded to 7 decimals in place, so the shared values themselves lose that
            ' precision.
            Call vardiscret()
            Statdiscret.RichTextBox1.Text = ""
            ' LN "FR" selects French labels; any other value gives English.
            If LN = "FR" Then
                Statdiscret.RichTextBox1.Text += "Effectif : " & compte.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Minimum : " & min.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Maximum : " & max.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Etendue : " & étendue.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Somme : " & somme.ToString & vbNewLine
                moyenne = Math.Round(moyenne, 7)
                Statdiscret.RichTextBox1.Text += "Moyenne: " & moyenne.ToString & vbNewLine
                médiane = Math.Round(médiane, 7)
                Statdiscret.RichTextBox1.Text += "Médiane : " & médiane.ToString & vbNewLine
                o = Math.Round(o, 7)
                Statdiscret.RichTextBox1.Text += "Variance : " & o.ToString & vbNewLine
                Et = Math.Round(Et, 7)
                Statdiscret.RichTextBox1.Text += "Ecart type : " & Et.ToString & vbNewLine
                vintergroupe = Math.Round(vintergroupe, 7)
                Statdiscret.RichTextBox1.Text += "Variance intergroupe : " & vintergroupe.ToString & vbNewLine
                vintragroupe = Math.Round(vintragroupe, 7)
                Statdiscret.RichTextBox1.Text += "Variance intragroupe : " & vintragroupe.ToString & vbNewLine
                jenks = Math.Round(jenks, 7)
                Statdiscret.RichTextBox1.Text += "Indice de jenks : " & jenks.ToString & vbNewLine
                tai = Math.Round(tai, 7)
                Statdiscret.RichTextBox1.Text += "Indice de Tai : " & tai.ToString & vbNewLine

            Else
                Statdiscret.RichTextBox1.Text += "Count: " & compte.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Minimum: " & min.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Maximum: " & max.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Range: " & étendue.ToString & vbNewLine
                Statdiscret.RichTextBox1.Text += "Sum: " & somme.ToString & vbNewLine
                moyenne = Math.Round(moyenne, 7)
                Statdiscret.RichTextBox1.Text += "Mean: " & moyenne.ToString & vbNewLine
                médiane = Math.Round(médiane, 7)
                Statdiscret.RichTextBox1.Text += "Median: " & médiane.ToString & vbNewLine
                o = Math.Round(o, 7)
                Statdiscret.RichTextBox1.Text += "Variance: " & o.ToString & vbNewLine
                Et = Math.Round(Et, 7)
                Statdiscret.RichTextBox1.Text += "Sandard dev: " & Et.ToString & vbNewLine
                vintergroupe = Math.Round(vintergroupe, 7)
                Statdiscret.RichTextBox1.Text += "Intergroup variance: " & vintergroupe.ToString & vbNewLine
                vintragroupe = Math.Round(vintragroupe, 7)
                Statdiscret.RichTextBox1.Text += "Intragroup variance: " & vintragroupe.ToString & vbNewLine
                jenks = Math.Round(jenks, 7)
                Statdiscret.RichTextBox1.Text += "Jenks index: " & jenks.ToString & vbNewLine
                tai = Math.Round(tai, 7)
                Statdiscret.RichTextBox1.Text += "Tai index: " & tai.ToString & vbNewLine
            End If
            Call testzero()

            '****Actualisation carte****
            Select Case tabactif
                ' Same tabactif dispatch as in the click handler, but for tabactif 1 only
                ' Interfacex 0, 1 and 3 redraw AxMap2 here.
                Case 0
                    Principal.AxMap1.Redraw()
                    Contrôle.Legend1.Refresh()
                Case 1
                    If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Then
                        Principal.AxMap2.Redraw()
                        Contrôle.Legend2.Refresh()
                    End If
                    If Interfacex = 4 Then
                        Principal.AxMap3.Redraw()
                        Contrôle.Legend3.Refresh()
                    End If
                Case 2
                    Principal.AxMap3.Redraw()
                    Contrôle.Legend3.Refresh()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Shape outlines are drawn only while the box is checked.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked = True Then
            activshapefile.DefaultDrawingOptions.LineVisible = True
        Else
            activshapefile.DefaultDrawingOptions.LineVisible = False
        End If

    End Sub

    ''' <summary>
    ''' Checked lets symbols overlap. Unchecked switches to GlobalList collision handling after
    ''' warning that some symbols may not be shown.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged
        If CheckBox9.Checked = True Then
            activshapefile.CollisionMode = tkCollisionMode.AllowCollisions
        Else
            If LN = "FR" Then
                MsgBox("Certains symboles risquent de ne pas être représentés")
            Else
                MsgBox("Some symbols may not be displayed")
            End If

            activshapefile.CollisionMode = tkCollisionMode.GlobalList
        End If
    End Sub

    ''' <summary>
    ''' Item 8 unlocks column 4 and opens the first row's cell for editing with its text selected
    ''' (up to 255 characters), so the user can type ranges directly. memodiscret records the chosen
    ''' index for every selection.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        If ComboBox3.SelectedIndex = 8 Then
            On Error Resume Next
            DataGridView2.Columns(4).ReadOnly = False
            DataGridView2.Rows(0).Cells(4).Selected = True
            Dim currentCell As DataGridViewCell = DataGridView2(4, 0)
            If Not currentCell.IsInEditMode Then
                DataGridView2.CurrentCell = currentCell
                DataGridView2.BeginEdit(False)
            End If
            Dim tb As TextBox = CType(DataGridView2.EditingControl, TextBox)
            tb.SelectionStart = 0
            tb.SelectionLength = 255
        End If
        memodiscret = ComboBox3.SelectedIndex
    End Sub

    ''' <summary>
    ''' The field list is filled only on the first entry to the tab, since a non-empty ComboBox2
    ''' returns at once. Only double and integer fields are listed because the range expressions
    ''' compare numerically.
    ''' </summary>
    Private Sub TabPage3_Enter(sender As Object, e As EventArgs) Handles TabPage3.Enter
        If ComboBox2.Items.Count > 0 Then Exit Sub
        For k As Integer = 0 To activshapefile.NumFields - 1
            If activshapefile.Field(k).Type = FieldType.DOUBLE_FIELD Or activshapefile.Field(k).Type = FieldType.INTEGER_FIELD Then ComboBox2.Items.Add(activshapefile.Field(k).Name)
        Next
    End Sub

    ''' <summary>
    ''' Seeds Contours' line-width box with the current default width before showing the form; a
    ''' width outside the NumericUpDown's Minimum/Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Contours.NumericUpDown1.Value = activshapefile.DefaultDrawingOptions.LineWidth
        Contours.Show()
    End Sub

End Class
