' Drives the proportional-symbol tab of the point symbology form, working on the shared
' activshapefile and its DefaultDrawingOptions. Entering the tab copies the current size, colours,
' shape, line, fill and collision settings into the controls, and recovers the classified field
' from the serialized categories. The slider and Button10 rebuild unique-value categories on a
' numeric field and set each category's point size from the square root of its value over the
' largest absolute cell value. The colour buttons and check boxes write straight to the default
' options. tabactif and Interfacex pick which map gets redrawn, and LN picks the message language.
Imports MapWinGIS

Partial Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox12 As System.Windows.Forms.CheckBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    ''' <summary>
    ''' Line width applied to the default options and to every category when sizes are rebuilt.
    ''' </summary>
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    ''' <summary>
    ''' Multiplier on the line width for categories above the filter threshold when CheckBox13 is
    ''' checked; reset to 1 on each tab entry.
    ''' </summary>
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown

    ''' <summary>
    ''' Syncs the controls to the layer each time the tab is shown, so settings changed elsewhere
    ''' appear here before any slider or button writes them back.
    ''' </summary>
    Private Sub TabPage4_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage4.Enter
        TextBox5.Text = activshapefile.DefaultDrawingOptions.PointSize.ToString
        TrackBar3.Value = Integer.Parse(CStr(activshapefile.DefaultDrawingOptions.PointSize))
        ' The stored colour is a Win32 COLORREF (red in the low byte), which FromWin32 turns back
        ' into a .NET Color for the button face.
        Button12.BackColor = ColorTranslator.FromWin32(CInt(activshapefile.DefaultDrawingOptions.FillColor))
        Button13.BackColor = ColorTranslator.FromWin32(CInt(activshapefile.DefaultDrawingOptions.LineColor))
        '--------------
        If activshapefile.Categories.Count > 0 Then
            ' Recovers the classified field name from the serialized categories. It starts 13
            ' characters past "Expression=" and stops just before the first "]". For text such as
            ' Expression="[Pop]..., 13 past the start skips the name, the quote and the bracket,
            ' and Lgn0 is 16 - 13 = 3, which gives "Pop". If the first "]" comes before
            ' "Expression=", no item is selected.
            Dim Catdef As String = activshapefile.Categories.Serialize.ToString()
            Dim Post0 As Integer = Catdef.IndexOf("Expression=")
            Dim Posn As Integer = Catdef.IndexOf("]")
            Dim Lgn As Integer = Posn - Post0
            Dim Post1 As Integer
            If Posn > Post0 Then
                Post1 = Post0 + 13
                Dim Lgn0 As Integer = Lgn - 13
                Dim Catdef0 As String = Catdef.Substring(Post1, Lgn0)
                ' ComboBox5 is cleared and refilled further down, which drops this selection, so
                ' the same parsing is repeated after the refill.
                ComboBox5.SelectedItem = Catdef0
            Else
                ComboBox5.SelectedIndex = -1
            End If
        Else
            ComboBox5.SelectedIndex = -1
        End If
        '---
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.DefaultDrawingOptions.PointSidesCount = 4 And activshapefile.DefaultDrawingOptions.PointRotation = 45.0 Then
            Me.ListView4.Items.Item(0).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCircle Then
            Me.ListView4.Items.Item(1).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.DefaultDrawingOptions.PointSidesCount = 4 And activshapefile.DefaultDrawingOptions.PointRotation = 0.0 Then
            Me.ListView4.Items.Item(2).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.DefaultDrawingOptions.PointSidesCount = 3 And activshapefile.DefaultDrawingOptions.PointRotation = 90.0 Then
            Me.ListView4.Items.Item(3).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.DefaultDrawingOptions.PointSidesCount = 3 And activshapefile.DefaultDrawingOptions.PointRotation = 30.0 Then
            Me.ListView4.Items.Item(4).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.DefaultDrawingOptions.PointSidesCount = 3 And activshapefile.DefaultDrawingOptions.PointRotation = 60.0 Then
            Me.ListView4.Items.Item(5).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeRegular And activshapefile.DefaultDrawingOptions.PointSidesCount = 3 And activshapefile.DefaultDrawingOptions.PointRotation = 0.0 Then
            Me.ListView4.Items.Item(6).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross And activshapefile.DefaultDrawingOptions.PointSidesCount = 4 And activshapefile.DefaultDrawingOptions.PointRotation = 0.0 And activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            Me.ListView4.Items.Item(7).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross And activshapefile.DefaultDrawingOptions.PointSidesCount = 4 And activshapefile.DefaultDrawingOptions.PointRotation = 45.0 And activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            Me.ListView4.Items.Item(8).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeStar And activshapefile.DefaultDrawingOptions.PointSidesCount = 5 And activshapefile.DefaultDrawingOptions.PointRotation = 18.0 And activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            Me.ListView4.Items.Item(9).Selected = True
        End If
        ' This test ignores sides and rotation, so any cross with a ratio below 0.2 selects item
        ' 10, including the 6-sided thin cross that also selects item 13.
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross And activshapefile.DefaultDrawingOptions.PointSidesRatio < 0.2 Then
            Me.ListView4.Items.Item(10).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross And activshapefile.DefaultDrawingOptions.PointSidesCount = 4 And activshapefile.DefaultDrawingOptions.PointRotation = 45.0 And activshapefile.DefaultDrawingOptions.PointSidesRatio < 0.2 Then
            Me.ListView4.Items.Item(11).Selected = True
        End If
        '--
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross And activshapefile.DefaultDrawingOptions.PointSidesCount = 6 And activshapefile.DefaultDrawingOptions.PointRotation = 0.0 And activshapefile.DefaultDrawingOptions.PointSidesRatio = 0.5 Then
            Me.ListView4.Items.Item(12).Selected = True
        End If
        If activshapefile.DefaultDrawingOptions.PointShape = tkPointShapeType.ptShapeCross And activshapefile.DefaultDrawingOptions.PointSidesCount = 6 And activshapefile.DefaultDrawingOptions.PointRotation = 0.0 And activshapefile.DefaultDrawingOptions.PointSidesRatio < 0.2 Then
            Me.ListView4.Items.Item(13).Selected = True
        End If
        '---
        If activshapefile.DefaultDrawingOptions.LineVisible = True Then
            Me.CheckBox12.Checked = True
        Else
            Me.CheckBox12.Checked = False
        End If
        If activshapefile.DefaultDrawingOptions.FillVisible = True Then
            Me.CheckBox10.Checked = True
        Else
            Me.CheckBox10.Checked = False
        End If
        ' Collisions are forced on only the first time the tab is entered; after the flag is
        ' cleared, the layer's own mode is shown.
        If firstcollision = True Then
            activshapefile.CollisionMode = tkCollisionMode.AllowCollisions
            firstcollision = False
        End If
        If activshapefile.CollisionMode = tkCollisionMode.AllowCollisions Then
            ' Setting Checked raises CheckBox11_CheckedChanged when the value changes. Entering
            ' the tab with a GlobalList layer and a checked box therefore shows the warning and
            ' sets GlobalList again.
            Me.CheckBox11.Checked = True
        Else
            Me.CheckBox11.Checked = False
        End If
        ' NumericUpDown.Value throws if the line width falls outside the control's Minimum to
        ' Maximum range.
        Me.NumericUpDown3.Value = CDec(activshapefile.DefaultDrawingOptions.LineWidth)
        CheckBox13.Checked = False
        CheckBox14.Checked = False
        ' CheckBox14 only matters when CheckBox13 is checked, so it starts disabled and cleared.
        CheckBox14.Enabled = False

        Dim objfield As New Field
        Dim nameField As String
        ComboBox5.Items.Clear()
        ' Only double and integer fields are offered, because the sizing code parses category
        ' names and cell values as numbers.
        For k As Integer = 0 To activshapefile.NumFields - 1
            objfield = activshapefile.Field(k)
            If objfield.Type = FieldType.DOUBLE_FIELD Or objfield.Type = FieldType.INTEGER_FIELD Then
                nameField = objfield.Name
                ComboBox5.Items.Add(nameField)
            End If
        Next

        If activshapefile.Categories.Count > 0 Then
            Dim Catdef As String = activshapefile.Categories.Serialize.ToString()
            Dim Post0 As Integer = Catdef.IndexOf("Expression=")
            Dim Posn As Integer = Catdef.IndexOf("]")
            Dim Lgn As Integer = Posn - Post0
            Dim Post1 As Integer
            If Posn > Post0 Then
                Post1 = Post0 + 13
                Dim Lgn0 As Integer = Lgn - 13
                Dim Catdef0 As String = Catdef.Substring(Post1, Lgn0)
                ComboBox5.SelectedItem = Catdef0
            Else
                ComboBox5.SelectedIndex = -1
            End If
        Else
            ComboBox5.SelectedIndex = -1
        End If
        '---
        NumericUpDown4.Value = 1
    End Sub

    ''' <summary>
    ''' Redraws once when the slider is released. Tab 0 maps to AxMap1. Tab 1 maps to AxMap2 for
    ''' Interfacex 0, 1 or 3 and to AxMap3 for 4. Tab 2 maps to AxMap3.
    ''' </summary>
    Private Sub TrackBar3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrackBar3.MouseUp
        Select Case tabactif
            Case 0
                Principal.AxMap1.Redraw()
            Case 1
                If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Then Principal.AxMap2.Redraw()
                If Interfacex = 4 Then Principal.AxMap3.Redraw()
            Case 2
                Principal.AxMap3.Redraw()
        End Select
    End Sub

    ''' <summary>
    ''' Live resize while dragging. With a field selected, it rebuilds the categories on each scroll
    ''' step and scales their sizes from the slider value. Without one, it only shows a message.
    ''' </summary>
    Private Sub TrackBar3_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar3.Scroll
        Dim index As Integer
        If (ComboBox5.SelectedIndex <> -1) Then
            ' The slider value goes to the shared surfprop and to TextBox5; pSize below is read
            ' back from TextBox5, so it equals the slider value.
            surfprop = TrackBar3.Value
            TextBox5.Text = surfprop.ToString
            activshapefile.DefaultDrawingOptions.PointSize = CSng(TrackBar3.Value)
            activshapefile.DefaultDrawingOptions.LineWidth = Convert.ToSingle(NumericUpDown3.Value)
            '--------------
            activshapefile.Categories().Clear()
            Dim categ As String = ComboBox5.SelectedItem
            Dim c As Double
            ' Exit For keeps the first matching field. If no name matches, index keeps its default
            ' of 0 and the first field is classified.
            For k As Integer = 0 To activshapefile.NumFields
                If activshapefile.Field(k).Name = categ Then
                    index = k
                    Exit For
                End If
            Next
            ' Unique-value classification makes one category per distinct value, and the category
            ' Name holds that value's text, which is parsed back as a number below.
            activshapefile.Categories.Generate(index, tkClassificationType.ctUniqueValues, 0)

            Dim pSize As Double = Double.Parse(TextBox5.Text)
            ' Values compared are absolute, so any shape's cell replaces this very negative start
            ' value, and maxValue ends as the largest absolute value.
            Dim maxValue As Double = -1000000000000000000.0

            Dim value As Double

            '-----------------------------Calcul de la valeur maximum------------------------------------
            For k As Integer = 0 To activshapefile.NumShapes - 1
                c = Math.Abs(activshapefile.CellValue(index, k))
                If c >= maxValue Then
                    maxValue = c
                End If
            Next
            ' A zero maximum would make value / maxValue a 0 / 0 division. The method stops here,
            ' and the categories just regenerated keep their generated sizes.
            If maxValue = 0.0 Then
                If LN = "FR" Then
                    MsgBox(" Valeur maximum égale à zéro")
                    Exit Sub
                Else
                    MsgBox("Maximum value equal to zero")
                    Exit Sub
                End If

            End If
            '--------------------------redéfinition de la symbologie-------------------------------
            For k As Integer = 0 To activshapefile.Categories.Count - 1
                ' The name is parsed with the current culture.
                value = Math.Abs(Double.Parse(activshapefile.Categories.Item(k).Name))
                ' Sizes scale with the square root, so symbol area is proportional to the value.
                ' With pSize 20 and maxValue 400, a category of 100 gets 20 * sqrt(0.25) = 10, and
                ' the largest value gets exactly pSize.
                activshapefile.Categories.Item(k).DrawingOptions.PointSize = CSng(pSize * Math.Sqrt(value / maxValue))
            Next
            Select Case tabactif
                Case 0
                    Principal.AxMap1.Redraw()
                Case 1
                    If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Or Interfacex = 2 Then Principal.AxMap2.Redraw()
                    If Interfacex = 4 Then Principal.AxMap3.Redraw()
                Case 2
                    Principal.AxMap3.Redraw()
            End Select
        Else

            If LN = "FR" Then
                MsgBox("Sélectionnez un champ")
                Exit Sub
            Else
                MsgBox("Select a field")
                Exit Sub
            End If

        End If
    End Sub


    ''' <summary>
    ''' Applies the proportional sizing from the TextBox5 size, then applies the TextBox7 value
    ''' filter and the line width settings, and refreshes both the map and its legend.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If (ComboBox5.SelectedIndex <> -1) Then
            activshapefile.Categories().Clear()
            Dim categ As String = ComboBox5.SelectedItem
            Dim cindex As Integer
            Dim c As Double
            ' Same field lookup as the slider: first match wins, and cindex stays 0 when nothing
            ' matches.
            For k As Integer = 0 To activshapefile.NumFields
                If activshapefile.Field(k).Name = categ Then
                    cindex = k
                    Exit For
                End If
            Next
            activshapefile.Categories.Generate(cindex, tkClassificationType.ctUniqueValues, 0)
            '----------------------------------------------
            Dim pSize As Double = Double.Parse(TextBox5.Text)
            Dim maxValue As Double = -1000000000000000000.0
            Dim value As Double
            '-----------------------------Calcul de la valeur maximum------------------------------------
            For k As Integer = 0 To activshapefile.NumShapes - 1
                c = Math.Abs(activshapefile.CellValue(cindex, k))
                If c >= maxValue Then
                    maxValue = c
                End If
            Next
            If maxValue = 0.0 Then
                If LN = "FR" Then
                    MsgBox(" Valeur maximum égale à zéro")
                    Exit Sub
                Else
                    MsgBox("Maximum value equal to zero")
                    Exit Sub
                End If

            End If
            '--------------------------redéfinition de la symbologie-------------------------------
            For k As Integer = 0 To activshapefile.Categories.Count - 1
                value = Math.Abs(Double.Parse(activshapefile.Categories.Item(k).Name))
                activshapefile.Categories.Item(k).DrawingOptions.PointSize = CSng(pSize * Math.Sqrt(value / maxValue))
            Next
            '------------------------
            TextBox7.Text = TextBox7.Text.Replace(",", ".")
            Dim widthpoint As Double = Convert.ToDouble(NumericUpDown3.Value)
            activshapefile.DefaultDrawingOptions.LineWidth = CSng(widthpoint)
            ' With an empty filter box the threshold is Double.MaxValue, so no category exceeds it
            ' and every category stays filled.
            Dim valfilt As Double = Double.MaxValue
            If Me.TextBox7.Text.Trim() <> "" Then valfilt = Math.Abs(Double.Parse(Me.TextBox7.Text, System.Globalization.CultureInfo.InvariantCulture))
            Dim val1 As Double

            ' Categories whose absolute value exceeds the threshold are drawn hollow with a
            ' thicker outline of widthpoint * maxwidth. A base width of 1.5 and a multiplier of 3
            ' give 4.5. CheckBox14 copies the fill colour to the outline so the category keeps its
            ' colour. Categories at or below the threshold are only set to filled and keep their
            ' own line width.
            If Me.CheckBox13.Checked Then
                Dim maxwidth As Integer = Integer.Parse(CStr(NumericUpDown4.Value))
                For k As Integer = 0 To activshapefile.Categories.Count - 1
                    ' Category names are read with commas turned into dots and the invariant
                    ' culture, so values written either way parse the same.
                    val1 = Math.Abs(Double.Parse(activshapefile.Categories.Item(k).Name.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
                    If val1 > valfilt Then
                        activshapefile.Categories.Item(k).DrawingOptions.FillVisible = False
                        activshapefile.Categories.Item(k).DrawingOptions.LineWidth = CSng(widthpoint * maxwidth)
                        If Me.CheckBox14.Checked Then
                            activshapefile.Categories.Item(k).DrawingOptions.LineColor = activshapefile.Categories.Item(k).DrawingOptions.FillColor
                        End If
                    Else
                        activshapefile.Categories.Item(k).DrawingOptions.FillVisible = True

                    End If
                Next
            Else
                ' Without the outline option, every category gets the base width and the threshold
                ' only switches fill off or on.
                For k As Integer = 0 To activshapefile.Categories.Count - 1
                    activshapefile.Categories.Item(k).DrawingOptions.LineWidth = CSng(widthpoint)
                    val1 = Math.Abs(Double.Parse(activshapefile.Categories.Item(k).Name.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture))
                    If val1 > valfilt Then
                        activshapefile.Categories.Item(k).DrawingOptions.FillVisible = False
                    Else
                        activshapefile.Categories.Item(k).DrawingOptions.FillVisible = True

                    End If
                Next
            End If

            Select Case tabactif
                Case 0
                    ' Both the map and the matching legend on Contrôle are refreshed so the legend
                    ' shows the new category sizes.
                    Principal.AxMap1.Redraw() : Contrôle.Legend1.Refresh()
                Case 1
                    If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Or Interfacex = 2 Then Principal.AxMap2.Redraw() : Contrôle.Legend2.Refresh()
                    If Interfacex = 4 Then Principal.AxMap3.Redraw() : Contrôle.Legend3.Refresh()
                Case 2
                    Principal.AxMap3.Redraw() : Contrôle.Legend3.Refresh()
            End Select

        Else
            If LN = "FR" Then
                MsgBox("Sélectionnez un champ")
                Exit Sub
            Else
                MsgBox("Select a field")
                Exit Sub
            End If

        End If
    End Sub

    ''' <summary>
    ''' The dialog starts from AxMap1's point colour for layer lay, whichever tab is active.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim clor As UInteger
        Dim col As Color = New Color
        Principal.ColorDialog1.Color = Principal.AxMap1.ShapeLayerPointColor(lay)
        If Principal.ColorDialog1.ShowDialog() = DialogResult.OK Then
            ' Categories are cleared so the new default fill is the colour actually drawn;
            ' proportional sizes return only when Button10 or the slider rebuilds them.
            activshapefile.Categories().Clear()
            col = Principal.ColorDialog1.Color
            Dim R As Byte = CByte(col.R)
            Dim G As Integer = CInt(col.G)
            Dim B As Integer = CInt(col.B)
            ' RGB packs the colour as R + G * 256 + B * 65536, for example 255, 128, 0 gives
            ' 33023. This is the COLORREF layout the layer and FromWin32 both use.
            clor = Convert.ToUInt32(RGB(R, G, B))

            activshapefile.DefaultDrawingOptions.FillColor = clor
            Dim btnColor As Color = ColorTranslator.FromWin32(CInt(clor))
            Me.Button12.BackColor = btnColor
        End If
    End Sub


    ''' <summary>
    ''' Unchecking switches to GlobalList mode, where overlapping symbols can be skipped, which is
    ''' why the user is warned.
    ''' </summary>
    Private Sub CheckBox11_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox11.CheckedChanged
        If CheckBox11.Checked = True Then
            activshapefile.CollisionMode = tkCollisionMode.AllowCollisions
        Else
            If LN = "FR" Then
                MsgBox("Certains symboles risquent de ne pas être représentés")
            Else
                MsgBox("Some symbols may not be displayed")
            End If
            activshapefile.CollisionMode = tkCollisionMode.GlobalList
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the check box into the default outline visibility; no redraw is triggered here.
    ''' </summary>
    Private Sub CheckBox12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox12.CheckedChanged
        If CheckBox12.Checked = True Then
            activshapefile.DefaultDrawingOptions.LineVisible = True
        Else
            activshapefile.DefaultDrawingOptions.LineVisible = False
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Button12, but for the outline colour, starting the dialog from AxMap1's line
    ''' colour for layer lay.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim clor As UInteger
        Dim col As Color = New Color
        Principal.ColorDialog1.Color = Principal.AxMap1.ShapeLayerLineColor(lay)
        Principal.ColorDialog1.ShowHelp = False
        If Principal.ColorDialog1.ShowDialog() = DialogResult.OK Then
            ' Clearing the categories makes the new default line colour apply to every point.
            activshapefile.Categories().Clear()
            col = Principal.ColorDialog1.Color
            Dim R As Byte = CByte(col.R)
            Dim G As Integer = CInt(col.G)
            Dim B As Integer = CInt(col.B)
            clor = Convert.ToUInt32(RGB(R, G, B))

            activshapefile.DefaultDrawingOptions.LineColor = clor
            Dim btnColor As Color = ColorTranslator.FromWin32(CInt(clor))
            Me.Button13.BackColor = btnColor
        End If
    End Sub

    ''' <summary>
    ''' Reopens Statdiscret; its location is saved in the shared xs and ys before Close, so the
    ''' position survives the close and the next Show.
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim pointf As System.Drawing.Point
        pointf = Statdiscret.Location
        xs = pointf.X
        ys = pointf.Y
        Statdiscret.Close()
        Statdiscret.Show()
    End Sub

End Class
