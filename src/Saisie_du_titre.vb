''' <summary>
''' Title of a map hard copy: OK writes the map chosen by HCappel (1 the active map of the main
''' view, 2 the PCA map, 3 the map or chart of TestEspaceTangent2) with the title above it into
''' an image file.
''' </summary>
Public Class Saisie_du_titre

    Private Sub Saisie_du_titre_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The owner is the window the hard copy is taken from (TestEspaceTangent2 when HCappel is
        ' 3, Principal otherwise), so this dialog stays in front of that window.
        Me.Owner = If(HCappel = 3, CType(TestEspaceTangent2, Form), Principal)
        ' LN "FR" gives French captions; any other value gives English ones.
        If LN = "FR" Then
            Me.Text = "Saisie du titre"
            Label1.Text = "Titre de la copie d'écran"
            Button1.Text = "OK"
            Button2.Text = "Annuler"
            SaveFileDialog1.Title = "Enregistrer la copie d'écran"
        Else
            Me.Text = "Title"
            Label1.Text = "Title of the hard copy"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
            SaveFileDialog1.Title = "Save the hard copy"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim c As Control = Nothing
        Select Case HCappel
            Case 1
                ' tabactif is read right after tabact(): 1 picks AxMap2, 2 picks AxMap3, and any
                ' other value keeps AxMap1.
                tabact()
                c = Principal.AxMap1
                If tabactif = 1 Then c = Principal.AxMap2
                If tabactif = 2 Then c = Principal.AxMap3
            Case 2
                c = Principal.AxMap2
            Case 3
                ' Tab 0 of TestEspaceTangent2 gives its map; any other tab gives its chart.
                If TestEspaceTangent2.TabControl1.SelectedIndex = 0 Then
                    c = TestEspaceTangent2.AxMap2
                Else
                    c = TestEspaceTangent2.Chart1
                End If
        End Select
        ' An HCappel outside 1 to 3 leaves c as Nothing, so OK does nothing and the dialog stays
        ' open.
        If c Is Nothing Then Exit Sub
        ' Cancelling the file dialog keeps this form open, so the title can be changed and OK
        ' pressed again.
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        copie(c, SaveFileDialog1.FileName)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes control c with the title above it into the image file.
    ''' </summary>
    Private Sub copie(c As Control, fichier As String)
        ' Math.Max keeps a control with zero width or height from asking for a 0-pixel Bitmap,
        ' which throws ArgumentException.
        Dim carte As New Bitmap(Math.Max(1, c.Width), Math.Max(1, c.Height))
        c.DrawToBitmap(carte, New Rectangle(0, 0, carte.Width, carte.Height))
        ' ht is the height of the white title band. For a 600×400 control, the image is 600×440,
        ' the title is centred in the top 40 pixels, and the control is drawn from y = 40.
        Dim ht As Integer = 40
        Dim img As New Bitmap(carte.Width, carte.Height + ht)
        Using g As Graphics = Graphics.FromImage(img)
            g.Clear(Color.White)
            Dim fmt As New StringFormat()
            fmt.Alignment = StringAlignment.Center
            fmt.LineAlignment = StringAlignment.Center
            Using police As New Font("Arial", 14, FontStyle.Bold)
                g.DrawString(TextBox1.Text, police, Brushes.Black, New RectangleF(0, 0, img.Width, ht), fmt)
            End Using
            g.DrawImage(carte, 0, ht)
        End Using
        ' The format follows the extension, without regard to case: ".JPG" or ".jpeg" gives JPEG,
        ' ".bmp" gives BMP, and any other extension, or none, gives PNG data under the chosen
        ' name.
        Select Case LCase(IO.Path.GetExtension(fichier))
            Case ".jpg", ".jpeg"
                img.Save(fichier, Imaging.ImageFormat.Jpeg)
            Case ".bmp"
                img.Save(fichier, Imaging.ImageFormat.Bmp)
            Case Else
                img.Save(fichier, Imaging.ImageFormat.Png)
        End Select
        img.Dispose()
        carte.Dispose()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
