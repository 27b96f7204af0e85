' Shows a dialog for editing the point symbol of one category of the active shapefile, the one at
' index rowindex. On load it fills the size, width, colour and visibility controls from that
' category's drawing options and preselects the list item whose preset matches the current point
' shape. Picking a list item, or pressing either colour button, writes to the category at once.
' Button1 writes the size, width and visibility, redraws the map and legend chosen by tabselect
' and Interfacex, then closes the form. The colour picker is the dialog owned by Principal and is
' shared by both colour buttons.
Imports MapWinGIS

Public Class Symboles
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' The size goes to the selected category, but the point type is set on the shapefile's
        ' default options, so it reaches every shape that uses the defaults, not just this
        ' category.
        taillecat = NumericUpDown1.Value
        activshapefile.Categories.Item(rowindex).DrawingOptions.PointSize = taillecat
        activshapefile.DefaultDrawingOptions.PointType = tkPointSymbolType.ptSymbolStandard
        ' LineWidth takes a Single, while NumericUpDown gives a Decimal, so the value is converted
        ' first.
        Dim epcontours As Single = Convert.ToSingle(NumericUpDown2.Value)
        activshapefile.Categories.Item(rowindex).DrawingOptions.LineWidth = epcontours

        If CheckBox1.Checked = True Then
            activshapefile.Categories.Item(rowindex).DrawingOptions.FillVisible = True
        Else : activshapefile.Categories.Item(rowindex).DrawingOptions.FillVisible = False
        End If

        If CheckBox2.Checked = True Then
            activshapefile.Categories.Item(rowindex).DrawingOptions.LineVisible = True
        Else : activshapefile.Categories.Item(rowindex).DrawingOptions.LineVisible = False
        End If


        ' Only the map and legend matching the active tab are redrawn. For tab 1, Interfacex
        ' values 0 to 3 pick AxMap2 and value 4 picks AxMap3. Any other tab or Interfacex value
        ' updates the category but redraws nothing.
        Select Case tabselect
            Case 0
                Principal.AxMap1.Redraw()
                Contrôle.Legend1.Refresh()

            Case 1
                If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Or Interfacex = 2 Then
                    Principal.AxMap2.Redraw()
                    Contrôle.Legend2.Refresh()
                End If
                If Interfacex = 4 Then
                    Principal.AxMap3.Redraw()
                    Contrôle.Legend3.Refresh()
                End If
            Case 2
                Principal.AxMap3.Redraw()
                Contrôle.Legend3.Refresh()

        End Select

        Me.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' Any failing statement, such as a bad rowindex or a missing image, is skipped and the
        ' next one runs. A failure therefore leaves the category or the grid partly updated
        ' instead of raising an error.
        On Error Resume Next
        If ListView1.FocusedItem Is Nothing Then Exit Sub
        Dim symbole As tkDefaultPointSymbol
        ' The list position alone picks the preset, so the order of items in ListView1 and
        ' ImageList1 must match the branches below.
        Dim indice As Integer = ListView1.FocusedItem.Index
        If indice = 0 Then
            symbole = tkDefaultPointSymbol.dpsSquare
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If

        If indice = 1 Then
            symbole = tkDefaultPointSymbol.dpsCircle
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If

        If indice = 2 Then
            symbole = tkDefaultPointSymbol.dpsDiamond
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If
        If indice = 3 Then
            symbole = tkDefaultPointSymbol.dpsTriangleUp
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If
        If indice = 4 Then
            symbole = tkDefaultPointSymbol.dpsTriangleDown
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If

        If indice = 5 Then
            symbole = tkDefaultPointSymbol.dpsTriangleLeft
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If

        If indice = 6 Then
            symbole = tkDefaultPointSymbol.dpsTriangleRight
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If

        ' Items 7 and 10 both use dpsCross and differ only in PointSidesRatio, 0.5 against 0.1.
        ' Items 8 and 11 (dpsXCross) and items 12 and 13 (dpsAsterisk) pair up the same way. The
        ' ratio is written after SetDefaultPointSymbol so that the preset call does not overwrite
        ' it.
        If indice = 7 Then
            symbole = tkDefaultPointSymbol.dpsCross
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
            activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5
        End If

        If indice = 8 Then
            'Grosse croix 2
            symbole = tkDefaultPointSymbol.dpsXCross
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
            activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5
        End If

        If indice = 9 Then
            symbole = tkDefaultPointSymbol.dpsStar
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
        End If


        If indice = 10 Then
            'Croix1
            symbole = tkDefaultPointSymbol.dpsCross
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
            activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.1
        End If

        If indice = 11 Then
            ' Croix2
            symbole = tkDefaultPointSymbol.dpsXCross
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
            activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.1
        End If

        If indice = 12 Then
            ' étoile 2
            symbole = tkDefaultPointSymbol.dpsAsterisk
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
            activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5
        End If

        If indice = 13 Then
            ' étoile 3
            symbole = tkDefaultPointSymbol.dpsAsterisk
            activshapefile.Categories.Item(rowindex).DrawingOptions.SetDefaultPointSymbol(symbole)
            activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.1
        End If

        On Error Resume Next
        ' The icon at the same index as the chosen item is copied into column 1 of the category's
        ' row in SymbologiePOINT, so that grid shows the new symbol.
        Dim image As System.Drawing.Image = ImageList1.Images(ListView1.FocusedItem.Index)

        SymbologiePOINT.DataGridView1.Rows(rowindex).Cells(1).Value = image

    End Sub

    Private Sub Symboles_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Making Principal the owner keeps this dialog above the main window.
        Me.Owner = Principal

        If LN = "FR" Then
            Me.Text = "Symboles"
            CheckBox1.Text = "Remplissage"
            Label1.Text = "Taille"
            CheckBox2.Text = "Contours"
            Label3.Text = "Epaisseur"
        Else
            Me.Text = "Symbols"
            CheckBox1.Text = "Fill"
            Label1.Text = "Size"
            CheckBox2.Text = "Stroke"
            Label3.Text = "Width"
        End If

        ' Both calls run before any read of activshapefile and rowindex below, so whatever they
        ' set up is already in place for those reads.
        layactif()

        tab()

        ' NumericUpDown rejects values outside its Minimum and Maximum with an exception. A stored
        ' size or width outside those bounds stops the load at this point.
        NumericUpDown1.Value = activshapefile.Categories.Item(rowindex).DrawingOptions.PointSize()
        NumericUpDown2.Value = activshapefile.Categories.Item(rowindex).DrawingOptions.LineWidth()


        ' MapWinGIS colours are stored as UInt32 in Win32 COLORREF order. Converting to Integer
        ' and then through FromWin32 turns them back into a Color for the button face.
        Button2.BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(activshapefile.Categories.Item(rowindex).DrawingOptions.FillColor))
        Button3.BackColor = System.Drawing.ColorTranslator.FromWin32(CInt(activshapefile.Categories.Item(rowindex).DrawingOptions.LineColor))

        If activshapefile.Categories.Item(rowindex).DrawingOptions.FillVisible = True Then
            CheckBox1.Checked = True
        Else : CheckBox1.Checked = False
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.LineVisible = True Then
            CheckBox2.Checked = True
        Else : CheckBox2.Checked = False
        End If

        ' Item 0 is selected first as a default, so something stays selected when no preset test
        ' below matches.
        ListView1.Items(0).Selected = True

        ' Setting Selected raises SelectedIndexChanged, which writes nothing while no item has
        ' focus, as while the form is still loading.
        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 4 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 45 Then
            ListView1.Items(0).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeCircle Then
            ListView1.Items(1).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 4 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 0 Then
            ListView1.Items(2).Selected = True
        End If
        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 3 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 90 Then
            ListView1.Items(3).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 3 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 30 Then
            ListView1.Items(4).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 3 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 60 Then
            ListView1.Items(5).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 3 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 0 Then
            ListView1.Items(6).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 4 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 0 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5 Then
            ListView1.Items(7).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 4 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 45 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5 Then
            ListView1.Items(8).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 5 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 18 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5 Then
            ListView1.Items(9).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio < 0.2 Then
            ListView1.Items(10).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 4 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 45 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio < 0.2 Then
            ListView1.Items(11).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 6 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 0 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio = 0.5 Then
            ListView1.Items(12).Selected = True
        End If

        If activshapefile.Categories.Item(rowindex).DrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesCount = 6 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointRotation = 0 And activshapefile.Categories.Item(rowindex).DrawingOptions.PointSidesRatio < 0.2 Then
            ListView1.Items(13).Selected = True
        End If

        ' When a preset matched besides the item 0 default, the default is dropped. For a circle,
        ' items 0 and 1 are selected at this point and only 1 remains. If the match was item 0
        ' itself, the count is 1 and it stays.
        If ListView1.SelectedItems.Count > 1 Then
            ListView1.Items(0).Selected = False
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim colchoisie As System.Drawing.Color
        colchoisie = New Color()
        Dim qgreen As Integer
        Dim qblue As Integer
        Dim qbackcolor As Color = New Color()
        ' The dialog is not preloaded here, unlike Button3, so it opens on whatever colour was
        ' picked last.
        If Principal.ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            colchoisie = Principal.ColorDialog1.Color
            Dim rouge As Byte = colchoisie.R
            qgreen = colchoisie.G
            qblue = colchoisie.B

            ' VB's RGB packs the colour as red + green×256 + blue×65536, which is the COLORREF
            ' layout MapWinGIS expects. Pure red (255,0,0) gives 255, and pure blue gives
            ' 16711680.
            colP = Convert.ToUInt32(RGB(rouge, qgreen, qblue))

            activshapefile.Categories.Item(rowindex).DrawingOptions.FillColor = colP

            qbackcolor = System.Drawing.ColorTranslator.FromWin32(CInt(colP))
            ' Column 2 of the category's row in SymbologiePOINT mirrors the fill colour through
            ' its background.
            SymbologiePOINT.DataGridView1.Rows(rowindex).Cells(2).Style.BackColor = qbackcolor

            ' A selected cell is drawn with its selection colour, so the cell is deselected to let
            ' the new background show.
            SymbologiePOINT.DataGridView1.Rows(rowindex).Cells(2).Selected = False
            SymbologiePOINT.DataGridView1.Rows(rowindex).Cells(2).ToString()

            Dim couleur As Color
            couleur = System.Drawing.ColorTranslator.FromWin32(CInt(colP))
            Me.Button2.BackColor = couleur
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim colcontour As UInt32
        Dim colpselect As System.Drawing.Color
        colpselect = New Color()

        ' Preloading the dialog with the current stroke colour lets Cancel, or OK without a
        ' change, keep it unchanged.
        Principal.ColorDialog1.Color = System.Drawing.ColorTranslator.FromWin32(CInt(activshapefile.Categories.Item(rowindex).DrawingOptions.LineColor))

        If Principal.ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            colpselect = Principal.ColorDialog1.Color
            Dim red As Byte = colpselect.R
            Dim green As Integer = colpselect.G
            Dim blue As Integer = colpselect.B

            ' The same COLORREF packing as the fill colour. Unlike the fill, the stroke colour is
            ' not mirrored in the SymbologiePOINT grid, only on Button3.
            colcontour = Convert.ToUInt32(RGB(red, green, blue))
            activshapefile.Categories.Item(rowindex).DrawingOptions.LineColor = colcontour
            Dim couleur As Color
            couleur = System.Drawing.ColorTranslator.FromWin32(CInt(colcontour))
            Me.Button3.BackColor = couleur
        End If

    End Sub
End Class
