' Menu handlers that switch how the map's layers are shown. Each of the three isolation handlers
' sets its dropdown's text to "EXT", sets the shared isonav flag to "iso" and calls afficherform.
' It then shows in the legend only the layers whose file path contains PathPROJET followed by
' "\Image_", hides every other layer, and ends with axmap1coul. The navigation handler delegates
' to modeNav and then also calls axmap1coul.
Imports MapWinGIS

Partial Public Class Principal
    Inherits System.Windows.Forms.Form


    'Mode Isolation d'une entité


    Private Sub ModeIsolationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeIsolationToolStripMenuItem.Click
        ToolStripDropDownButton8.Text = "EXT"
        isonav = "iso"
        afficherform()

        ' The same index i picks the map layer handle and the legend entry, so this relies on both
        ' lists being in the same order; shpview is overwritten on each pass.
        For i As Integer = 0 To Contrôle.Legend1.Layers.Count - 1

            Dim hand As Integer = AxMap1.LayerHandle(i)
            shpview = AxMap1.GetObject(hand)
            Dim n = PathPROJET + "\Image_"

            ' InStr returns the 1-based match position, or 0 if there is none. With PathPROJET
            ' "Proj", "Proj\Image_3.shp" gives 1 (shown) and "Proj\roads.shp" gives 0 (hidden).
            If InStr(shpview.Filename, n) Then
                Contrôle.Legend1.Layers(i).Visible = True

            Else
                Contrôle.Legend1.Layers(i).Visible = False

            End If

        Next

        ' Runs only after every layer's visibility has been set.
        axmap1coul()

    End Sub
    'Mode Navigation

    Private Sub ModeNavigationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeNavigationToolStripMenuItem.Click

        modeNav()
        axmap1coul()
    End Sub
    'Mode consultation d'une couche seule

    Private Sub ModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeToolStripMenuItem.Click

        Me.ToolStripDropDownButton9.Text = "EXT"
        afficherform()
        isonav = "iso"
        For i As Integer = 0 To Contrôle.Legend1.Layers.Count - 1

            Dim hand As Integer = AxMap1.LayerHandle(i)
            shpview = AxMap1.GetObject(hand)
            Dim n = PathPROJET + "\Image_"

            If InStr(shpview.Filename, n) Then
                Contrôle.Legend1.Layers(i).Visible = True

            Else
                Contrôle.Legend1.Layers(i).Visible = False
            End If

        Next

        axmap1coul()

    End Sub
    'Mode Isolation avec navigation d'une couche à l'autre

    Private Sub ModeIsolationToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModeIsolationToolStripMenuItem1.Click
        ToolStripDropDownButton10.Text = "EXT"

        afficherform()
        isonav = "iso"
        For i As Integer = 0 To Contrôle.Legend1.Layers.Count - 1

            Dim hand As Integer = AxMap1.LayerHandle(i)
            shpview = AxMap1.GetObject(hand)
            Dim n = PathPROJET + "\Image_"

            If InStr(shpview.Filename, n) Then
                Contrôle.Legend1.Layers(i).Visible = True

            Else
                Contrôle.Legend1.Layers(i).Visible = False
            End If

        Next

        axmap1coul()
    End Sub

    Private Sub ACPToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACPToolStripMenuItem.Click
        ' Opens the ACP form without changing any layer visibility.
        ACP.Show()

    End Sub
End Class
