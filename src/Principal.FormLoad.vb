Imports MapWinGIS
Partial Public Class Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts every menu, tooltip and tab caption in the language chosen by LN, then prepares the
    ''' three maps for the clicks, box selections and hover outline handled in
    ''' Principal.MapTools.vb, and finally shows Contrôle.
    ''' </summary>
    Private Sub Principal_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Only "FR" gives French; any other LN takes the English branch.
        If LN = "FR" Then
            ' The title is the same in both branches and carries the project name loaded by
            ' ouvrirprojet or set for a new project.
            Me.Text = "MapMorphy - " & nomproj
            FichierToolStripMenuItem.Text = "Fichier"
            NouveauToolStripMenuItem.Text = "Nouveau"
            OuvrirToolStripMenuItem.Text = "Ouvrir"
            EnregistrerToolStripMenuItem.Text = "Enregistrer"
            QuitterToolStripMenuItem.Text = "Quitter"
            EnregistrerToolStripMenuItem1.ToolTipText = "Enregistrer le projet"
            AideToolStripMenuItem.Text = "Aide"
            TableEsToolStripMenuItem.Text = "Guide de l'utilisateur"
            LicenceToolStripMenuItem.Text = "Licence"
            AProposToolStripMenuItem.Text = "À propos"

            ' Drop-down that holds the four processing items below, the same items ModuleACP.menus
            ' saves and restores as step flags.
            ToolStripDropDownButton5.ToolTipText = "Traitements"
            AjustementToolStripMenuItem1.Text = "Ajustement des images"
            InterpolationToolStripMenuItem1.Text = "Interpolation"
            ACPToolStripMenuItem.Text = "ACP"
            CartographieToolStripMenuItem.Text = "Cartographie"
            ' ToolStripButton20, 2, 21 and 22 set the cursor mode of all three maps at once and
            ' end selection mode through finselection.
            ToolStripButton20.ToolTipText = "Zoom avant"
            ToolStripButton2.ToolTipText = "Zoom arrière"
            ToolStripButton21.ToolTipText = "Se déplacer"
            ToolStripButton22.ToolTipText = "Pointeur"
            ' ToolStripButton23 turns on selection mode on all three maps, and ToolStripButton25
            ' clears the selection.
            ToolStripButton23.ToolTipText = "Sélectionner"
            ToolStripButton25.ToolTipText = "Annuler la sélection"
            ToolStripButton48.ToolTipText = "Aller à XY"
            ' ToolStripButton50 opens Identifier and makes each later box selection refresh it.
            ToolStripButton50.ToolTipText = "Identifier"
            ToolStripButton53.ToolTipText = "Table attributaire"
            ToolStripDropDownButton3.ToolTipText = "Mesurer"
            UnePolyligneToolStripMenuItem.Text = "Une polyligne"
            UnpolygoneToolStripMenuItem1.Text = "Un polygone"
            ' ToolStripButton55 is the button that modeltest clicks to draw the PCA model.
            ToolStripButton55.ToolTipText = "Modélisation ACP"

            ' ToolStripButton3 collapses or restores the right-hand panel so the main view can
            ' take the whole width.
            ToolStripButton3.ToolTipText = "Agrandir la vue principale"
            ' ToolStripButton5 and 8 give the second or third view the whole height of its column;
            ' ToolStripButton6 and 9 swap that view into the main position.
            ToolStripButton5.ToolTipText = "Agrandir la vue"
            ToolStripButton8.ToolTipText = "Agrandir la vue"
            ToolStripButton6.ToolTipText = "Mettre en vue principale"
            ToolStripButton9.ToolTipText = "Mettre en vue principale"
            ' Each group of three lists one button per view toolbar, in the order main view,
            ' second view, third view. This matches the pairs 11/46, 15/41 and 19/45 used for
            ' previous and next extents.
            For Each b As ToolStripButton In {ToolStripButton4, ToolStripButton12, ToolStripButton16}
                b.ToolTipText = "Zoom avant"
            Next
            For Each b As ToolStripButton In {ToolStripButton7, ToolStripButton13, ToolStripButton17}
                b.ToolTipText = "Zoom arrière"
            Next
            For Each b As ToolStripButton In {ToolStripButton10, ToolStripButton14, ToolStripButton18}
                b.ToolTipText = "Vue complète"
            Next
            For Each b As ToolStripButton In {ToolStripButton11, ToolStripButton15, ToolStripButton19}
                ' Previous and next extents step through the memotab history kept by etenduepred
                ' and etenduesuiv.
                b.ToolTipText = "Vue précédente"
            Next
            For Each b As ToolStripButton In {ToolStripButton46, ToolStripButton41, ToolStripButton45}
                b.ToolTipText = "Vue suivante"
            Next
            For Each b As ToolStripButton In {ToolStripButton1, ToolStripButton24, ToolStripButton38}
                b.ToolTipText = "Exporter une image"
            Next
            For Each b As ToolStripButton In {ToolStripButton26, ToolStripButton30, ToolStripButton34}
                b.ToolTipText = "Premier"
            Next
            For Each b As ToolStripButton In {ToolStripButton27, ToolStripButton31, ToolStripButton35}
                b.ToolTipText = "Précédent"
            Next
            For Each b As ToolStripButton In {ToolStripButton28, ToolStripButton32, ToolStripButton36}
                b.ToolTipText = "Suivant"
            Next
            For Each b As ToolStripButton In {ToolStripButton29, ToolStripButton33, ToolStripButton37}
                b.ToolTipText = "Dernier"
            Next
            ' These buttons open a detached Vue window titled "vue FO", "vue EM" or "vue EG" with
            ' a counter.
            For Each b As ToolStripButton In {ToolStripButton54, ToolStripButton56, ToolStripButton57}
                b.ToolTipText = "Vue détachée"
            Next
            ' One field chooser per view.
            For Each c As ToolStripComboBox In {ToolStripComboBox1, ToolStripComboBox2, ToolStripComboBox3}
                c.ToolTipText = "Champ affiché"
            Next
            ' The handlers set the caption of these drop-downs to "EXT" or "NAV" to show the
            ' current mode.
            For Each d As ToolStripDropDownButton In {ToolStripDropDownButton8, ToolStripDropDownButton9, ToolStripDropDownButton10}
                d.ToolTipText = "Mode d'affichage"
            Next
            ' EXT leaves visible only the layers whose file path contains PathPROJET followed by
            ' "\Image_".
            For Each m As ToolStripMenuItem In {ModeIsolationToolStripMenuItem, ModeToolStripMenuItem, ModeIsolationToolStripMenuItem1}
                m.Text = "EXT : isoler l'image"
            Next
            For Each m As ToolStripMenuItem In {ModeNavigationToolStripMenuItem, ModeNavigationToolStripMenuItem1, ModeNavigationToolStripMenuItem2}
                m.Text = "NAV : navigation"
            Next
            ' ToolStripButton63 copies the selected cells of DataGridView2 with their column
            ' headers.
            ToolStripButton61.ToolTipText = "Copier la sélection"
            ToolStripButton62.ToolTipText = "Copier la sélection"
            ToolStripButton63.ToolTipText = "Copier la sélection"
            ' survolcarte writes the coordinates here as "x ; y", only while the main view is
            ' "form".
            ToolStripTextBox7.ToolTipText = "Coordonnées x ; y"

            ' Six tabs: shapes, adjustment, PCA, PCA results, geography and table.
            TabPage1.Text = "Formes"
            TabPage2.Text = "Ajustement"
            TabPage3.Text = "ACP"
            TabPage4.Text = "Résultats ACP"
            TabPage5.Text = "Géographie"
            TabPage6.Text = "Tableau"
            ' Double-clicking TabControl1, 2 or 3 calls vueforme, acpprinc or geoprinc to make
            ' that view the main one.
            ToolTip1.SetToolTip(TabControl1, "Double-cliquer pour mettre en vue principale")
            ToolTip1.SetToolTip(TabControl2, "Double-cliquer pour mettre en vue principale")
            ToolTip1.SetToolTip(TabControl3, "Double-cliquer pour mettre en vue principale")
        Else
            ' The English branch sets the same controls as the French one, so a control translated
            ' in one block must also be added to the other.
            Me.Text = "MapMorphy - " & nomproj
            FichierToolStripMenuItem.Text = "File"
            NouveauToolStripMenuItem.Text = "New"
            OuvrirToolStripMenuItem.Text = "Open"
            EnregistrerToolStripMenuItem.Text = "Save"
            QuitterToolStripMenuItem.Text = "Exit"
            EnregistrerToolStripMenuItem1.ToolTipText = "Save project"
            AideToolStripMenuItem.Text = "Help"
            TableEsToolStripMenuItem.Text = "User guide"
            ' "Licence" and "Interpolation" are identical in both languages but are still set in
            ' each branch.
            LicenceToolStripMenuItem.Text = "Licence"
            AProposToolStripMenuItem.Text = "About"

            ToolStripDropDownButton5.ToolTipText = "Processing"
            AjustementToolStripMenuItem1.Text = "Image adjustment"
            InterpolationToolStripMenuItem1.Text = "Interpolation"
            ' The PCA menu item is the one ACPToolStripMenuItem_Click opens the ACP window from.
            ACPToolStripMenuItem.Text = "PCA"
            CartographieToolStripMenuItem.Text = "Mapping"
            ToolStripButton20.ToolTipText = "Zoom in"
            ToolStripButton2.ToolTipText = "Zoom out"
            ToolStripButton21.ToolTipText = "Pan"
            ToolStripButton22.ToolTipText = "Pointer"
            ToolStripButton23.ToolTipText = "Select"
            ToolStripButton25.ToolTipText = "Clear selection"
            ToolStripButton48.ToolTipText = "Go to XY"
            ToolStripButton50.ToolTipText = "Identify"
            ToolStripButton53.ToolTipText = "Attribute table"
            ToolStripDropDownButton3.ToolTipText = "Measure"
            UnePolyligneToolStripMenuItem.Text = "A polyline"
            UnpolygoneToolStripMenuItem1.Text = "A polygon"
            ToolStripButton55.ToolTipText = "PCA model"

            ToolStripButton3.ToolTipText = "Enlarge the main view"
            ToolStripButton5.ToolTipText = "Enlarge the view"
            ToolStripButton8.ToolTipText = "Enlarge the view"
            ToolStripButton6.ToolTipText = "Make main view"
            ToolStripButton9.ToolTipText = "Make main view"
            For Each b As ToolStripButton In {ToolStripButton4, ToolStripButton12, ToolStripButton16}
                b.ToolTipText = "Zoom in"
            Next
            For Each b As ToolStripButton In {ToolStripButton7, ToolStripButton13, ToolStripButton17}
                b.ToolTipText = "Zoom out"
            Next
            For Each b As ToolStripButton In {ToolStripButton10, ToolStripButton14, ToolStripButton18}
                b.ToolTipText = "Full extent"
            Next
            For Each b As ToolStripButton In {ToolStripButton11, ToolStripButton15, ToolStripButton19}
                b.ToolTipText = "Previous extent"
            Next
            For Each b As ToolStripButton In {ToolStripButton46, ToolStripButton41, ToolStripButton45}
                b.ToolTipText = "Next extent"
            Next
            For Each b As ToolStripButton In {ToolStripButton1, ToolStripButton24, ToolStripButton38}
                b.ToolTipText = "Export an image"
            Next
            For Each b As ToolStripButton In {ToolStripButton26, ToolStripButton30, ToolStripButton34}
                b.ToolTipText = "First"
            Next
            For Each b As ToolStripButton In {ToolStripButton27, ToolStripButton31, ToolStripButton35}
                b.ToolTipText = "Previous"
            Next
            For Each b As ToolStripButton In {ToolStripButton28, ToolStripButton32, ToolStripButton36}
                b.ToolTipText = "Next"
            Next
            For Each b As ToolStripButton In {ToolStripButton29, ToolStripButton33, ToolStripButton37}
                b.ToolTipText = "Last"
            Next
            For Each b As ToolStripButton In {ToolStripButton54, ToolStripButton56, ToolStripButton57}
                b.ToolTipText = "Detached view"
            Next
            For Each c As ToolStripComboBox In {ToolStripComboBox1, ToolStripComboBox2, ToolStripComboBox3}
                c.ToolTipText = "Displayed field"
            Next
            For Each d As ToolStripDropDownButton In {ToolStripDropDownButton8, ToolStripDropDownButton9, ToolStripDropDownButton10}
                d.ToolTipText = "Display mode"
            Next
            ' The captions carry the same EXT/NAV prefixes the drop-downs display.
            For Each m As ToolStripMenuItem In {ModeIsolationToolStripMenuItem, ModeToolStripMenuItem, ModeIsolationToolStripMenuItem1}
                m.Text = "EXT: isolate the image"
            Next
            For Each m As ToolStripMenuItem In {ModeNavigationToolStripMenuItem, ModeNavigationToolStripMenuItem1, ModeNavigationToolStripMenuItem2}
                m.Text = "NAV: navigation"
            Next
            ToolStripButton61.ToolTipText = "Copy the selection"
            ToolStripButton62.ToolTipText = "Copy the selection"
            ToolStripButton63.ToolTipText = "Copy the selection"
            ToolStripTextBox7.ToolTipText = "Coordinates x ; y"

            TabPage1.Text = "Shapes"
            TabPage2.Text = "Adjustment"
            TabPage3.Text = "PCA"
            TabPage4.Text = "PCA results"
            TabPage5.Text = "Geography"
            TabPage6.Text = "Table"
            ' The tooltips are attached through ToolTip1 because the tab controls have no tooltip
            ' property of their own.
            ToolTip1.SetToolTip(TabControl1, "Double-click to make it the main view")
            ToolTip1.SetToolTip(TabControl2, "Double-click to make it the main view")
            ToolTip1.SetToolTip(TabControl3, "Double-click to make it the main view")
        End If

        ' Principal.MapHover.vb:18 highlights the shape under the pointer only on a map with this back colour.
        AxMap1.CtlBackColor = colorFonce
        ' survolcarte applies the same colour test to AxMap1 and AxMap3, so changing these colours
        ' turns the hover outline off.
        AxMap2.CtlBackColor = colorFonce
        AxMap3.CtlBackColor = colorFonce
        ' Needed so the map raises MouseDownEvent, which feeds cliccarte for measuring and
        ' single-click selection.
        AxMap1.SendMouseDown = True
        AxMap2.SendMouseDown = True
        AxMap3.SendMouseDown = True
        ' Needed so a dragged box raises SelectBoxFinal, which the AxMapN_SelectBoxFinal handlers
        ' pass to selectionbox.
        AxMap1.SendSelectBoxFinal = True
        AxMap2.SendSelectBoxFinal = True
        AxMap3.SendSelectBoxFinal = True

        ' Cartography is offered only in interface type 3, though its Enabled state is still saved
        ' with the project.
        CartographieToolStripMenuItem.Visible = (Interfacex = 3)

        ' Shown last, once the maps are set up, because selection and mode handlers read its
        ' legends and tabs.
        Contrôle.Show()
    End Sub

End Class
