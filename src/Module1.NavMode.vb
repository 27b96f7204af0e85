' Puts the map into navigation mode: it relabels the mode button, sets isonav to "nav", then walks
' every legend layer and sets its visibility from the file path of the shapefile found through the
' layer's map handle. Layers under the project's Image_ prefix are always hidden. For Interfacex 3
' or 2, a current selection keeps only interpolated-data layers visible and calls
' afficherformchoix. With no selection, interpolated-data layers are shown again and effacerform
' is called.
Partial Module Module1

    'passage en preview
    Public Sub modeNav()
        Principal.ToolStripDropDownButton8.Text = "NAV"
        isonav = "nav"

        ' Legend index i and map position i are treated as the same layer: the handle comes from
        ' LayerHandle(i), while visibility is set through Legend1.Layers(i).
        For i = 0 To Contrôle.Legend1.Layers.Count - 1
            Dim j = Principal.AxMap1.LayerHandle(i)
            shpview = Principal.AxMap1.GetObject(j)

            Dim cheminpreview = PathPROJET + "\Image_"
            ' InStr returns the 1-based match position, or 0 when there is none, so any nonzero
            ' value counts as True; a match anywhere in the path hides the layer, not only a match
            ' at its start.
            If InStr(shpview.Filename, cheminpreview) Then
                Contrôle.Legend1.Layers(i).Visible = False
                ' Continue For skips both interface checks, so image layers stay hidden whatever
                ' the selection.
                Continue For
            End If


            If Interfacex = 3 Then
                If selshapefile2.NumSelected > 0 And selshapefile3.NumSelected > 0 Then

                    Dim cheminpreview2 = PathPROJET + "\Données interpolées"

                    If InStr(shpview.Filename, cheminpreview2) Then
                        Contrôle.Legend1.Layers(i).Visible = True
                    Else : Contrôle.Legend1.Layers(i).Visible = False
                    End If
                    afficherformchoix()

                Else : 'restaurer l'état Visible = True des couches affichées avant

                    ' This inner loop only turns interpolated layers on and hides nothing. It runs
                    ' again on every outer pass that reaches this branch, so effacerform is also
                    ' called once per non-image layer.
                    For i2 = 0 To Contrôle.Legend1.Layers.Count - 1
                        Dim j2 = Principal.AxMap1.LayerHandle(i2)
                        shpview = Principal.AxMap1.GetObject(j2)

                        Dim cheminpreview3 = PathPROJET + "\Données interpolées"

                        If InStr(shpview.Filename, cheminpreview3) Then
                            Contrôle.Legend1.Layers(i2).Visible = True
                        End If

                    Next

                    effacerform()
                End If
            End If

            If Interfacex = 2 Then

                If (selnom = "Images_EM" Or selnom = "Images_MS") And selshapefile.NumSelected > 0 Then


                    Dim cheminpreview2 = PathPROJET + "\Données interpolées"
                    Dim cheminpreview4 = PathPROJET + "\Interpolated data"
                    ' Or combines the three integer positions bitwise, so the result is nonzero
                    ' when any search matches; for example, 0 Or 12 Or 0 = 12, which converts to
                    ' True.
                    If (InStr(shpview.Filename, cheminpreview2) Or InStr(shpview.Filename, cheminpreview4) Or InStr(shpview.Filename, "_LIA")) Then
                        Contrôle.Legend1.Layers(i).Visible = True
                    Else : Contrôle.Legend1.Layers(i).Visible = False
                    End If

                    afficherformchoix()

                Else : 'restaurer l'état Visible = True des couches affichées avant

                    ' LN chooses which folder name is restored: "FR" restores the French name and
                    ' any other value the English one, while the selected branch above accepts
                    ' both names.
                    If LN = "FR" Then
                        For i3 = 0 To Contrôle.Legend1.Layers.Count - 1
                            Dim j3 = Principal.AxMap1.LayerHandle(i3)
                            shpview = Principal.AxMap1.GetObject(j3)

                            Dim cheminpreview3 = PathPROJET + "\Données interpolées"

                            If InStr(shpview.Filename, cheminpreview3) Then
                                Contrôle.Legend1.Layers(i3).Visible = True
                            End If
                        Next
                    Else
                        For i3 = 0 To Contrôle.Legend1.Layers.Count - 1
                            Dim j3 = Principal.AxMap1.LayerHandle(i3)
                            shpview = Principal.AxMap1.GetObject(j3)

                            Dim cheminpreview3 = PathPROJET + "\Interpolated data"

                            If InStr(shpview.Filename, cheminpreview3) Then
                                Contrôle.Legend1.Layers(i3).Visible = True
                            End If
                        Next
                    End If

                    effacerform()
                End If

            End If


        Next
    End Sub

End Module
