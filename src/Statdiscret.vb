''' <summary>
''' Shows a set of statistics, held in variables outside this class, as labelled lines in a rich
''' text box, using French labels when LN equals "FR" and English labels otherwise. On load, the
''' form is attached to whichever parent window is visible and placed against that window's right
''' edge. Its button copies the whole report to the clipboard.
''' </summary>
Public Class Statdiscret
    Private Sub Statdiscret_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If LN = "FR" Then
            Me.Text = "Statistiques"
            Button1.Text = "Tout copier"
        Else
            Me.Text = "Statistics"
            Button1.Text = "Copy All"
        End If
        ' SymbologiePOINT is used when visible, otherwise Grille_géo. The SymSURFACE check runs
        ' afterwards, so it overrides both when visible. In each branch, SetBounds replaces the
        ' xs, ys location just assigned and aligns the form's top with the owner. For example, an
        ' owner at X=100 with width 400 puts the form's left edge at 500.
        If SymbologiePOINT.Visible = True Then
            Me.Owner = SymbologiePOINT
            Me.Location = New System.Drawing.Point(xs, ys)
            Me.SetBounds(SymbologiePOINT.Location.X + SymbologiePOINT.Width, SymbologiePOINT.Location.Y, Me.Width, Me.Height)
        Else
            Me.Owner = Grille_géo
            Me.Location = New System.Drawing.Point(xs, ys)
            Me.SetBounds(Grille_géo.Location.X + Grille_géo.Width, Grille_géo.Location.Y, Me.Width, Me.Height)
        End If

        If SymSURFACE.Visible = True Then
            Me.Owner = SymSURFACE
            Me.Location = New System.Drawing.Point(xs, ys)
            Me.SetBounds(SymSURFACE.Location.X + SymSURFACE.Width, SymSURFACE.Location.Y, Me.Width, Me.Height)
        End If

        ' Lines are appended to any text already in the box, each ending in CRLF. Both language
        ' branches report the same values in the same order.
        If LN = "FR" Then
            RichTextBox1.Text = RichTextBox1.Text & "Effectif : " & compte.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Minimum : " & min.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Maximum : " & max.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Etendue : " & étendue.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Somme : " & somme.ToString & vbCrLf
            ' Rounding writes back into the shared variables, so any code that reads them later
            ' sees the 7-decimal values; for example, 2.123456789 becomes 2.1234568. Math.Round
            ' uses banker's rounding at exact midpoints.
            moyenne = Math.Round(moyenne, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Moyenne : " & moyenne.ToString & vbCrLf
            médiane = Math.Round(médiane, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Médiane : " & médiane.ToString & vbCrLf
            o = Math.Round(o, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Variance : " & o.ToString & vbCrLf
            Et = Math.Round(Et, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Ecart type : " & Et.ToString & vbCrLf
            vintergroupe = Math.Round(vintergroupe, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Variance intergroupe : " & vintergroupe.ToString & vbCrLf
            vintragroupe = Math.Round(vintragroupe, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Variance intragroupe : " & vintragroupe.ToString & vbCrLf
        Else
            RichTextBox1.Text = RichTextBox1.Text & "Count: " & compte.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Minimum: " & min.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Maximum: " & max.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Range: " & étendue.ToString & vbCrLf
            RichTextBox1.Text = RichTextBox1.Text & "Sum: " & somme.ToString & vbCrLf
            moyenne = Math.Round(moyenne, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Mean: " & moyenne.ToString & vbCrLf
            médiane = Math.Round(médiane, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Median: " & médiane.ToString & vbCrLf
            o = Math.Round(o, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Variance: " & o.ToString & vbCrLf
            Et = Math.Round(Et, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Standard deviation: " & Et.ToString & vbCrLf
            vintergroupe = Math.Round(vintergroupe, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Intergroup variance: " & vintergroupe.ToString & vbCrLf
            vintragroupe = Math.Round(vintragroupe, 7)
            RichTextBox1.Text = RichTextBox1.Text & "Intragroup variance: " & vintragroupe.ToString & vbCrLf
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Selecting everything before Copy puts the full report on the clipboard. The text stays
        ' selected afterwards.
        RichTextBox1.SelectAll()
        RichTextBox1.Copy()
    End Sub
End Class
