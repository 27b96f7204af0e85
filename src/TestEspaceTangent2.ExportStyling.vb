' Exports the illustration shapefile, restyles it each time the map extent changes, and opens the
' title-entry form for a hard copy. The styling handler reads form-level settings (fcolor,
' fcolorbis, ffill, fcont, fepaiss, fimage, fpsize) and writes them into shapillust2's default
' drawing options according to its geometry type, then redraws AxMap2. Two click handlers run the
' same logic: both set HCappel to 3 and prefill Saisie_du_titre.TextBox1 with an image code or the
' coordinates projX1a/projY1a before showing that form. Entering the first tab enables
' ToolStripButton1 to 4, and entering the second tab disables them.
Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These four buttons are enabled by TabPage1_Enter and disabled by TabPage2_Enter, so they are
    ''' only usable while the first tab is active.
    ''' </summary>
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton

    Private Sub ExporterLesIllustrationsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterLesIllustrationsToolStripMenuItem.Click

        Dim tsf As New MapWinGIS.Shapefile

        ' A new dialog replaces SaveFileDialog1 on each export, so its filter and title are set
        ' fresh every time.
        SaveFileDialog1 = New SaveFileDialog()

        ' An LN of "FR" selects the French filter and title; any other value gives the English
        ' text.
        If LN = "FR" Then
            SaveFileDialog1.Filter = "Fichiers Shapefile(*.shp)|*.shp"
            SaveFileDialog1.Title = "Exporter les illustrations"
        Else
            SaveFileDialog1.Filter = "Shapefiles(*.shp)|*.shp"
            SaveFileDialog1.Title = "Export backgrounds"
        End If

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' The chosen path is stored in the form-level sFileName, which is used for the
            ' deletions and the save below.
            sFileName = SaveFileDialog1.FileName

            ' Existing files are removed before saving, so companion files left over from an
            ' earlier shapefile with the same base name do not remain beside the new one.
            If System.IO.File.Exists(SaveFileDialog1.FileName) Then

                Try
                    Dim BB As String
                    ' The base name is found by dropping the last four characters, which assumes a
                    ' ".shp" extension; for example, "routes.shp" (10 characters) gives Left(...,
                    ' 6) = "routes", and then "routes.dbf", "routes.shx" and "routes.prj".
                    BB = Strings.Left(sFileName, Len(sFileName) - 4)
                    Dim BBC, BB1, BB2, BB3 As String
                    BBC = BB & ".shp"

                    BB1 = BB & ".dbf"

                    BB2 = BB & ".shx"

                    BB3 = BB & ".prj"
                    ' The .shp itself is deleted without a further check because its existence was
                    ' tested above; the companion files are deleted only when present.
                    My.Computer.FileSystem.DeleteFile(sFileName)

                    If System.IO.File.Exists(BB1) Then
                        My.Computer.FileSystem.DeleteFile(BB1)
                    End If

                    If System.IO.File.Exists(BB2) Then
                        My.Computer.FileSystem.DeleteFile(BB2)
                    End If

                    If System.IO.File.Exists(BB3) Then
                        My.Computer.FileSystem.DeleteFile(BB3)
                    End If

                Catch ex As Exception
                    ' If any deletion fails, the full exception text is shown and the handler
                    ' returns, so SaveAs is not reached.
                    MsgBox(ex.ToString)
                    Return
                End Try

            End If

            ' This line is reached both when the target did not exist and after a successful
            ' cleanup.
            shapillust2.SaveAs(sFileName)

        End If

    End Sub

    Private Sub TestEspaceTangent2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub AxMap2_Enter(sender As Object, e As EventArgs) Handles AxMap2.Enter

    End Sub

    ''' <summary>
    ''' Runs on every pan or zoom, reapplying the current form-level style settings, so a change to
    ''' those fields shows at the next extent change.
    ''' </summary>
    Private Sub AxMap2_ExtentsChanged(sender As Object, e As EventArgs) Handles AxMap2.ExtentsChanged

        ' In MapWinGIS, shapefile type 5 is polygon: the fill takes fcolor and ffill, and the
        ' outline takes fcolorbis, fcont and fepaiss.
        If shapillust2.ShapefileType = 5 Then '  stylisation du symbole en fonction de la demande
            shapillust2.DefaultDrawingOptions.FillColor = fcolor


            If ffill = True Then
                shapillust2.DefaultDrawingOptions.FillVisible = True
            Else
                shapillust2.DefaultDrawingOptions.FillVisible = False
            End If

            shapillust2.DefaultDrawingOptions.LineColor = fcolorbis
            If fcont = True Then
                shapillust2.DefaultDrawingOptions.LineVisible = True
            Else
                shapillust2.DefaultDrawingOptions.LineVisible = False
            End If

            shapillust2.DefaultDrawingOptions.LineWidth = fepaiss

            ' fimage values 0 to 4 map to a dash style (for example, 2 gives dash-dot-dot); any
            ' other value leaves the previous LineStipple in place.
            If fimage = 0 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsSolid
            End If
            If fimage = 1 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDot
            End If
            If fimage = 2 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot
            End If
            If fimage = 3 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDot
            End If
            If fimage = 4 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDash
            End If


        End If

        ' Type 3 is polyline, so only outline settings apply and no fill is touched.
        If shapillust2.ShapefileType = 3 Then
            shapillust2.DefaultDrawingOptions.LineColor = fcolorbis
            fcont = 1
            If fcont = True Then
                shapillust2.DefaultDrawingOptions.LineVisible = True
            Else
                shapillust2.DefaultDrawingOptions.LineVisible = False
            End If

            shapillust2.DefaultDrawingOptions.LineWidth = fepaiss

            If fimage = 0 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsSolid
            End If
            If fimage = 1 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDot
            End If
            If fimage = 2 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot
            End If
            If fimage = 3 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDashDot
            End If
            If fimage = 4 Then
                shapillust2.DefaultDrawingOptions.LineStipple = MapWinGIS.tkDashStyle.dsDash
            End If


        End If

        ' Type 1 is point: fill and line colors, outline visibility, outline width and PointSize
        ' (from fpsize) are set, and fimage selects the symbol.
        If shapillust2.ShapefileType = 1 Then '  stylisation du symbole en fonction de la demande

            shapillust2.DefaultDrawingOptions.FillColor = fcolor
            shapillust2.DefaultDrawingOptions.LineColor = fcolorbis


            If fcont = True Then
                shapillust2.DefaultDrawingOptions.LineVisible = True
            Else
                shapillust2.DefaultDrawingOptions.LineVisible = False
            End If

            shapillust2.DefaultDrawingOptions.LineWidth = fepaiss

            shapillust2.DefaultDrawingOptions.PointSize = fpsize

            ' fimage 0 to 9 pick distinct symbols, while 10 to 13 reuse cross, X-cross and
            ' asterisk with a different PointSidesRatio; for example, 7 and 10 are both crosses,
            ' with ratios 0.5 and 0.1 giving wider and narrower arms.
            If fimage = 0 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsSquare
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 1 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsCircle
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 2 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsDiamond
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 3 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsTriangleUp
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 4 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsTriangleDown
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 5 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsTriangleLeft
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 6 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsTriangleRight
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
            End If
            If fimage = 7 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsCross
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
                ' PointSidesRatio is set only for the cross, X-cross and asterisk cases, so other
                ' symbols keep the last ratio set; switching from 10 to 9 leaves the star at 0.1.
                shapillust2.DefaultDrawingOptions.PointSidesRatio = 0.5F
            End If
            If fimage = 8 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsXCross
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
                shapillust2.DefaultDrawingOptions.PointSidesRatio = 0.5F
            End If

            If fimage = 9 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsStar
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)

            End If

            If fimage = 10 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsCross
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
                shapillust2.DefaultDrawingOptions.PointSidesRatio = 0.1F

            End If
            If fimage = 11 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsXCross
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
                shapillust2.DefaultDrawingOptions.PointSidesRatio = 0.1F
            End If
            If fimage = 12 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsAsterisk
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
                shapillust2.DefaultDrawingOptions.PointSidesRatio = 0.5F
            End If
            If fimage = 13 Then
                Dim cl As MapWinGIS.tkDefaultPointSymbol
                cl = MapWinGIS.tkDefaultPointSymbol.dpsAsterisk
                shapillust2.DefaultDrawingOptions.SetDefaultPointSymbol(cl)
                shapillust2.DefaultDrawingOptions.PointSidesRatio = 0.1F
            End If


        End If

        ' This styles the separate shapillust layer, not shapillust2, and runs whatever
        ' shapillust2's type is.
        shapillust.DefaultDrawingOptions.LineTransparency = 200
        shapillust.DefaultDrawingOptions.LineWidth = 2

        ' Refresh redraws the map with the new drawing options, and Update processes the pending
        ' paint at once.
        AxMap2.Refresh()
        AxMap2.Update()

    End Sub

    ''' <summary>
    ''' Shares its logic with ExporterUneHardCopyToolStripMenuItem_Click, so a change to one must be
    ''' repeated in the other.
    ''' </summary>
    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click

        If TabControl1.SelectedIndex = 0 Then

            If LN = "FR" Then

                ' And binds tighter than Or, so this reads (name ends in "Images_EM.shp" And
                ' selection > 0 And Interfacex = 2) Or selshapefile3 has a selection Or
                ' selshapefile2 has a selection; one selected shape in selshapefile3 alone leads
                ' to the image-code branch.
                If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then

                    ' HCappel is set to 3 in every branch before Saisie_du_titre is shown.
                    HCappel = 3

                    ' CellValue takes the field index first and then the shape index, so this
                    ' reads field 1 of shape idcible in sfACP_P.
                    Saisie_du_titre.TextBox1.Text = "Code image :" & sfACP_P.CellValue(1, idcible).ToString

                    Saisie_du_titre.Show()

                Else

                    HCappel = 3

                    Saisie_du_titre.TextBox1.Text = "x : " & projX1a & " / y : " & projY1a
                    Saisie_du_titre.Show()

                End If

            Else
                ' The English path tests for "Images_MS.shp" rather than "Images_EM.shp"; both are
                ' 13 characters long, matching the Right(..., 13) test.
                If Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then

                    HCappel = 3


                    Saisie_du_titre.TextBox1.Text = "Image code:" & sfACP_P.CellValue(1, idcible).ToString
                    Saisie_du_titre.Show()

                Else

                    HCappel = 3

                    Saisie_du_titre.TextBox1.Text = "x : " & projX1a & " / y : " & projY1a
                    Saisie_du_titre.Show()

                End If

            End If
        Else

            ' For any tab other than the first, the title box starts with a single space instead
            ' of a code or coordinates.
            HCappel = 3

            Saisie_du_titre.TextBox1.Text = " "
            Saisie_du_titre.Show()

        End If

    End Sub

    Private Sub TabPage1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Enter

        ToolStripButton1.Enabled = True
        ToolStripButton2.Enabled = True

        ToolStripButton3.Enabled = True
        ToolStripButton4.Enabled = True


    End Sub

    ''' <summary>
    ''' Both cursors are reset to the default, on this form and on Principal, when the second tab is
    ''' entered.
    ''' </summary>
    Private Sub TabPage2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage2.Enter

        Me.Cursor = Cursors.Default
        Principal.Cursor = Cursors.Default
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False

        ToolStripButton3.Enabled = False
        ToolStripButton4.Enabled = False

    End Sub

    ''' <summary>
    ''' Uses the same conditions and prefill text as ToolStripButton7_Click, so menu and toolbar
    ''' give the same result.
    ''' </summary>
    Private Sub ExporterUneHardCopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExporterUneHardCopyToolStripMenuItem.Click


        If TabControl1.SelectedIndex = 0 Then

            If LN = "FR" Then

                ' Same operator precedence as the toolbar handler: selections in selshapefile3 or
                ' selshapefile2 are enough on their own, without the filename and Interfacex
                ' tests.
                If Strings.Right(selshapefile.Filename, 13) = "Images_EM.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then

                    HCappel = 3

                    Saisie_du_titre.TextBox1.Text = "Code image :" & sfACP_P.CellValue(1, idcible).ToString

                    Saisie_du_titre.Show()

                Else

                    HCappel = 3

                    Saisie_du_titre.TextBox1.Text = "x : " & projX1a & " / y : " & projY1a
                    Saisie_du_titre.Show()

                End If

            Else
                If Strings.Right(selshapefile.Filename, 13) = "Images_MS.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then

                    HCappel = 3


                    Saisie_du_titre.TextBox1.Text = "Image code:" & sfACP_P.CellValue(1, idcible).ToString
                    Saisie_du_titre.Show()

                Else

                    HCappel = 3

                    Saisie_du_titre.TextBox1.Text = "x : " & projX1a & " / y : " & projY1a
                    Saisie_du_titre.Show()

                End If

            End If
        Else

            HCappel = 3

            Saisie_du_titre.TextBox1.Text = " "
            Saisie_du_titre.Show()

        End If


    End Sub

End Class
