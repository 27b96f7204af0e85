' Exports unadjusted source image points to a new point shapefile named by the user, either for
' the shapes selected in the active layer or for all of its shapes. The export button calls
' layactif, then matches each row's image code against the third column of the project's
' original-images shapefile. It copies every matching point with all its attributes except ID. The
' load handler sets the captions from LN and presets the export option. Every export path that
' reaches the end closes the form, except an empty selection, which shows a message and leaves the
' form open.
Imports MapWinGIS
Imports System.IO

Public Class Exporter_les_entités_sources

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The checks below read nom and activshapefile right after layactif is called.
        If RadioButton1.Checked = True Then 'Export selection
            layactif()
            ' Only layers whose name contains Images_EM or Images_MS are exported; any other layer
            ' falls through with no file written, and the form then closes at the end of the
            ' method.
            If nom.IndexOf("Images_EM") >= 0 Or nom.IndexOf("Images_MS") >= 0 Then
                If activshapefile.NumSelected > 0 Then
                    If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                        ' Each companion file name is built by appending an extension to the
                        ' returned name, so a name of pts gives pts.shp, pts.dbf, pts.shx and so
                        ' on.
                        outputpath = SaveFileDialog1.FileName

                        Dim A As String = outputpath & ".shp" 'N'OUBLIE JAMAIS L'EXTENSION SINON LE SHAPEFILE N'EST PAS CRÉÉ!!!!
                        Dim B As String = outputpath & ".dbf"
                        Dim C As String = outputpath & ".shx"
                        Dim D As String = outputpath & ".mwd" 'enlever au besoin
                        Dim E1 As String = outputpath & ".mwx" 'enlever au besoin
                        Dim F As String = outputpath & ".prj" 'enlever au besoin
                        ' Any existing file with one of these six names is removed first, so no
                        ' file left by an earlier export with the same name remains beside the new
                        ' one.
                        If IO.File.Exists(A) Then
                            IO.File.Delete(A)
                        End If
                        If IO.File.Exists(B) Then
                            IO.File.Delete(B)
                        End If
                        If IO.File.Exists(C) Then
                            IO.File.Delete(C)
                        End If
                        If IO.File.Exists(D) Then
                            IO.File.Delete(D)
                        End If
                        If IO.File.Exists(E1) Then
                            IO.File.Delete(E1)
                        End If
                        If IO.File.Exists(F) Then
                            IO.File.Delete(F)
                        End If

                        Dim OriImagesSHP As Shapefile
                        OriImagesSHP = New Shapefile
                        ' The source file is opened under a French or English name according to
                        ' LN; it supplies the geometry and attribute values that are copied.
                        If LN = "FR" Then
                            OriImagesSHP.Open(PathPROJET & "\Images\Images_originales.shp")
                        Else
                            OriImagesSHP.Open(PathPROJET & "\Images\Original_images.shp")
                        End If
                        Dim OutputThing As Shapefile
                        OutputThing = New Shapefile
                        'on copie la forme
                        OutputThing.CreateNew(A, ShpfileType.SHP_POINT)
                        ' Both shape and table editing are opened before fields and shapes are
                        ' added, and both are closed with saving after the copy loop.
                        OutputThing.StartEditingShapes()
                        OutputThing.StartEditingTable()
                        ' Every source field except one named ID is recreated with the same type,
                        ' precision and width, so the output has one column fewer than the source
                        ' when ID exists.
                        For z As Integer = 0 To OriImagesSHP.NumFields - 1 Step 1
                            Dim nouvch As New Field
                            nouvch.Name = OriImagesSHP.Field(z).Name
                            Select Case nouvch.Name
                                Case "ID"

                                Case Else
                                    OutputThing.EditAddField(nouvch.Name, OriImagesSHP.Field(z).Type, OriImagesSHP.Field(z).Precision, OriImagesSHP.Field(z).Width)
                            End Select
                        Next
                        'On retrouve la colonne :
                        Dim FieldIndex As Integer
                        ' Finds the image code column of the active layer under its French or
                        ' English name; if both names occur the later index wins, and if neither
                        ' occurs FieldIndex keeps its default of 0.
                        For z As Integer = 0 To activshapefile.NumFields - 1
                            Select Case activshapefile.Field(z).Name = "Code image" Or activshapefile.Field(z).Name = "Image code"
                                Case True
                                    FieldIndex = z
                            End Select
                        Next

                        ' count is the output row index for the next copied point, advanced once
                        ' per shape written.
                        Dim count As Long
                        count = 0
                        For i As Integer = 0 To activshapefile.NumShapes - 1 Step 1
                            ' Only selected rows are looked up, and each one scans every original
                            ' shape, so the work grows with selected rows times original shapes.
                            If activshapefile.ShapeSelected(i) = True Then 'Algo ajusté par rapport à la sélection
                                For z As Integer = 0 To OriImagesSHP.NumShapes - 1 Step 1
                                    ' A match compares the active row's image code with the
                                    ' source's column at index 2; each matching source shape is
                                    ' appended, so a code found in two source rows yields two
                                    ' output points and a code with no match yields none.
                                    If activshapefile.CellValue(FieldIndex, i) = OriImagesSHP.CellValue(2, z) Then
                                        Dim shp As New Shape
                                        shp = OriImagesSHP.Shape(z)
                                        OutputThing.EditAddShape(shp)
                                        ' Output field ii is filled from source field ii + 1, an
                                        ' offset that lines up with the dropped ID field only when
                                        ' ID is the source's first column; for example, with
                                        ' source fields ID, A, B the output fields A and B read
                                        ' source columns 1 and 2.
                                        Dim colindex As Integer = 1
                                        For ii As Integer = 0 To OutputThing.NumFields - 1 Step 1
                                            OutputThing.EditCellValue(ii, count, OriImagesSHP.CellValue(colindex, z))
                                            colindex = colindex + 1
                                        Next
                                        count = count + 1
                                    End If
                                Next
                            End If
                        Next
                        ' Stopping both edits with True saves the new rows before Close; the
                        ' source shapefile is only read here.
                        OutputThing.StopEditingTable(True)
                        OutputThing.StopEditingShapes(True)
                        OutputThing.Close()
                        OriImagesSHP.Close()
                    End If
                Else
                    ' With nothing selected the method exits here, so it skips Me.Close and the
                    ' form stays open for another choice.
                    If LN = "FR" Then
                        MsgBox("La sélection est vide")
                    Else
                        MsgBox("The selection is empty")
                    End If
                    Exit Sub
                End If
            End If

        End If

        ' The all-points branch repeats the selection export step by step but without the
        ' ShapeSelected test or an empty check, so a layer with no shapes still gives an output
        ' file with fields and no points.
        If RadioButton2.Checked = True Then 'Export All
            layactif()
            If nom.IndexOf("Images_EM") >= 0 Or nom.IndexOf("Images_MS") >= 0 Then
                If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                    outputpath = SaveFileDialog1.FileName

                    Dim A As String = outputpath & ".shp" 'N'OUBLIE JAMAIS L'EXTENSION SINON LE SHAPEFILE N'EST PAS CRÉÉ!!!!
                    Dim B As String = outputpath & ".dbf"
                    Dim C As String = outputpath & ".shx"
                    Dim D As String = outputpath & ".mwd" 'enlever au besoin
                    Dim E1 As String = outputpath & ".mwx" 'enlever au besoin
                    Dim F As String = outputpath & ".prj"
                    If IO.File.Exists(A) Then
                        IO.File.Delete(A)
                    End If
                    If IO.File.Exists(B) Then
                        IO.File.Delete(B)
                    End If
                    If IO.File.Exists(C) Then
                        IO.File.Delete(C)
                    End If
                    If IO.File.Exists(D) Then
                        IO.File.Delete(D)
                    End If
                    If IO.File.Exists(E1) Then
                        IO.File.Delete(E1)
                    End If
                    If IO.File.Exists(F) Then
                        IO.File.Delete(F)
                    End If

                    Dim OriImagesSHP As Shapefile
                    OriImagesSHP = New Shapefile
                    If LN = "FR" Then
                        OriImagesSHP.Open(PathPROJET & "\Images\Images_originales.shp")
                    Else
                        OriImagesSHP.Open(PathPROJET & "\Images\Original_images.shp")
                    End If

                    Dim OutputThing As Shapefile
                    OutputThing = New Shapefile
                    'on copie la forme
                    OutputThing.CreateNew(A, ShpfileType.SHP_POINT)
                    OutputThing.StartEditingShapes()
                    OutputThing.StartEditingTable()
                    For z As Integer = 0 To OriImagesSHP.NumFields - 1 Step 1
                        Dim nouvch As New Field
                        nouvch.Name = OriImagesSHP.Field(z).Name
                        Select Case nouvch.Name
                            Case "ID"

                            Case Else
                                OutputThing.EditAddField(nouvch.Name, OriImagesSHP.Field(z).Type, OriImagesSHP.Field(z).Precision, OriImagesSHP.Field(z).Width)
                        End Select
                    Next
                    'On retrouve la colonne :
                    Dim FieldIndex As Integer
                    For z As Integer = 0 To activshapefile.NumFields - 1
                        Select Case activshapefile.Field(z).Name = "Code image" Or activshapefile.Field(z).Name = "Image code"
                            Case True
                                FieldIndex = z
                        End Select
                    Next

                    Dim count As Long
                    count = 0
                    ' Every row of the active layer is matched, with the same duplicate and
                    ' no-match behaviour as the selection branch.
                    For i As Integer = 0 To activshapefile.NumShapes - 1 Step 1
                        For z As Integer = 0 To OriImagesSHP.NumShapes - 1 Step 1
                            If activshapefile.CellValue(FieldIndex, i) = OriImagesSHP.CellValue(2, z) Then
                                Dim shp As New Shape
                                shp = OriImagesSHP.Shape(z)
                                OutputThing.EditAddShape(shp)
                                Dim colindex As Integer = 1
                                For ii As Integer = 0 To OutputThing.NumFields - 1 Step 1
                                    OutputThing.EditCellValue(ii, count, OriImagesSHP.CellValue(colindex, z))
                                    colindex = colindex + 1
                                Next
                                count = count + 1
                            End If
                        Next
                    Next
                    OutputThing.StopEditingTable(True)
                    OutputThing.StopEditingShapes(True)
                    OutputThing.Close()
                    OriImagesSHP.Close()
                End If
            End If
        End If
        ' Reached after either branch, also when the save dialog was cancelled or the layer name
        ' did not match.
        Me.Close()
    End Sub

    Private Sub Exporter_les_entités_sources_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The main form becomes the owner of this dialog.
        Me.Owner = My.Forms.Principal
        ' All captions follow LN, the same setting that picks the source file name at export time.
        If LN = "FR" Then
            Me.Text = "Exporter les points source"
            GroupBox1.Text = "Exporter les points images sources"
            Label1.Text = "(Points images non ajustés)"
            RadioButton2.Text = "Tous les points"
            RadioButton1.Text = "Points sélectionnés"
            Button1.Text = "Annuler"
            Button2.Text = "Exporter"
        Else
            Me.Text = "Export Source Points"
            GroupBox1.Text = "Export Source image points"
            Label1.Text = "(Unadjusted image points)"
            RadioButton2.Text = "All points"
            RadioButton1.Text = "Selected points"
            Button1.Text = "Cancel"
            Button2.Text = "Export"
        End If

        ' An option is preset only for Images_EM layers: selected points when some shapes are
        ' selected, otherwise all points; for an Images_MS layer this code presets neither.
        If nom.IndexOf("Images_EM") >= 0 Then
            If activshapefile.NumSelected > 0 Then
                RadioButton1.Checked = True
            Else
                RadioButton2.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Cancel closes the form without writing any file.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
