' Sets how the active point shapefile is drawn with a single symbol: point size, outline width,
' fill and outline visibility, collision mode and symbol shape. The size, width and apply handlers
' each test activshapefile's file name, call tabact() before reading tabactif, and clear the
' layer's categories when the name or tabactif calls for it, so that new values land in the
' default drawing options. The two Validated handlers write one value as soon as focus leaves
' their box, Button9 writes every setting at once, and the list view sets only the symbol shape.
' After a change, the map and legend picked by tabactif and Interfacex are redrawn.
Option Strict Off
Option Explicit On
Imports MapWinGIS
Imports System.Data.OleDb
Imports System.Math
Imports MapWinGeoProc
Partial Public Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TrackBar1 and TextBox1 hold the point size, TrackBar2 and TextBox2 the outline width,
    ''' CheckBox1 fill, CheckBox3 outline and CheckBox2 collisions, while ListView4's item index
    ''' selects the symbol shape.
    ''' </summary>
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents ListView4 As System.Windows.Forms.ListView

    Private Sub TextBox2_Validated(sender As Object, e As System.EventArgs) Handles TextBox2.Validated
        ' A typed dot becomes the system's decimal separator before IsNumeric and CSng read the
        ' text, so "2.5" is read as 2.5 whatever the separator.
        TextBox2.Text = Replace(TextBox2.Text, ".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        ' Moves the caret to the end of the text, which may have just been rewritten.
        TextBox2.SelectionStart = Len(TextBox2.Text)
        If Not IsNumeric(TextBox2.Text) Or TextBox2.Text = "" Then
            If LN = "FR" Then
                MsgBox("La valeur doit être numérique !")
            Else
                MsgBox("Value must be numeric!")
            End If
        Else
            ' Only a numeric width switches the layer to standard point symbols, and this is done
            ' before categories may be cleared.
            CType(activshapefile, IShapefile).DefaultDrawingOptions.PointType = tkPointSymbolType.ptSymbolStandard
            epaiss = CSng(TextBox2.Text)
            ' Clamps the width to 1..10 and shows the clamped value, so 15 becomes 10 and 0.5
            ' becomes 1.
            If epaiss > 10 Then
                epaiss = 10
                TextBox2.Text = epaiss
            End If
            If epaiss < 1 Then
                epaiss = 1
                TextBox2.Text = epaiss
            End If
            Dim str As String = PathPROJET & "\Image_"
            Dim st As Boolean
            ' InStr returns the 1-based match position or 0, so st is True when the project's
            ' Image_ path appears anywhere in the file name, compared case-sensitively.
            If InStr(CType(activshapefile, IShapefile).Filename, str) Then
                st = True
            Else
                st = False
            End If
            Call tabact()
            If LN = "FR" Then
                ' Each Strings.Right() length must equal the length of its suffix: 13 for "Grille_CG.shp"
                ' and 7 for "_IL.shp". The names tested depend on LN, so French and English
                ' projects clear categories on different file names. When tabactif is 1 or 2,
                ' categories are cleared whatever the file.
                If Strings.Right(CType(activshapefile, IShapefile).Filename, 13) = "Grille_CG.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 7) = "_IL.shp" Or st = True Or tabactif = 1 Or tabactif = 2 Then
                    CType(activshapefile, IShapefile).Categories.Clear()
                End If
            Else
                If Strings.Right(CType(activshapefile, IShapefile).Filename, 11) = "Grid_CG.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 7) = "_BG.shp" Or st = True Or tabactif = 1 Or tabactif = 2 Then
                    CType(activshapefile, IShapefile).Categories.Clear()
                End If
            End If

            ' Categories that survive go on with their own options, so the width is copied into
            ' each of them, and otherwise it goes to the default options.
            If CType(activshapefile, IShapefile).Categories.Count > 0 Then
                For i As Integer = 0 To CType(activshapefile, IShapefile).Categories.Count - 1
                    CType(CType(activshapefile, IShapefile).Categories.Item(i), IShapefileCategory).DrawingOptions.LineWidth = epaiss
                Next i
            Else
                CType(activshapefile, IShapefile).DefaultDrawingOptions.LineWidth = epaiss
            End If
            ' Converting the Single to the TrackBar's Integer rounds halves to even, so 2.5 shows
            ' as 2 and 3.5 as 4.
            TrackBar2.Value = epaiss
            ' A tabactif of 0 redraws the first map, 2 the third, and 1 the second or third by
            ' Interfacex; any other value redraws nothing.
            Select Case tabactif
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
        End If
    End Sub
    ''' <summary>
    ''' Sets the point size the same way the width handler sets the width, but it neither replaces a
    ''' typed dot nor changes the point type.
    ''' </summary>
    Private Sub TextBox1_Validated(sender As Object, e As System.EventArgs) Handles TextBox1.Validated
        TextBox1.SelectionStart = Len(TextBox1.Text)
        If Not IsNumeric(TextBox1.Text) Or TextBox1.Text = "" Then
            If LN = "FR" Then
                MsgBox("La valeur doit être numérique !")
            Else
                MsgBox("Value must be numeric!")
            End If
        Else
            ' The implicit String-to-Single conversion follows the current culture, so a dot is
            ' read by the system's separator rules here.
            Dim val As Single = TextBox1.Text
            ' Clamps the size to 0..100, so 250 becomes 100 and -3 becomes 0, and the box shows
            ' the clamped value.
            If val > 100.0F Then
                val = 100.0F
                TextBox1.Text = val
            End If
            If val < 0.0F Then
                val = 0.0F
                TextBox1.Text = val
            End If
            ' Turns val into text under the current culture and parses it back.
            val = Single.Parse(val)
            TrackBar1.Value = val
            Dim str As String = PathPROJET & "\Image_"
            Dim st As Boolean
            If InStr(CType(activshapefile, IShapefile).Filename, str) Then
                st = True
            Else
                st = False
            End If
            Call tabact()
            If LN = "FR" Then
                If Strings.Right(CType(activshapefile, IShapefile).Filename, 13) = "Grille_CG.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 7) = "_IL.shp" Or st = True Or tabactif = 1 Or tabactif = 2 Then
                    CType(activshapefile, IShapefile).Categories.Clear()
                End If
            Else
                If Strings.Right(CType(activshapefile, IShapefile).Filename, 11) = "Grid_CG.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 7) = "_BG.shp" Or st = True Or tabactif = 1 Or tabactif = 2 Then
                    CType(activshapefile, IShapefile).Categories.Clear()
                End If
            End If
            If CType(activshapefile, IShapefile).Categories.Count > 0 Then
                For i As Integer = 0 To CType(activshapefile, IShapefile).Categories.Count - 1
                    CType(CType(activshapefile, IShapefile).Categories.Item(i), IShapefileCategory).DrawingOptions.PointSize = val
                Next i
            Else
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSize = val
            End If
            Select Case tabactif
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
        End If
    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        Dim str As String = PathPROJET & "\Image_"
        Dim st As Boolean
        If InStr(CType(activshapefile, IShapefile).Filename, str) Then
            st = True
        Else
            st = False
        End If
        Call tabact()
        If LN = "FR" Then
            ' Beyond the names the Validated handlers test, a reference-points layer also loses
            ' its categories here; 23 and 20 are the lengths of the French and English names.
            If Strings.Right(CType(activshapefile, IShapefile).Filename, 23) = "Points_de_référence.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 13) = "Grille_CG.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 7) = "_IL.shp" Or st = True Or tabactif = 1 Or tabactif = 2 Then
                CType(activshapefile, IShapefile).Categories.Clear()
            End If
        Else
            If Strings.Right(CType(activshapefile, IShapefile).Filename, 20) = "Reference_points.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 11) = "Grid_CG.shp" Or Strings.Right(CType(activshapefile, IShapefile).Filename, 7) = "_BG.shp" Or st = True Or tabactif = 1 Or tabactif = 2 Then
                CType(activshapefile, IShapefile).Categories.Clear()
            End If
        End If
        ' Unlike the Validated handlers, this always writes to the default options, even when
        ' categories survive the clear above. A box that holds no number, already refused by its
        ' Validated handler, leaves its value as it was.
        If IsNumeric(TextBox1.Text) Then CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSize = Single.Parse(TextBox1.Text)
        If IsNumeric(TextBox2.Text) Then CType(activshapefile, IShapefile).DefaultDrawingOptions.LineWidth = Single.Parse(TextBox2.Text)

        ' Fill and outline visibility follow CheckBox1 and CheckBox3 directly, without touching
        ' any remaining category.
        If CheckBox1.Checked = True Then
            CType(activshapefile, IShapefile).DefaultDrawingOptions.FillVisible = True
        Else
            CType(activshapefile, IShapefile).DefaultDrawingOptions.FillVisible = False
        End If
        If CheckBox3.Checked = True Then
            CType(activshapefile, IShapefile).DefaultDrawingOptions.LineVisible = True
        Else
            CType(activshapefile, IShapefile).DefaultDrawingOptions.LineVisible = False
        End If

        ' A checked box lets symbols overlap; unchecked, the layer uses the GlobalList collision
        ' mode.
        If CheckBox2.Checked = True Then
            CType(activshapefile, IShapefile).CollisionMode = tkCollisionMode.AllowCollisions
        Else
            CType(activshapefile, IShapefile).CollisionMode = tkCollisionMode.GlobalList
        End If
        Select Case tabactif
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
    End Sub
    ''' <summary>
    ''' Seeds the contour window with the layer's current default outline width before showing it.
    ''' </summary>
    Private Sub Button7_Click_1(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Contours.NumericUpDown1.Value = CType(activshapefile, IShapefile).DefaultDrawingOptions.LineWidth
        Contours.Show()
    End Sub

    ''' <summary>
    ''' Leaving the third tab closes the Statdiscret form.
    ''' </summary>
    Private Sub TabPage3_Leave(sender As Object, e As System.EventArgs) Handles TabPage3.Leave
        Statdiscret.Close()
    End Sub

    ''' <summary>
    ''' Only the layer's default drawing options change here, and no map or legend is redrawn.
    ''' </summary>
    Private Sub ListView4_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ListView4.SelectedIndexChanged
        Dim k As tkDefaultPointSymbol
        Dim i As Integer
        Dim n As Integer
        ' With no item selected, i keeps its default of 0, so the square symbol is applied while
        ' shapeu keeps its previous index.
        If Me.ListView4.SelectedItems.Count > 0 Then
            i = Me.ListView4.SelectedItems(0).Index
            shapeu = i
        End If
        n = i
        Select Case n
            ' Indices 0 to 6 and 9 set a shape without touching PointSidesRatio, which keeps
            ' whatever an earlier choice left; an index above 13 changes nothing.
            Case 0
                k = tkDefaultPointSymbol.dpsSquare
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 1
                k = tkDefaultPointSymbol.dpsCircle
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 2
                k = tkDefaultPointSymbol.dpsDiamond
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 3
                k = tkDefaultPointSymbol.dpsTriangleUp
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 4
                k = tkDefaultPointSymbol.dpsTriangleDown
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 5
                k = tkDefaultPointSymbol.dpsTriangleLeft
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 6
                k = tkDefaultPointSymbol.dpsTriangleRight
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 7
                k = tkDefaultPointSymbol.dpsCross
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
                ' Items 7 and 8 give the cross shapes a sides ratio of 0.5, while items 10 and 11
                ' repeat them with 0.1 for thinner arms.
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5
            Case 8
                k = tkDefaultPointSymbol.dpsXCross
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5
            Case 9
                k = tkDefaultPointSymbol.dpsStar
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
            Case 10
                k = tkDefaultPointSymbol.dpsCross
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.1
            Case 11
                k = tkDefaultPointSymbol.dpsXCross
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.1
            Case 12
                ' The asterisk appears twice, with a ratio of 0.5 at item 12 and 0.1 at item 13.
                k = tkDefaultPointSymbol.dpsAsterisk
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.5
            Case 13
                k = tkDefaultPointSymbol.dpsAsterisk
                CType(activshapefile, IShapefile).DefaultDrawingOptions.SetDefaultPointSymbol(k)
                CType(activshapefile, IShapefile).DefaultDrawingOptions.PointSidesRatio = 0.1
        End Select
    End Sub
End Class
