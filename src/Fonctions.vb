''' <summary>
''' Applies a function to a field of the layer of the open attribute table and writes the result
''' into another (or the same) field, for all the features or the selected ones.
''' </summary>
Public Class Fonctions

    ''' <summary>
    ''' The layer of the open attribute table, and the key that is handed to couchetable at load and
    ''' to majtable after each write.
    ''' </summary>
    Private sf As MapWinGIS.Shapefile
    Private cle As String

    ''' <summary>
    ''' The name, argument-label and argsnum tables are all indexed by the ListBox1 index. An entry
    ''' added to one therefore needs an entry at the same position in the others. For example, index
    ''' 8, Reclasser, has three labels, and all three are numeric.
    ''' </summary>
    Private ReadOnly nomsFR() As String = {"Valeur absolue", "Arrondi", "Racine carrée", "Puissance", "Logarithme népérien", "Logarithme décimal", "Exponentielle", "Centrer-réduire", "Reclasser", "Majuscules", "Minuscules", "Extraire", "Remplacer", "Concaténer"}
    Private ReadOnly nomsEN() As String = {"Absolute value", "Round", "Square root", "Power", "Natural logarithm", "Base-10 logarithm", "Exponential", "Standardize", "Reclassify", "Upper case", "Lower case", "Extract", "Replace", "Concatenate"}
    Private ReadOnly argsFR()() As String = {New String() {}, New String() {"Décimales"}, New String() {}, New String() {"Exposant"}, New String() {}, New String() {}, New String() {}, New String() {}, New String() {"Minimum", "Maximum", "Nouvelle valeur"}, New String() {}, New String() {}, New String() {"Position du premier caractère", "Nombre de caractères"}, New String() {"Texte cherché", "Remplacer par"}, New String() {"Préfixe", "Suffixe"}}
    Private ReadOnly argsEN()() As String = {New String() {}, New String() {"Decimals"}, New String() {}, New String() {"Exponent"}, New String() {}, New String() {}, New String() {}, New String() {}, New String() {"Minimum", "Maximum", "New value"}, New String() {}, New String() {}, New String() {"Position of the first character", "Number of characters"}, New String() {"Text to find", "Replace with"}, New String() {"Prefix", "Suffix"}}
    ' How many of the arguments of each function are numbers.
    Private ReadOnly argsnum() As Integer = {0, 1, 0, 1, 0, 0, 0, 0, 3, 0, 0, 2, 0, 0}

    Private Sub Fonctions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        sf = Ajouter_un_champ.couchetable(cle)
        If LN = "FR" Then
            Me.Text = "Fonctions"
            Label1.Text = "Fonction"
            Label2.Text = "Champ source"
            Label3.Text = "Champ de destination"
            Button2.Text = "Appliquer"
            Button3.Text = "Appliquer à la sélection"
            Button1.Text = "Fermer"
            ListBox1.Items.AddRange(nomsFR)
        Else
            Me.Text = "Functions"
            Label1.Text = "Function"
            Label2.Text = "Source field"
            Label3.Text = "Destination field"
            Button2.Text = "Apply"
            Button3.Text = "Apply to the selection"
            Button1.Text = "Close"
            ListBox1.Items.AddRange(nomsEN)
        End If
        ' List index = field index.
        For j As Integer = 0 To sf.NumFields - 1
            ComboBox1.Items.Add(sf.Field(j).Name)
            ComboBox2.Items.Add(sf.Field(j).Name)
        Next
        effacerlabfonction()
    End Sub

    Private Sub Fonctions_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Call activmenutable()
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        effacerlabfonction()
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ComboBox1.Enabled = True
        ComboBox2.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        ' At most three arguments fit, one label and text box each. Only as many pairs as the
        ' function has arguments are enabled.
        Dim a() As String = If(LN = "FR", argsFR, argsEN)(ListBox1.SelectedIndex)
        Dim labs() As Label = {Label4, Label5, Label6}
        Dim tbs() As TextBox = {TextBox1, TextBox2, TextBox3}
        For k As Integer = 0 To a.Length - 1
            labs(k).Text = a(k)
            labs(k).Enabled = True
            tbs(k).Enabled = True
        Next
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        appliquer(False)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        appliquer(True)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub appliquer(selection As Boolean)
        Dim fct As Integer = ListBox1.SelectedIndex
        Dim src As Integer = ComboBox1.SelectedIndex
        Dim dst As Integer = ComboBox2.SelectedIndex
        Dim a() As String = {TextBox1.Text, TextBox2.Text, TextBox3.Text}
        If src < 0 Or dst < 0 Then
            MsgBox(If(LN = "FR", "Choisissez le champ source et le champ de destination", "Choose the source field and the destination field"))
            Exit Sub
        End If
        ' Disabled boxes are still read into a, but only the numeric ones are checked. For
        ' Extraire, boxes 1 and 2 must be numbers and box 3 is ignored.
        For k As Integer = 0 To argsnum(fct) - 1
            If Not IsNumeric(a(k)) Then
                MsgBox(If(LN = "FR", "L'argument " & (k + 1) & " doit être numérique", "Argument " & (k + 1) & " must be numeric"))
                Exit Sub
            End If
        Next
        If selection And sf.NumSelected = 0 Then
            MsgBox(If(LN = "FR", "La sélection est vide", "The selection is empty"))
            Exit Sub
        End If

        ' Mean and standard deviation of the features concerned, for Centrer-réduire.
        Dim moy, et As Double
        ' Population statistics over the numeric values in scope; non-numeric cells are skipped.
        ' Values 2, 4 and 6 give s1 = 12, s2 = 56, mean 4 and deviation sqrt(56/3 − 16) ≈ 1.633.
        ' Max(0, …) keeps rounding from making the variance negative. With no numeric value, both
        ' stay 0.
        If fct = 7 Then
            Dim nb As Integer = 0
            Dim s1, s2 As Double
            For i As Integer = 0 To sf.NumShapes - 1
                If (Not selection Or sf.ShapeSelected(i)) AndAlso IsNumeric(sf.CellValue(src, i)) Then
                    Dim x As Double = CDbl(sf.CellValue(src, i))
                    s1 += x
                    s2 += x * x
                    nb += 1
                End If
            Next
            If nb > 0 Then
                moy = s1 / nb
                et = Math.Sqrt(Math.Max(0, s2 / nb - moy * moy))
            End If
        End If

        Dim ignorees As Integer = 0
        sf.StartEditingTable()
        For i As Integer = 0 To sf.NumShapes - 1
            If selection And Not sf.ShapeSelected(i) Then Continue For
            Dim v As Object = sf.CellValue(src, i)
            ' Reclasser leaves the values outside the interval as they are.
            If fct = 8 AndAlso Not (IsNumeric(v) AndAlso CDbl(v) >= CDbl(a(0)) AndAlso CDbl(v) <= CDbl(a(1))) Then Continue For
            ' Example: Reclasser with 10, 20 and 1 turns a value of 15 into 1. A value of 25, or a
            ' text cell, is skipped, left unchanged and not counted as ignored.
            Dim r As Object = calculer(fct, v, a, moy, et)
            If r IsNot Nothing Then
                ' The result is fitted to the destination type. A string field takes its text, and
                ' a numeric field rejects a non-numeric result such as an upper-cased name. An
                ' integer field rounds half to even, so 2.5 gives 2 and 3.5 gives 4.
                If sf.Field(dst).Type = MapWinGIS.FieldType.STRING_FIELD Then
                    r = CStr(r)
                ElseIf Not IsNumeric(r) Then
                    r = Nothing
                ElseIf sf.Field(dst).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                    r = CInt(Math.Round(CDbl(r)))
                Else
                    r = CDbl(r)
                End If
            End If
            If r Is Nothing Then
                ignorees += 1
            Else
                sf.EditCellValue(dst, i, r)
            End If
        Next
        ' Editing is closed and the layer saved before the layer and key are handed to majtable.
        sf.StopEditingTable()
        sf.Save()
        Ajouter_un_champ.majtable(sf, cle)
        ' The count covers non-numeric inputs to numeric functions, NaN or infinite results, and
        ' text bound for numeric fields. It does not cover values that Reclasser skips.
        If ignorees > 0 Then
            MsgBox(If(LN = "FR", ignorees & " valeur(s) n'ont pas pu être calculées", ignorees & " value(s) could not be computed"))
        End If
    End Sub

    ''' <summary>
    ''' The result of function fct on v, or Nothing when it has none.
    ''' </summary>
    Private Function calculer(fct As Integer, v As Object, a() As String, moy As Double, et As Double) As Object
        ' Text functions 9 to 13 work on the string form, with an empty cell read as "", and they
        ' always return a string. The other functions need a numeric value.
        Dim s As String = If(v Is Nothing, "", CStr(v))
        Select Case fct
            Case 9
                Return UCase(s)
            Case 10
                Return LCase(s)
            Case 11
                ' Mid is 1-based. The position is raised to at least 1 and the count to at least
                ' 0, so "ABCDEF" with 3 and 2 gives "CD".
                Return Mid(s, Math.Max(1, CInt(a(0))), Math.Max(0, CInt(a(1))))
            Case 12
                ' An empty search text returns the value unchanged, since String.Replace rejects
                ' an empty string to find.
                If a(0) = "" Then Return s
                Return s.Replace(a(0), a(1))
            Case 13
                Return a(0) & s & a(1)
        End Select
        If Not IsNumeric(v) Then Return Nothing
        Dim x As Double = CDbl(v)
        Dim r As Double
        Select Case fct
            Case 0
                r = Math.Abs(x)
            Case 1
                ' Decimals are clamped to 0..15, the range Math.Round accepts. 3.14159 with 2
                ' gives 3.14, and a request for 20 is held to 15.
                r = Math.Round(x, Math.Max(0, Math.Min(15, CInt(a(0)))))
            Case 2
                r = Math.Sqrt(x)
            Case 3
                r = Math.Pow(x, CDbl(a(0)))
            Case 4
                r = Math.Log(x)
            Case 5
                r = Math.Log10(x)
            Case 6
                r = Math.Exp(x)
            Case 7
                ' When all the values are equal, the deviation is zero, so each standardized value
                ' is 0 rather than NaN.
                If et = 0 Then Return 0.0
                r = (x - moy) / et
            Case 8
                ' Reclasser only supplies the new value; appliquer has already kept just the
                ' values inside the interval.
                r = CDbl(a(2))
        End Select
        ' Out-of-domain inputs arrive here as NaN or infinity and return Nothing. Examples are the
        ' root or logarithm of a negative number, Log(0) and Exp(1000).
        If Double.IsNaN(r) Or Double.IsInfinity(r) Then Return Nothing
        Return r
    End Function

End Class
