' Lets the user edit the classes of the grid layer shpgrillegeo2 through DataGridView2, where row
' N stands for category N: column 0 holds its colour swatch, column 1 its label, column 2 its
' range expression and column 3 its shape count. A click on a swatch opens ColorDialog1 and writes
' the chosen colour into the category fill. Validating column 2 parses the two bounds, clamps them
' to the shared min and max, rebuilds the expression on the ComboBox2 field and reapplies the
' expressions. It then recounts the shapes and puts the swatch colour back into the fill. Every
' edit ends by redrawing Principal.AxMap3 and refreshing Contrôle.Legend3 so the map and legend
' match the grid.
Partial Public Class Grille_géo
    Inherits System.Windows.Forms.Form

    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents DataGridView2 As DataGridView
    Friend WithEvents CheckBox8 As CheckBox
    Friend WithEvents ColorDialog1 As ColorDialog


    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        couleurs_classées.Show()

    End Sub


    ''' <summary>
    ''' Switches outlines through the layer's default drawing options, then redraws the map so the
    ''' change shows at once.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged
        If CheckBox8.Checked Then
            shpgrillegeo2.DefaultDrawingOptions.LineVisible = True
        Else : shpgrillegeo2.DefaultDrawingOptions.LineVisible = False
        End If
        Principal.AxMap3.Redraw()
    End Sub

    ''' <summary>
    ''' Only the swatch column reacts, and the header row (index -1) is excluded so e.RowIndex can
    ''' index Categories directly.
    ''' </summary>
    Private Sub DataGridView2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellClick

        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then

            'Ouverture du dialogue couleur
            ColorDialog1.SolidColorOnly = False
            ColorDialog1.AnyColor = True
            ColorDialog1.FullOpen = True

            Dim couleur As New Color
            Dim rouge, vert, bleu As Integer
            Dim couleurdefond As New Color

            'Selection couleur
            If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                couleur = ColorDialog1.Color
                rouge = couleur.R
                vert = couleur.G
                bleu = couleur.B

                ' RGB packs red into the low byte, so pure red (255,0,0) gives 255, and
                ' ColorTranslator.FromWin32 reads that same packed order back, so the cell shows
                ' exactly the fill colour.
                colP = Convert.ToUInt32(RGB(rouge, vert, bleu))
                'Application de la sélection en couleur de fond
                shpgrillegeo2.Categories(e.RowIndex).DrawingOptions.FillColor = colP
                couleurdefond = ColorTranslator.FromWin32(CInt(colP))
                DataGridView2.Rows(e.RowIndex).Cells(0).Style.BackColor = couleurdefond


                ' A selected cell is painted with the selection colour, so the swatch is
                ' deselected to make the new background visible.
                DataGridView2.Rows(e.RowIndex).Cells(0).Selected = False


                DataGridView2.Rows(e.RowIndex).Cells(0).ToString()
            End If
        End If


        ' These refreshes run outside the If, so they also happen when the dialog is cancelled or
        ' another column is clicked.
        DataGridView2.Refresh()
        DataGridView2.Update()
        Principal.AxMap3.Redraw()
        Contrôle.Legend3.Refresh()
    End Sub


    ''' <summary>
    ''' Choosing entry 8 opens the first row's expression cell for editing with its text selected,
    ''' so typing replaces it.
    ''' </summary>
    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        Dim dc As DataGridViewCell


        If ComboBox3.SelectedIndex = 8 Then

            ' Errors here, such as an empty grid or an editing control that is not a TextBox, are
            ' skipped and the handler carries on.
            On Error Resume Next

            DataGridView2.Columns(2).ReadOnly = False

            DataGridView2.Rows(0).Cells(2).Selected = True
            dc = DataGridView2.Item(2, 0)

            If dc.IsInEditMode = False Then
                DataGridView2.CurrentCell = dc
                DataGridView2.BeginEdit(False)
            End If

            Dim tb As TextBox

            'mise en surbrillance du text avec une couleur et une selection
            tb = CType(DataGridView2.EditingControl, TextBox)
            tb.SelectionStart = 0
            tb.SelectionLength = 255
        End If

    End Sub
    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged

    End Sub

    Private Sub Grille_géo_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub
    ''' <summary>
    ''' A label typed in column 1 renames its category; text typed in column 2 is turned into a
    ''' range expression for that category.
    ''' </summary>
    Private Sub DataGridView2_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellValidated
        Dim chaine As String

        Dim resultText, resultName As String
        Dim Cat As Integer

        'Methode pour avoir le nb d'element d'une categorie
        Dim nombreElement As Integer
        Dim CurrentInd As Integer
        Dim textval As String


        Dim columnName As String
        Dim columnindex As Integer

        ' The field chosen in ComboBox2 is the one named in the built expressions and stripped
        ' from the typed text.
        columnindex = ComboBox2.SelectedIndex
        columnName = ComboBox2.SelectedItem

        If e.ColumnIndex = 1 Then
            'protéger nos données par si il est vide ou il prend la dernière case coller
            On Error Resume Next

            resultName = DataGridView2.Rows(e.RowIndex).Cells(1).Value.ToString()
            shpgrillegeo2.Categories(e.RowIndex).Name = resultName
            Contrôle.Legend3.Refresh()
        End If

        Dim noval() As String
        Dim values() As Double
        Dim i As Integer
        Dim j As Integer
        Dim textv As String
        Dim catind As Integer

        If e.ColumnIndex = 2 Then


            ' An empty cell is read as "0 0", so both bounds become 0 before clamping; with min =
            ' 3 both end up as 3.
            If DataGridView2.Rows(e.RowIndex).Cells(2).Value Is Nothing Then
                resultText = "0 0"

            Else : resultText = DataGridView2.Rows(e.RowIndex).Cells(2).Value.ToString

            End If

            ReDim values(50)
            'Compteur
            i = 0

            catind = e.RowIndex

            ' The stripping turns any accepted form into bare numbers: "[pop]>=10.5 AND [pop]<20"
            ' on field pop ends as "10.5  20" (with the culture separator), and the label form
            ' "[10 ; 20[" ends as "10   20".
            textval = resultText
            textval = Replace(textval, "[", "")
            textval = Replace(textval, "]", "")
            textval = Replace(textval, ">=", "")
            textval = Replace(textval, "<", "")
            textval = Replace(textval, columnName, "")
            textval = Replace(textval, "<=", "")
            textval = Replace(textval, "AND", "")
            textval = Replace(textval, "=", "")
            ' CDbl and IsNumeric read the current culture, so a point is turned into that culture's
            ' decimal separator to parse as the decimal separator there.
            textval = Replace(textval, ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            textval = Replace(textval, "/", " ")
            textval = Replace(textval, "\", " ")
            textval = Replace(textval, "*", " ")
            textval = Replace(textval, "_", " ")
            textval = Replace(textval, ";", " ")

            On Error Resume Next
            ' The cleaned text goes through the category Name and is read back before being split
            ' on spaces; empty tokens from doubled spaces fail IsNumeric and are skipped.
            shpgrillegeo2.Categories(catind).Name = textval

            noval = Split(shpgrillegeo2.Categories(catind).Name.ToString, " ")
            'compteur de case

            i = 0
            For j = 0 To noval.Length - 1
                textv = noval(j)
                'Si c'est un nombre
                If IsNumeric(noval(j)) Then
                    values(i) = CDbl(noval(j))

                    'on test si la valeur est supérieur ou inférieur aux min et max de la shape grille
                    If values(i) < min Then
                        values(i) = min

                    End If

                    If values(i) > max Then
                        values(i) = max


                    End If

                    i += 1

                End If

            Next


            'On test si CatInd est inferieur a la verification max des classifications pour ne pas
            'avoir l'ecran de verification de chevauchement
            If catind < shpgrillegeo2.Categories.Count - 1 Then
                chaine = "[" + columnName + "]>=" + CStr(values(0)) + " AND [" + columnName + "]<" + CStr(values(1))
            Else
                chaine = "[" + columnName + "]>=" + CStr(values(0)) + " AND [" + columnName + "]<=" + CStr(values(1))
            End If

            'initialisation de l'expression
            shpgrillegeo2.Categories(e.RowIndex).Name = chaine

            shpgrillegeo2.Categories(e.RowIndex).Expression = chaine

            DataGridView2.Rows(e.RowIndex).Cells(2).Value = chaine

            'Attribue l'expression appropriée a la class (1 par 1 pour bien les afficher)
            shpgrillegeo2.Categories(e.RowIndex).Expression = chaine

            'Mets a jour le shape 1 par 1 pour attribuer l'expression
            shpgrillegeo2.Categories.ApplyExpressions()

            ' The label mirrors the bounds in interval notation, "[10 ; 20[" for open classes and
            ' "[10 ; 20]" for the last one, and is copied to column 1.
            If catind < shpgrillegeo2.Categories.Count - 1 Then
                shpgrillegeo2.Categories(catind).Name = "[" + values(0).ToString + " ; " + CStr(values(1)) + "["

            Else
                shpgrillegeo2.Categories(catind).Name = "[" + values(0).ToString + " ; " + CStr(values(1)) + "]"
            End If

            DataGridView2.Rows(e.RowIndex).Cells(1).Value = shpgrillegeo2.Categories(catind).Name.ToString

            'Message automatique appliqué a la valeur inscrite spatialement a la case
            DataGridView2.Refresh()

            ' Counts the shapes whose category index equals this row after the expressions were
            ' applied; the total goes to column 3 and the counter is reset.
            For Cat = 0 To shpgrillegeo2.NumShapes - 1
                'Retourne l'indice de catégorie de cette forme
                CurrentInd = shpgrillegeo2.ShapeCategory(Cat)

                If CurrentInd = e.RowIndex Then
                    nombreElement += 1
                End If
            Next Cat

            'Écris le nombre d'élément par rapport a la categorie
            On Error Resume Next
            DataGridView2.Rows(e.RowIndex).Cells(3).Value = nombreElement
            nombreElement = 0


            Dim catclr As Color

            ' The fill is taken back from the swatch with the same RGB packing as the click
            ' handler; a swatch never coloured has Color.Empty, whose components are 0, giving
            ' black.
            catclr = DataGridView2.Rows(e.RowIndex).Cells(0).Style.BackColor

            Dim MR, MV, MB As Integer
            MR = catclr.R
            MV = catclr.G
            MB = catclr.B
            Dim colo As Integer = Convert.ToUInt32(RGB(MR, MV, MB))


            shpgrillegeo2.Categories(e.RowIndex).DrawingOptions.FillColor = colo

            testzero()

            Principal.AxMap3.Redraw()
            Contrôle.Legend3.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Stores Statdiscret's current position in xs and ys, then closes it and shows it again; after
    ''' Close, Show opens a fresh default instance.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim posis As Point
        posis = Statdiscret.Location
        xs = posis.X
        ys = posis.Y
        Statdiscret.Close()
        Statdiscret.Show()
    End Sub


    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
    End Sub


    ''' <summary>
    ''' Closing this form disables GroupBox2 and gives control back to the Contrôle form.
    ''' </summary>
    Private Sub Grille_géo_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        GroupBox2.Enabled = False
        Contrôle.Enabled = True

    End Sub


    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
    End Sub


End Class
