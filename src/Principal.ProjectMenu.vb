' Handles the form's menu and toolbar events. Picking a value in any of three tool-strip combo
' boxes shows only the matching category in the project image layers on AxMap1 and copies
' attribute values into text boxes. New and Open compare each map's current MapState string with
' the baseline that the MapStateEvent handlers record. They ask whether to save only when the two
' differ, then launch a fresh copy of the executable and exit. Other items show dialogs, copy grid
' selections to the clipboard or open PDF documents. Interfacex drives most branches: 1 uses
' AxMap1 alone, 2 and 3 also use AxMap2, and 3 fills two extra text boxes. State is shared through
' class-level fields such as shpview, idview, MSaxmap1_1 and MSaxmap2_1.
Imports MapWinGIS
Partial Public Class Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calls Show on the default instance of Grille_géo, so repeated clicks bring up the same form
    ''' instead of creating a new one each time.
    ''' </summary>
    Private Sub CartographieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CartographieToolStripMenuItem.Click
        Grille_géo.Show()
    End Sub
    ''' <summary>
    ''' In every project image layer, shows only the category whose name equals idview as text, and
    ''' reads that row's values into the text boxes. Example: with idview = 12, the category named
    ''' "12" becomes visible and every other category is hidden. With idview = 0 the idview &lt;&gt;
    ''' 0 test fails for every category, so all of them are hidden and the text boxes keep their
    ''' previous values.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' The layer count comes from Contrôle.Legend1, but the handles come from AxMap1, so
        ' positions 0 to Count-1 must also exist on AxMap1. get_LayerHandle turns each position
        ' into the handle that get_GetObject needs.
        For numlayer = 0 To Contrôle.Legend1.Layers.Count - 1
            Dim layer_handle As Integer = AxMap1.get_LayerHandle(numlayer)
            ' The result goes into the class-level shpview field, so after the loop it still
            ' refers to the last layer examined.
            shpview = AxMap1.get_GetObject(layer_handle)
            Dim valeurpseudoview As String = idview.ToString
            ' Only layers whose file path contains the project folder followed by \Image_ are
            ' changed. InStr returns 0 when that text is absent, and under VB's default binary
            ' comparison the match is case-sensitive.
            Dim filnam As String = PathPROJET & "\Image_"
            If InStr(shpview.Filename, filnam) = 0 Then
                Continue For
            End If

            For i = 0 To shpview.Categories.Count - 1
                ' Category names are compared as text with idview.ToString, so a name such as "07"
                ' or " 7" would not match idview 7.
                If shpview.Categories(i).Name = valeurpseudoview And idview <> 0 Then
                    shpview.Categories(i).DrawingOptions.Visible = True
                    ' Redraw is called inside the loop for each match, before later categories of
                    ' the same layer have been hidden.
                    AxMap1.Redraw()
                    Dim ytutte As Integer
                    ' The combo box's selected position is passed as the first CellValue argument
                    ' and idview as the second. The combo items must therefore stay in the order
                    ' CellValue expects, and a SelectedIndex of -1 (nothing selected) is passed
                    ' through unchanged.
                    ytutte = ToolStripComboBox1.SelectedIndex
                    ToolStripTextBox4.Text = sfACP_P.CellValue(ytutte, idview).ToString
                    ' Only interface 3 reads the second and third combo boxes; in other interfaces
                    ' ToolStripTextBox5 and ToolStripTextBox6 are left as they are.
                    If Interfacex = 3 Then

                        Dim xtutte As Integer

                        xtutte = ToolStripComboBox2.SelectedIndex
                        ToolStripTextBox5.Text = sfACP_P.CellValue(xtutte, idview).ToString
                        Dim ztutte As Integer

                        ztutte = ToolStripComboBox3.SelectedIndex
                        ToolStripTextBox6.Text = sfACP_P.CellValue(ztutte, idview).ToString
                    End If
                Else
                    shpview.Categories(i).DrawingOptions.Visible = False
                End If
            Next
        Next numlayer
    End Sub

    ''' <summary>
    ''' Same show-and-read pass as the first combo box handler, triggered by the second combo box.
    ''' It has no idview &lt;&gt; 0 test, so with idview = 0 a category named "0" is shown.
    ''' </summary>
    Private Sub ToolStripComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox2.SelectedIndexChanged
        For numlayer = 0 To Contrôle.Legend1.Layers.Count - 1
            Dim layer_handle As Integer = AxMap1.get_LayerHandle(numlayer)
            shpview = AxMap1.get_GetObject(layer_handle)
            shpview = AxMap1.get_GetObject(layer_handle)
            Dim valeurpseudoview As String = idview.ToString
            Dim filnam As String = PathPROJET & "\Image_"
            If InStr(shpview.Filename, filnam) = 0 Then
                Continue For
            End If
            For i = 0 To shpview.Categories.Count - 1
                If shpview.Categories(i).Name = valeurpseudoview Then
                    shpview.Categories(i).DrawingOptions.Visible = True
                    AxMap1.Redraw()
                    Dim ytutte As Integer

                    ytutte = ToolStripComboBox1.SelectedIndex
                    ToolStripTextBox4.Text = sfACP_P.CellValue(ytutte, idview).ToString
                    If Interfacex = 3 Then

                        Dim xtutte As Integer
                        xtutte = ToolStripComboBox2.SelectedIndex
                        ToolStripTextBox5.Text = sfACP_P.CellValue(xtutte, idview).ToString
                        Dim ztutte As Integer
                        ztutte = ToolStripComboBox3.SelectedIndex
                        ToolStripTextBox6.Text = sfACP_P.CellValue(ztutte, idview).ToString
                    End If
                Else
                    shpview.Categories(i).DrawingOptions.Visible = False
                End If
            Next
        Next numlayer
    End Sub

    ''' <summary>
    ''' Same pass again, triggered by the third combo box. Each of the three selections refreshes
    ''' all three text boxes, not only its own.
    ''' </summary>
    Private Sub ToolStripComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox3.SelectedIndexChanged
        For numlayer = 0 To Contrôle.Legend1.Layers.Count - 1
            Dim layer_handle As Integer = AxMap1.get_LayerHandle(numlayer)
            shpview = AxMap1.get_GetObject(layer_handle)
            shpview = AxMap1.get_GetObject(layer_handle)
            Dim valeurpseudoview As String = idview.ToString
            Dim filnam As String = PathPROJET & "\Image_"
            If InStr(shpview.Filename, filnam) = 0 Then
                Continue For
            End If
            For i = 0 To shpview.Categories.Count - 1
                If shpview.Categories(i).Name = valeurpseudoview Then
                    shpview.Categories(i).DrawingOptions.Visible = True
                    AxMap1.Redraw()
                    Dim ytutte As Integer

                    ytutte = ToolStripComboBox1.SelectedIndex
                    ToolStripTextBox4.Text = sfACP_P.CellValue(ytutte, idview).ToString
                    If Interfacex = 3 Then

                        Dim xtutte As Integer

                        xtutte = ToolStripComboBox2.SelectedIndex
                        ToolStripTextBox5.Text = sfACP_P.CellValue(xtutte, idview).ToString
                        Dim ztutte As Integer

                        ztutte = ToolStripComboBox3.SelectedIndex
                        ToolStripTextBox6.Text = sfACP_P.CellValue(ztutte, idview).ToString
                    End If
                Else
                    shpview.Categories(i).DrawingOptions.Visible = False
                End If
            Next
        Next numlayer
    End Sub

    ''' <summary>
    ''' Starts a fresh session by launching a new copy of the running executable and exiting this
    ''' one. It asks about saving only when a map's current MapState differs from the baseline
    ''' stored by the MapStateEvent handlers.
    ''' </summary>
    Private Sub NouveauToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NouveauToolStripMenuItem.Click
        ' Cleared first, so it is False even when the user later cancels.
        ouvrir = False

        If Interfacex = 1 Then
            MSaxmap1_2 = AxMap1.MapState
            ' StrComp returns 0 for identical strings, so an unchanged map skips the save prompt
            ' and restarts at once.
            If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 Then
                ' The form is disposed and pending messages are processed with DoEvents before the
                ' new process starts. quitta is set before Application.Exit, so it is already True
                ' while the remaining forms close.
                Me.Dispose()
                System.Windows.Forms.Application.DoEvents()

                quitta = True
                System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                System.Windows.Forms.Application.Exit()
                Exit Sub
            End If
            If LN = "FR" Then
                ' Yes saves through enreg before restarting, No restarts without saving, and
                ' Cancel leaves the current session untouched.
                result = MsgBox("Voulez-vous enregistrer ?", MsgBoxStyle.YesNoCancel)
            Else
                result = MsgBox("Do you want to save?", MsgBoxStyle.YesNoCancel)
            End If
            If result = MsgBoxResult.Yes Then
                enreg()
                Me.Dispose()
                System.Windows.Forms.Application.DoEvents()
                quitta = True
                System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                System.Windows.Forms.Application.Exit()

            ElseIf result = MsgBoxResult.No Then
                quitta = True
                System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                System.Windows.Forms.Application.Exit()

            ElseIf result = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If
        ' Interfaces 2 and 3 compare both maps. Because And does not short-circuit, both StrComp
        ' calls always run, and a change on either map brings up the prompt.
        If Interfacex = 2 Or Interfacex = 3 Then
            If LN = "FR" Then
                ' AxMap2 is zoomed to its full extent before its state is read, so the state
                ' compared against MSaxmap2_1 is the one taken after that zoom.
                AxMap2.ZoomToMaxExtents()
                MSaxmap1_2 = AxMap1.MapState
                MSaxmap2_2 = AxMap2.MapState
                If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 And StrComp(MSaxmap2_1, MSaxmap2_2) = 0 Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()

                    Exit Sub
                End If


                ' In this branch No also disposes the form before restarting; it differs from Yes
                ' only in not calling enreg.
                Dim reponse As MsgBoxResult = MsgBox("Voulez-vous enregistrer ?", MsgBoxStyle.YesNoCancel)
                If reponse = MsgBoxResult.Yes Then
                    enreg()
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.No Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.Cancel Then
                    Exit Sub
                End If

            Else
                ' English branch of the same two-map check; only the prompt text differs from the
                ' French branch.
                AxMap2.ZoomToMaxExtents()
                MSaxmap1_2 = AxMap1.MapState
                MSaxmap2_2 = AxMap2.MapState
                If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 And StrComp(MSaxmap2_1, MSaxmap2_2) = 0 Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()


                    Exit Sub
                End If


                Dim reponse As MsgBoxResult = MsgBox("Do you want to save?", MsgBoxStyle.YesNoCancel)
                If reponse = MsgBoxResult.Yes Then
                    enreg()
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.No Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.Cancel Then
                    Exit Sub
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares and shows the title dialog. In interface 2 the prefilled code comes from
    ''' CellValue(1, idcible), in interface 1 it is the fixed code 1, and in interface 3 nothing
    ''' happens.
    ''' </summary>
    Private Sub ToolStripButton1_Click_2(sender As Object, e As EventArgs) Handles ToolStripButton1.Click


        If Interfacex = 2 Then
            ' With On Error Resume Next, any failure in the following statements is skipped
            ' silently, for example ToString on a cell value that is Nothing. The dialog may then
            ' open showing its previous text.
            On Error Resume Next
            ' HCappel is 1 from this button and 2 from ToolStripButton24. It is set before Show,
            ' so the value is in place when the dialog opens.
            HCappel = 1
            If LN = "FR" Then
                Saisie_du_titre.TextBox1.Text = "Code image :" & sfACP_P.CellValue(1, idcible).ToString
            Else
                Saisie_du_titre.TextBox1.Text = "Image code:" & sfACP_P.CellValue(1, idcible).ToString
            End If

            Saisie_du_titre.Show()
        End If

        If Interfacex = 1 Then
            On Error Resume Next
            HCappel = 1
            If LN = "FR" Then
                Saisie_du_titre.TextBox1.Text = "Code image : 1"
            Else
                Saisie_du_titre.TextBox1.Text = "Image code: 1"
            End If
            ' Interface 1 always prefills code 1 and never reads sfACP_P.
            Saisie_du_titre.Show()
        End If


    End Sub

    ''' <summary>
    ''' Same dialog as ToolStripButton1 in interface 2, but with HCappel = 2, no interface check and
    ''' no On Error. An exception from CellValue or ToString therefore propagates out of this
    ''' handler.
    ''' </summary>
    Private Sub ToolStripButton24_Click_1(sender As Object, e As EventArgs) Handles ToolStripButton24.Click
        HCappel = 2
        If LN = "FR" Then
            Saisie_du_titre.TextBox1.Text = "Code image :" & sfACP_P.CellValue(1, idcible).ToString
        Else
            Saisie_du_titre.TextBox1.Text = "Image code:" & sfACP_P.CellValue(1, idcible).ToString
        End If

        Saisie_du_titre.Show()
    End Sub

    Private Sub Principal_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' A WinForms control has a single parent, so adding ToolStrip4 to TabPage3 moves it out of
        ' its previous container. Doing this in Shown means the move happens when the form is
        ' first displayed.
        Me.TabPage3.Controls.Add(ToolStrip4)
    End Sub

    Private Sub EnregistrerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnregistrerToolStripMenuItem.Click
        enreg()
    End Sub

    Private Sub ToolStripButton61_Click(sender As Object, e As EventArgs) Handles ToolStripButton61.Click
        ' Header text is always included, so pasted data carries the column headings.
        DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText

        ' GetClipboardContent returns Nothing when no cells are selected, and SetDataObject does
        ' not accept Nothing. The count check keeps an empty selection from raising an error.
        If DataGridView1.GetCellCount(DataGridViewElementStates.Selected) > 0 Then
            ' Add the selection to the clipboard.
            Clipboard.SetDataObject(DataGridView1.GetClipboardContent())
        End If
    End Sub

    Private Sub ToolStripButton62_Click(sender As Object, e As EventArgs) Handles ToolStripButton62.Click

        ' Same copy as ToolStripButton61, applied to DataGridView3 with the same header and
        ' empty-selection rules.
        DataGridView3.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText

        If DataGridView3.GetCellCount(DataGridViewElementStates.Selected) > 0 Then
            ' Add the selection to the clipboard.
            Clipboard.SetDataObject(DataGridView3.GetClipboardContent())
        End If
    End Sub

    ''' <summary>
    ''' Second save menu item; it calls the same enreg as EnregistrerToolStripMenuItem.
    ''' </summary>
    Private Sub EnregistrerToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles EnregistrerToolStripMenuItem1.Click
        enreg()
    End Sub

    Private Sub Principal_Leave(sender As Object, e As EventArgs) Handles Me.Leave
    End Sub

    Private Sub ToolStripTextBox4_MouseEnter(sender As Object, e As EventArgs) Handles ToolStripTextBox4.MouseEnter
        Dim t As String
        t = e.ToString
    End Sub

    ''' <summary>
    ''' Same save-check-and-restart flow as New. Here the language test sits outside the interface-1
    ''' test, and in interfaces 2 and 3 Démarrage's tab control is also switched to index 1 after
    ''' the exit request.
    ''' </summary>
    Private Sub OuvrirToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OuvrirToolStripMenuItem.Click
        ouvrir = False

        If LN = "FR" Then
            If Interfacex = 1 Then
                MSaxmap1_2 = AxMap1.MapState

                If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                    Exit Sub
                End If

                Dim reponse As MsgBoxResult = MsgBox("Voulez-vous enregistrer ?", MsgBoxStyle.YesNoCancel)

                ' enreg finishes before the form is disposed, so anything it reads from the form
                ' is still available.
                If reponse = MsgBoxResult.Yes Then
                    enreg()
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()

                ElseIf reponse = MsgBoxResult.No Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.Cancel Then
                    Exit Sub

                End If
            End If
        Else

            If Interfacex = 1 Then
                MSaxmap1_2 = AxMap1.MapState
                If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()

                    Exit Sub
                End If

                Dim reponse As MsgBoxResult = MsgBox("Do you want to save?", MsgBoxStyle.YesNoCancel)
                If reponse = MsgBoxResult.Yes Then
                    enreg()
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.No Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                ElseIf reponse = MsgBoxResult.Cancel Then
                    Exit Sub

                End If
            End If
        End If
        ' The interface-1 block above either returns or has already requested exit, so only
        ' interfaces 2 and 3 do work here.
        If Interfacex = 2 Or Interfacex = 3 Then
            If LN = "FR" Then
                ' As in New, AxMap2 is zoomed to full extent before both states are captured for
                ' comparison.
                AxMap2.ZoomToMaxExtents()
                MSaxmap1_2 = AxMap1.MapState
                MSaxmap2_2 = AxMap2.MapState
                If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 And StrComp(MSaxmap2_1, MSaxmap2_2) = 0 Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()


                    ' Application.Exit returns to the caller, so this assignment still runs after
                    ' the exit request. Exit Sub then skips the save prompt on the unchanged-state
                    ' path.
                    Démarrage.TabControl1.SelectedIndex = 1

                    Exit Sub
                End If

                ' Yes saves, No skips saving, and both restart and then switch Démarrage's tab;
                ' Cancel returns with nothing changed.
                Dim reponse As MsgBoxResult = MsgBox("Voulez-vous enregistrer ?", MsgBoxStyle.YesNoCancel)
                If reponse = MsgBoxResult.Yes Then
                    enreg()
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                    Démarrage.TabControl1.SelectedIndex = 1

                ElseIf reponse = MsgBoxResult.No Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                    Démarrage.TabControl1.SelectedIndex = 1
                ElseIf reponse = MsgBoxResult.Cancel Then
                    Exit Sub
                End If


            Else
                ' English branch of the two-map check; apart from the prompt text, it matches the
                ' French branch step for step.
                AxMap2.ZoomToMaxExtents()
                MSaxmap1_2 = AxMap1.MapState
                MSaxmap2_2 = AxMap2.MapState
                If StrComp(MSaxmap1_1, MSaxmap1_2) = 0 And StrComp(MSaxmap2_1, MSaxmap2_2) = 0 Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True
                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                    Démarrage.TabControl1.SelectedIndex = 1


                    Exit Sub
                End If
                Dim reponse As MsgBoxResult = MsgBox("Do you want to save?", MsgBoxStyle.YesNoCancel)
                If reponse = MsgBoxResult.Yes Then
                    enreg()
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                    Démarrage.TabControl1.SelectedIndex = 1
                ElseIf reponse = MsgBoxResult.No Then
                    Me.Dispose()
                    System.Windows.Forms.Application.DoEvents()

                    quitta = True

                    System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    System.Windows.Forms.Application.Exit()
                    Démarrage.TabControl1.SelectedIndex = 1
                ElseIf reponse = MsgBoxResult.Cancel Then
                    Exit Sub
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Whenever AxMap1's state changes, record it as the baseline that New and Open compare
    ''' against. In view 1 only AxMap1 is tracked; in views 2 and 3 both maps are tracked, so
    ''' either map's event refreshes both baselines.
    ''' </summary>
    Private Sub AxMap1_MapStateEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MapStateEvent) Handles AxMap1.MapStateEvent
        ' With any Interfacex value other than 1, 2 or 3, neither baseline is updated.
        If Interfacex = 1 Then
            MSaxmap1_1 = AxMap1.MapState
        End If
        If Interfacex = 2 Or Interfacex = 3 Then
            MSaxmap1_1 = AxMap1.MapState
            MSaxmap2_1 = AxMap2.MapState
        End If

    End Sub

    ''' <summary>
    ''' Must stay identical to the AxMap1 handler. If either handler stopped updating a baseline,
    ''' New and Open would compare against an old value and could skip the save prompt or show it
    ''' needlessly.
    ''' </summary>
    Private Sub AxMap2_MapStateEvent(sender As Object, e As AxMapWinGIS._DMapEvents_MapStateEvent) Handles AxMap2.MapStateEvent

        If Interfacex = 1 Then
            MSaxmap1_1 = AxMap1.MapState
        End If
        If Interfacex = 2 Or Interfacex = 3 Then
            MSaxmap1_1 = AxMap1.MapState
            MSaxmap2_1 = AxMap2.MapState
        End If
    End Sub

    Private Sub AProposToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AProposToolStripMenuItem.Click
        ' Show is modeless, so this form stays usable while the dialog is open.
        A_propos.Show()
    End Sub

    ''' <summary>
    ''' Opens the user guide by passing a PDF path to Process.Start, which hands the file to the
    ''' shell's default handler. The folder is a fixed absolute path, so the guide opens only when
    ''' the file exists there, and the FR test picks the French file name.
    ''' </summary>
    Private Sub TableEsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TableEsToolStripMenuItem.Click
        Dim proc = New Process
        Dim chmod = "C:\Program Files (x86)\MapMorphy 1.1\"
        If LN = "FR" Then
            System.Diagnostics.Process.Start(chmod & "Guide de l'utilisateur.pdf")
        Else
            System.Diagnostics.Process.Start(chmod & "User Guide.pdf")
        End If


    End Sub

    ''' <summary>
    ''' Same pattern as the user guide item: opens the licence PDF from the same fixed folder, with
    ''' the file name chosen by the FR test.
    ''' </summary>
    Private Sub LicenceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenceToolStripMenuItem.Click
        Dim proc = New Process
        Dim chmod = "C:\Program Files (x86)\MapMorphy 1.1\"
        If LN = "FR" Then
            System.Diagnostics.Process.Start(chmod & "Licence MapMorphy.pdf")
        Else
            System.Diagnostics.Process.Start(chmod & "MapMorphy licence.pdf")
        End If

    End Sub


End Class
