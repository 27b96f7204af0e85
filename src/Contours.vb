''' <summary>
''' Outline width of the point symbols of the active layer (opened from SymbologiePOINT).
''' </summary>
Public Class Contours

    Private Sub Contours_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Owning the dialog by SymbologiePOINT keeps it above that window, and it closes when that
        ' window closes.
        Me.Owner = SymbologiePOINT
        If LN = "FR" Then
            Me.Text = "Contours"
            Label1.Text = "Épaisseur du contour"
            Button1.Text = "OK"
            Button2.Text = "Annuler"
        Else
            Me.Text = "Outlines"
            Label1.Text = "Outline width"
            Button1.Text = "OK"
            Button2.Text = "Cancel"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim epaiss As Single = CSng(NumericUpDown1.Value)
        ' The width goes both to the default drawing options and to each category's options, so it
        ' applies whichever of them draws a point. With no categories the loop does nothing.
        activshapefile.DefaultDrawingOptions.LineWidth = epaiss
        For i As Integer = 0 To activshapefile.Categories.Count - 1
            activshapefile.Categories.Item(i).DrawingOptions.LineWidth = epaiss
        Next
        tabact()
        ' tabactif picks the pair to refresh: 0 gives AxMap1 and Legend1, 1 gives AxMap2 and
        ' Legend2, and 2 gives AxMap3 and Legend3. Any other value refreshes nothing, although the
        ' width is already set.
        Select Case tabactif
            Case 0
                Principal.AxMap1.Redraw()
                Contrôle.Legend1.Refresh()
            Case 1
                Principal.AxMap2.Redraw()
                Contrôle.Legend2.Refresh()
            Case 2
                Principal.AxMap3.Redraw()
                Contrôle.Legend3.Refresh()
        End Select
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
