''' <summary>
''' Legend window: one legend per map (Formes, ACP, Géographie) and the layer context menus.
''' </summary>
Public Class Contrôle

    Private Sub Contrôle_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Owned by Principal, so it stays above the main window and closes when Principal does.
        Me.Owner = Principal
        Dim fr As Boolean = (LN = "FR")
        ' fr is True only when LN is exactly "FR"; any other value gives English captions.
        Me.Text = If(fr, "Contrôle", "Control")
        TabPage1.Text = If(fr, "Formes", "Shapes")
        TabPage2.Text = If(fr, "ACP", "PCA")
        TabPage3.Text = If(fr, "Géographie", "Geography")
        ' Each legend tab has its own context menu, so the same caption goes to three items at a
        ' time. The export of sources has two items, and the average export and group rename have
        ' one each.
        For Each it As ToolStripMenuItem In {ZoomSurLaCoucheToolStripMenuItem, ZoomSurLaCoucheToolStripMenuItem2, ZoomSurLaCoucheToolStripMenuItem3}
            it.Text = If(fr, "Zoom sur la couche", "Zoom to layer")
        Next
        For Each it As ToolStripMenuItem In {SupprimerLaCoucheToolStripMenuItem, SupprimerLaCoucheToolStripMenuItem2, SupprimerLaCoucheToolStripMenuItem3}
            it.Text = If(fr, "Supprimer la couche", "Remove layer")
        Next
        For Each it As ToolStripMenuItem In {menu_table, TableToolStripMenuItem2, TableToolStripMenuItem3}
            it.Text = If(fr, "Table attributaire", "Attribute table")
        Next
        For Each it As ToolStripMenuItem In {RenommerToolStripMenuItem, RenommerToolStripMenuItem2, RenommerToolStripMenuItem3}
            it.Text = If(fr, "Renommer", "Rename")
        Next
        For Each it As ToolStripMenuItem In {SymbologieToolStripMenuItem, SymbologieToolStripMenuItem2, SymbologieToolStripMenuItem3}
            it.Text = If(fr, "Symbologie", "Symbology")
        Next
        For Each it As ToolStripMenuItem In {ExporterLesSourcesToolStripMenuItem1, ExporterLesSourcesToolStripMenuItem2}
            it.Text = If(fr, "Exporter les entités sources", "Export the source features")
        Next
        ExporterUneMoyenneToolStripMenuItem.Text = If(fr, "Exporter une moyenne", "Export an average")
        RenommerLeGroupeToolStripMenuItem.Text = If(fr, "Renommer le groupe", "Rename the group")

        ' Each legend is tied to the map of its tab through GetOcx. Legend2 and Legend3 are bound
        ' only if they are not disposed; Legend1 is always bound.
        Legend1.Map = Principal.AxMap1.GetOcx
        If Not Legend2.IsDisposed Then Legend2.Map = Principal.AxMap2.GetOcx
        If Not Legend3.IsDisposed Then Legend3.Map = Principal.AxMap3.GetOcx
    End Sub

    Private Sub Contrôle_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The legends hold the layers of the maps: the window is only hidden.
        If e.CloseReason = CloseReason.UserClosing Then
            ' Only a close by the user is cancelled. A close for any other reason, such as the
            ' program shutting down, goes ahead and the form is disposed.
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub Legend1_LayerMouseUp(handle As Integer, e As MouseEventArgs) Handles Legend1.LayerMouseUp
        ' layactif() runs on every button release over a layer, before the right-button test. Only
        ' the right button then also opens this legend's context menu.
        layactif()
        If e.Button = MouseButtons.Right Then menucontext1()
    End Sub

    Private Sub Legend2_LayerMouseUp(handle As Integer, e As MouseEventArgs) Handles Legend2.LayerMouseUp
        layactif()
        If e.Button = MouseButtons.Right Then menucontext2()
    End Sub

    Private Sub Legend3_LayerMouseUp(handle As Integer, e As MouseEventArgs) Handles Legend3.LayerMouseUp
        layactif()
        If e.Button = MouseButtons.Right Then menucontext3()
    End Sub

    ''' <summary>
    ''' Shared by the three zoom items. The sender is not passed on, so zoomsurlacouche() takes no
    ''' account of which item was clicked.
    ''' </summary>
    Private Sub Zoom_Click(sender As Object, e As EventArgs) Handles ZoomSurLaCoucheToolStripMenuItem.Click, ZoomSurLaCoucheToolStripMenuItem2.Click, ZoomSurLaCoucheToolStripMenuItem3.Click
        zoomsurlacouche()
    End Sub

    Private Sub Supprimer_Click(sender As Object, e As EventArgs) Handles SupprimerLaCoucheToolStripMenuItem.Click, SupprimerLaCoucheToolStripMenuItem2.Click, SupprimerLaCoucheToolStripMenuItem3.Click
        Dim q As String = If(LN = "FR", "Supprimer la couche ?", "Remove the layer?")
        ' The layer is removed only on Yes; No leaves everything as it was.
        If MsgBox(q, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then supprimerlacouche()
    End Sub

    Private Sub Table_Click(sender As Object, e As EventArgs) Handles menu_table.Click, TableToolStripMenuItem2.Click, TableToolStripMenuItem3.Click
        affichtable()
        ' Table_FormClosing enables both again.
        menu_table.Enabled = False
        Principal.ToolStripButton53.Enabled = False
    End Sub

    Private Sub Renommer_Click(sender As Object, e As EventArgs) Handles RenommerToolStripMenuItem.Click, RenommerToolStripMenuItem2.Click, RenommerToolStripMenuItem3.Click
        Renommer.Show()
    End Sub

    Private Sub Symbologie_Click(sender As Object, e As EventArgs) Handles SymbologieToolStripMenuItem.Click, SymbologieToolStripMenuItem2.Click, SymbologieToolStripMenuItem3.Click
        ' myClass is bracketed because MyClass is a Visual Basic keyword. Only the exact result
        ' "Point" opens the point symbology; every other result opens SymSURFACE.
        If [myClass]() = "Point" Then
            SymbologiePOINT.Show()
        Else
            SymSURFACE.Show()
        End If
    End Sub

    Private Sub ExporterLesSources_Click(sender As Object, e As EventArgs) Handles ExporterLesSourcesToolStripMenuItem1.Click, ExporterLesSourcesToolStripMenuItem2.Click
        ' These dialogs are shown modeless through their default instances, so this window stays
        ' usable while they are open.
        Exporter_les_entités_sources.Show()
    End Sub

    Private Sub ExporterUneMoyenne_Click(sender As Object, e As EventArgs) Handles ExporterUneMoyenneToolStripMenuItem.Click
        Exporter_une_moyenne.Show()
    End Sub

    Private Sub RenommerLeGroupe_Click(sender As Object, e As EventArgs) Handles RenommerLeGroupeToolStripMenuItem.Click
        RenommerGroupe.Show()
    End Sub

End Class
