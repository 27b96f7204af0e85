' Moves the current target shape, held in idcible, through the ordered list shapes when a toolbar
' button is clicked: to the first or last entry, or one place back or forward. Every handler runs
' its body only when the same selection test passes. It then sets idcible and two flags, calls
' croixpremEMEG, calls selectident when ident is True, and calls selectenregtable, in that order.
' When selshapefile's file name ends in one of three image shapefile names, it also loads the
' target's first two serialized coordinates into projX2 and projY2, calls modeltest, and writes
' field 1 of sfACP_P for the target into TestEspaceTangent2. The code after the index change is
' copied into each handler, so a change there must be repeated in all of them.
Imports MapWinGIS
Imports Accord


Imports System.Drawing.Drawing2D
Imports System.Math
Imports Accord.Statistics.Testing


Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Principal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Jumps straight to the last entry of shapes, the same as ToolStripButton37_Click. shapes must
    ''' hold at least one entry, otherwise the index shapes.Count - 1 is -1.
    ''' </summary>
    Private Sub ToolStripButton29_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton29.Click

        ' And binds tighter than Or, and neither short-circuits, so this reads as (selshapefile
        ' has a selection and Interfacex = 2) or selshapefile2 has one or selshapefile3 has one.
        ' Every operand is evaluated each time. For example, with Interfacex = 1 and a selection
        ' only in selshapefile, the test fails and the click does nothing.
        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then
            ' idcible is assigned before anything else because the coordinate read further down
            ' indexes the shapefile with it, and sfACP_P is read at the same index.
            idcible = shapes(shapes.Count - 1)
            ' Both flags are set before croixpremEMEG runs. The jump handlers always set them,
            ' while the step handlers set them only when idcible actually moves.
            tableouverte = True
            nouvellesel = False
            croixpremEMEG()
            ' selectident is optional and depends only on ident, but selectenregtable always runs
            ' after it, whichever button was pressed.
            If ident = True Then
                selectident()
            End If
            selectenregtable()
            ' Only the last 13 characters of the file name are compared, which is exactly the
            ' length of each of the three names. The test always uses selshapefile's name, even
            ' when the coordinates are later read from selshapefile3.
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                ' When nom is "images_EG", the target shape comes from selshapefile3; otherwise it
                ' comes from selshapefile. Both use index idcible.
                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    ' The first two characters of the serialized shape are dropped and the rest is
                    ' split on "|". The first two fields become projX2 and projY2. For instance,
                    ' if what remains is "12.5|40.0|...", then projX2 = 12.5 and projY2 = 40.0.
                    ' Double.Parse reads these fields with the current culture's number format.
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else
                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If

                ' modeltest is called only after projX2 and projY2 hold the coordinates of the new
                ' target.
                modeltest()

                ' LN = "FR" selects the French label, and any other value shows the English one.
                ' The label is written only when selshapefile3 or selshapefile has a selection, so
                ' a selection held only in selshapefile2 leaves the previous text on screen.
                If LN = "FR" Then
                If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                    ' Shows the value in field 1 of the sfACP_P row at index idcible, so sfACP_P
                    ' needs a row at every index that shapes can hold.
                    TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
            sfACP_P.CellValue(1, idcible).ToString
                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Steps one entry back in shapes. The same logic is repeated in ToolStripButton35_Click and
    ''' ToolStripButton31_Click.
    ''' </summary>
    Private Sub ToolStripButton27_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton27.Click
        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then
            Dim a As Integer
            ' A linear search for idcible's position. Exit For keeps the first match if shapes
            ' holds duplicates. If idcible is not in shapes, a keeps its default of 0.
            For o = 0 To shapes.Count - 1
                If shapes(o) = idcible Then
                    a = o
                    Exit For
                End If
            Next

            ' At the first entry (a = 0), or when idcible was not found, idcible and the flags
            ' stay as they were and croixpremEMEG is skipped. Example: with shapes = {7, 3, 9} and
            ' idcible = 3, a = 1, so idcible becomes 7.
            If a > 0 Then
                idcible = shapes(a - 1)
                tableouverte = True
                nouvellesel = False
                croixpremEMEG()
            End If


            ' These calls run whether or not idcible moved, so at the start of shapes they repeat
            ' the work for the same target.
            If ident = True Then
                selectident()
            End If

            selectenregtable()
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else

                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If
                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' Steps one entry forward in shapes, the same as ToolStripButton36_Click.
    ''' </summary>
    Private Sub ToolStripButton28_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton28.Click

        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then
            Dim a As Integer
            ' The same lookup as the back-step handlers. Because a stays 0 when idcible is absent,
            ' a forward step then lands on shapes(1).
            For o = 0 To shapes.Count - 1
                If shapes(o) = idcible Then
                    a = o
                    Exit For
                End If
            Next

            ' The bound keeps a + 1 a valid index. With shapes = {7, 3, 9}, idcible = 3 gives a =
            ' 1, which is below 2, so idcible becomes 9. idcible = 9 gives a = 2 and stays put,
            ' yet the steps that follow still run.
            If a < shapes.Count - 1 Then

                idcible = shapes(a + 1)
                tableouverte = True
                nouvellesel = False
                ' croixpremEMEG is called here only when a move happened, unlike in the jump
                ' handlers, which always call it.
                croixpremEMEG()
            End If

            If ident = True Then
                selectident()
            End If

            selectenregtable()
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else
                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If

                End If

            End If
        End If

    End Sub
    ''' <summary>
    ''' A back step again, with the same body as ToolStripButton27_Click.
    ''' </summary>
    Private Sub ToolStripButton35_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton35.Click
        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then
            Dim a As Integer
            For o = 0 To shapes.Count - 1
                If shapes(o) = idcible Then
                    a = o
                    Exit For
                End If
            Next

            ' As in the other back steps, only a > 0 moves. A one-entry shapes never changes
            ' idcible.
            If a > 0 Then
                idcible = shapes(a - 1)
                tableouverte = True
                nouvellesel = False
                croixpremEMEG()
            End If


            If ident = True Then
                selectident()
            End If

            selectenregtable()
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else

                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If
                End If

            End If
        End If


    End Sub
    ''' <summary>
    ''' Wired to both ToolStripButton36 and ToolStripButton32, so either button steps forward one
    ''' entry.
    ''' </summary>
    Private Sub ToolStripButton36_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton36.Click, ToolStripButton32.Click

        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then
            Dim a As Integer
            For o = 0 To shapes.Count - 1
                If shapes(o) = idcible Then
                    a = o
                    Exit For
                End If
            Next

            ' For a one-entry list, shapes.Count - 1 is 0 and a is 0, so no move happens.
            If a < shapes.Count - 1 Then

                idcible = shapes(a + 1)
                tableouverte = True
                nouvellesel = False
                croixpremEMEG()
            End If

            If ident = True Then
                selectident()
            End If

            selectenregtable()
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else
                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If

                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles three buttons, all of which jump to the first entry of shapes. No position search is
    ''' needed.
    ''' </summary>
    Private Sub ToolStripButton34_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton34.Click, ToolStripButton26.Click, ToolStripButton30.Click
        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then


            ' shapes(0) requires shapes to hold at least one entry. With shapes = {7, 3, 9},
            ' idcible becomes 7 whatever it was before.
            idcible = shapes(0)
            tableouverte = True
            nouvellesel = False
            croixpremEMEG()

            If ident = True Then
                selectident()
            End If

            selectenregtable()
            ' From here on, the code matches every other handler in this class.
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else
                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If


                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Handles ToolStripButton37 and ToolStripButton33. It jumps to the last entry, the same as
    ''' ToolStripButton29_Click.
    ''' </summary>
    Private Sub ToolStripButton37_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton37.Click, ToolStripButton33.Click

        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then


            ' With shapes = {7, 3, 9}, this sets idcible to 9 regardless of its previous value.
            idcible = shapes(shapes.Count - 1)
            tableouverte = True
            nouvellesel = False
            croixpremEMEG()

            If ident = True Then
                selectident()
            End If

            selectenregtable()
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else
                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If


                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' A third copy of the back step, identical to ToolStripButton27_Click and
    ''' ToolStripButton35_Click.
    ''' </summary>
    Private Sub ToolStripButton31_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton31.Click

        If selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile2.NumSelected > 0 Or selshapefile3.NumSelected > 0 Then
            Dim a As Integer
            For o = 0 To shapes.Count - 1
                If shapes(o) = idcible Then
                    a = o
                    Exit For
                End If
            Next

            ' At the first entry, nothing moves, but the selection calls, the coordinate read and
            ' the label update below still run for the current idcible.
            If a > 0 Then

                idcible = shapes(a - 1)
                tableouverte = True
                nouvellesel = False
                croixpremEMEG()
            End If


            If ident = True Then
                selectident()
            End If

            selectenregtable()
            ' The coordinate read and modeltest below use idcible as left by the step above, which
            ' may be unchanged.
            If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" Or Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" Or Strings.Right(selshapefile.Filename, 13) = "images_EG.shp" Then

                If nom = "images_EG" Then
                    Dim shapestring As String = selshapefile3.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                Else
                    Dim shapestring As String = selshapefile.Shape(idcible).SerializeToString
                    shapestring = Strings.Right(shapestring, Len(shapestring) - 2)
                    Dim xy() As String
                    xy = Split(shapestring, "|")
                    projX2 = Double.Parse(xy(0))
                    projY2 = Double.Parse(xy(1))
                End If
                modeltest()

                If LN = "FR" Then
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation par le modèle ACP / code image : " & _
                sfACP_P.CellValue(1, idcible).ToString

                    End If
                Else
                    If selshapefile3.NumSelected > 0 Or selshapefile.NumSelected > 0 Then
                        TestEspaceTangent2.Text = "Approximation by the PCA model / image code:" & _
                                sfACP_P.CellValue(1, idcible).ToString
                    End If
                End If

            End If
        End If
    End Sub
End Class
