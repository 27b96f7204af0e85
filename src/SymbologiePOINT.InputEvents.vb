' Event handlers for a point-symbology form that read and write the drawing options of
' activshapefile directly as controls change. Picking a field in ComboBox5 or clicking CheckBox10
' scans every shape for that field's largest absolute value and writes it to TextBox7. Editing
' TextBox5 clamps the point size and keeps TrackBar3 in step. While the form is active, Principal
' is disabled, and Contrôle.TabControl1 is disabled once the form is shown; closing the form
' re-enables both.
Imports MapWinGIS
Imports System.Math
Imports System.ComponentModel


Partial Public Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents ComboBox5 As ComboBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TrackBar3 As TrackBar
    Friend WithEvents CheckBox10 As CheckBox
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents CheckBox13 As CheckBox
    Friend WithEvents CheckBox14 As CheckBox

    Private Sub ComboBox5_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox5.SelectedIndexChanged
        Dim valeur As Double
        Dim champ As Integer
        If ComboBox5.SelectedIndex <> -1 Then
            Dim champs As String = ComboBox5.SelectedItem
            ' Finds the column index whose name matches the selected item; if no name matches,
            ' champ stays 0 and field 0 is scanned.
            For p = 0 To activshapefile.NumFields
                If activshapefile.Field(p).Name = champs Then
                    champ = p
                    Exit For
                End If
            Next
            ' The very negative start is replaced by the first absolute value. With values -5 and
            ' 3, mem ends at 5. With no shapes, the start value itself is displayed.
            Dim mem As Double = -1000000000000000000.0
            For p = 0 To activshapefile.NumShapes - 1
                valeur = Abs(activshapefile.CellValue(champ, p))
                If valeur >= mem Then
                    mem = valeur
                End If
            Next
            TextBox7.Text = mem
            Label12.Text = mem
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        ' Dots become the culture's decimal separator so IsNumeric and CSng read the decimal part. Moving the caret to the
        ' end keeps typing going, since setting Text sends the caret back to the start.
        TextBox5.Text = Replace(TextBox5.Text, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        TextBox5.SelectionStart = Len(TextBox5.Text)
        If Not IsNumeric(TextBox5.Text) Or TextBox5.Text = "" Then
            If LN = "FR" Then
                MsgBox("La valeur doit être numérique !")
            Else
                MsgBox("Value must be numeric!")
            End If
            Exit Sub
        End If
        ' Out-of-range input is clamped and written back, which raises TextChanged again with the
        ' clamped text. For example, "150" becomes "100", and that text passes the checks on the
        ' second pass.
        Dim taille As Double = CSng(TextBox5.Text)
        If taille > 100 Then
            taille = 100
            TextBox5.Text = taille
        End If
        If taille < 0 Then
            taille = 0
            TextBox5.Text = taille
        End If
        ' Assigning the Double to the integer TrackBar value rounds to even, so 12.5 shows as 12
        ' while PointSize receives 12.5.
        TrackBar3.Value = taille
        activshapefile.DefaultDrawingOptions.PointSize = taille
    End Sub


    Private Sub CheckBox10_Click(sender As Object, e As EventArgs) Handles CheckBox10.Click
        Dim valeur As Double
        Dim champ As Integer
        ' The same field lookup and maximum scan as in ComboBox5_SelectedIndexChanged. If
        ' ComboBox5 has no selection, nothing matches and field 0 is used.
        Dim champs As String = ComboBox5.SelectedItem
        For p = 0 To activshapefile.NumFields - 1
            If activshapefile.Field(p).Name = champs Then
                champ = p
                Exit For
            End If
        Next
        Dim mem As Double = -1000000000000000000.0
        For p = 0 To activshapefile.NumShapes - 1
            valeur = Abs(activshapefile.CellValue(champ, p))
            If valeur >= mem Then
                mem = valeur
            End If
        Next
        ' Checking shows the fill and fills TextBox7 with the maximum; unchecking hides the fill
        ' and writes 0.
        If CheckBox10.Checked = True Then
            activshapefile.DefaultDrawingOptions.FillVisible = True
            TextBox7.Text = mem
        Else
            activshapefile.DefaultDrawingOptions.FillVisible = False
            TextBox7.Text = 0
        End If
    End Sub

    Private Sub TextBox7_Validated(sender As Object, e As EventArgs) Handles TextBox7.Validated
        ' Unlike TextBox5, commas rather than dots are swapped for the culture's separator before
        ' validation.
        TextBox7.Text = Replace(TextBox7.Text, ",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If Not IsNumeric(TextBox7.Text) Or TextBox7.Text = "" Then
            If LN = "FR" Then
                MsgBox("La valeur doit être numérique !")
            Else
                MsgBox("Value must be numeric!")
            End If
            Exit Sub
        End If
        ' Setting Checked in code does not raise CheckBox10.Click, so the fill is set here and
        ' the TextBox7 update in that handler does not run here.
        If Double.Parse(TextBox7.Text) > 0 Then
            CheckBox10.Checked = True
            activshapefile.DefaultDrawingOptions.FillVisible = True
        End If
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Me.Close()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Me.Close()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The handlers above already apply their changes to the shapefile; only this button redraws
    ''' the main map before closing.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Principal.AxMap1.Redraw()
        Me.Close()
    End Sub

    Private Sub CheckBox13_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox13.CheckedChanged
        ' CheckBox14 always mirrors CheckBox13 and can be edited only while CheckBox13 is checked.
        If CheckBox13.Checked = False Then
            CheckBox14.Checked = False
            CheckBox14.Enabled = False
        Else
            CheckBox14.Checked = True
            CheckBox14.Enabled = True
        End If
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        champqual = ComboBox1.SelectedIndex
        ' Button4 is usable only while a field is selected, and champqual holds -1 otherwise.
        Button4.Enabled = ComboBox1.SelectedIndex <> -1
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox4.SelectedIndexChanged
        memoclasse = ComboBox4.SelectedIndex
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Errors are ignored here, so if either list has too few items for index 6 or 3, that
        ' default is skipped silently.
        On Error Resume Next
        ComboBox3.SelectedIndex = 6
        ' Setting this index raises ComboBox4_SelectedIndexChanged, which stores 3 in memoclasse.
        ComboBox4.SelectedIndex = 3
    End Sub

    Private Sub SymbologiePOINT_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Contrôle.TabControl1.Enabled = False
    End Sub

    Private Sub ListView1_MouseDown(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDown
        ' InStr returns the match position, so any nonzero position marks the layer as an image.
        Dim pf As String = PathPROJET + "\Image_"
        Dim image As Boolean
        If InStr(activshapefile.Filename, pf) Then
            image = True
        Else
            image = False
        End If
        ' tabact runs before tabactif is read in the conditions below.
        tabact()
        If LN = "FR" Then
            ' Categories are cleared for layers whose file name ends with the suffix for the
            ' current language ("Grille_CG.shp" is 13 characters, "Grid_CG.shp" is 11), for image
            ' layers, and when tabactif is 1 or 2.
            If Strings.Right(activshapefile.Filename, 13) = "Grille_CG.shp" Or Strings.Right(activshapefile.Filename, 7) = "_IL.shp" Or image = True Or tabactif = 1 Or tabactif = 2 Then
                activshapefile.Categories.Clear()
                Exit Sub
            End If
        Else
            If Strings.Right(activshapefile.Filename, 11) = "Grid_CG.shp" Or Strings.Right(activshapefile.Filename, 7) = "_BG.shp" Or image = True Or tabactif = 1 Or tabactif = 2 Then
                activshapefile.Categories.Clear()
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
    End Sub

    Private Sub TabPage3_Click(sender As Object, e As EventArgs) Handles TabPage3.Click
    End Sub

    Private Sub SymbologiePOINT_DoubleClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub SymbologiePOINT_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' This runs on every activation, so Principal stays disabled for as long as the form is
        ' open.
        Principal.Enabled = False
    End Sub

    Private Sub SymbologiePOINT_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Principal.Enabled = True
        Contrôle.TabControl1.Enabled = True
    End Sub

    Private Sub SymbologiePOINT_RegionChanged(sender As Object, e As EventArgs)

    End Sub

End Class
