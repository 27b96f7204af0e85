' Builds class-quality statistics for a categorized layer and builds in-memory point layers for a
' measuring tool. vardiscret2 and vardiscret run the same steps, on shpgrillegeo2 and
' activshapefile respectively. Each finds the chosen attribute field, then makes repeated passes
' over categories, rebuilding each category's member mean. The results go into the module-level
' vintergroupe, vintragroupe, jenks and tai, with the module-level moyenne as the reference mean,
' so moyenne must be set first. Lancermesure opens the Mesure form, then calls conversionpoint,
' which fills capturex with one point per vertex, before capturext, which copies the points inside
' the active map's extent into capturex2.
Imports Accord.Statistics
Imports MapWinGIS
Imports System.Math
Imports System.IO
Imports System.Linq
Imports Accord.Statistics.Analysis
Imports Accord.Statistics.Distributions

Partial Module Module1

    Public Sub vardiscret2()
        Dim indexchamp As Integer
        Dim namefld As String
        ' SelectedItem is taken as the field name; the match against field names below is exact
        ' and case-sensitive string equality.
        namefld = Grille_géo.ComboBox2.SelectedItem
        ' The loop runs to NumFields - 1. If no field name matches, indexchamp stays 0.
        For f = 0 To shpgrillegeo2.NumFields - 1
            ' The first field whose name matches wins; the GoTo leaves the loop at once, so later
            ' duplicates are never considered.
            If shpgrillegeo2.Field(f).Name = namefld Then
                indexchamp = f
                GoTo champ
            End If
        Next
champ:
        Dim moy As Double
        Dim moy2 As Double
        Dim varinter As Double
        Dim varitotaldiff As Double
        Dim varintra As Double
        Dim valdiff As Double
        Dim ggnbc As Integer
        Dim valtotalgroupe As Double
        Dim vargroup As Double
        Dim varigroup As Double
        varitotaldiff = 0

        'calcul vinter groupe
        For h = 0 To shpgrillegeo2.Categories.Count - 1
            ' Shapes are grouped by comparing get_ShapeCategory with the category index h, so a
            ' shape whose category matches no index in 0..Count-1 is never counted in any group.
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + shpgrillegeo2.CellValue(indexchamp, j)
                End If
            Next
            ' For an empty category moy2 keeps the previous category's mean, but ggnbc is 0, so
            ' the weighted term added next is 0.
            If ggnbc <> 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If
            ' Each category contributes its member count times the squared gap between its mean
            ' and moyenne, e.g. 3 shapes with mean 12 against moyenne 10 add 2*2*3 = 12.
            vargroup = (moy2 - moyenne) * (moy2 - moyenne) * ggnbc
            varitotaldiff = varitotaldiff + vargroup
        Next
        ' The sum is divided by the number of categories minus one; with a single category this is
        ' a Double division by zero, giving Infinity or NaN rather than an exception.
        vintergroupe = varitotaldiff / (shpgrillegeo2.Categories.Count - 1)
        'calcul intra
        varitotaldiff = 0

        For h = 0 To shpgrillegeo2.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + shpgrillegeo2.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc <> 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If
            ' Second scan of the same category: each member's squared distance from its own group
            ' mean is added, e.g. values 10 and 14 around mean 12 add 4 + 4 = 8.
            For g = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.get_ShapeCategory(g) = h Then
                    varigroup = ((moy2 - shpgrillegeo2.CellValue(indexchamp, g)) * (moy2 - shpgrillegeo2.CellValue(indexchamp, g)))
                    varitotaldiff = varitotaldiff + varigroup
                End If
            Next
        Next
        ' Divided by shape count minus category count, e.g. 10 shapes in 3 categories divide by 7.
        vintragroupe = varitotaldiff / (shpgrillegeo2.NumShapes - (shpgrillegeo2.Categories.Count))

        'вычисление jenks

        Dim somjenks As Double
        Dim somjenks2 As Double
        Dim namefld2 As String
        Dim namechamp2 As Object
        somjenks = 0
        somjenks2 = 0
        ' The field name is kept so it can be stripped out of each category's filter expression
        ' below.
        namefld2 = shpgrillegeo2.Field(indexchamp).Name
        'вычисление jenks
        For h = 0 To shpgrillegeo2.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + shpgrillegeo2.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc > 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If

            Dim tabsplitjenks(50) As Double
            Dim id As Integer
            id = 0
            Dim intervaljenks() As String
            Dim bornejenks As Double
            Dim amplitjenks As Double

            ' Reduces the category expression to bare numbers. "[pop] >= 10.5 AND [pop] < 20"
            ' loses its brackets, ">=", "<", the name "pop" and "AND", leaving "  10,5    20"
            ' after "." becomes ",". A "<=" has already lost its "<" by then, and the later "="
            ' removal takes the rest. The split on spaces then yields empty tokens around the two
            ' numbers.
            intervaljenks = Split(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(shpgrillegeo2.Categories(h).Expression.ToString(), "[", ""), "]", ""), ">=", ""), "<", ""), namefld2, ""), "<=", ""), "AND", ""), "=", ""), ".", ","), " ")
            id = 0
            For l = 0 To intervaljenks.Length - 1
                Dim test As String
                test = intervaljenks(l)
                ' IsNumeric drops the empty and leftover tokens, so tabsplitjenks receives only
                ' the numbers, in the order they appear in the expression.
                If IsNumeric(intervaljenks(l)) Then
                    tabsplitjenks(id) = CDbl(intervaljenks(l))
                    id = id + 1
                End If
            Next
            ' The first two numbers are taken as the class's lower and upper bound: for 10,5 and
            ' 20 the width is 9.5 and the midpoint 15.25.
            bornejenks = tabsplitjenks(1) - tabsplitjenks(0)
            amplitjenks = (tabsplitjenks(1) + tabsplitjenks(0)) / 2
            ' When the mean or the midpoint is zero the update is skipped. somjenks then keeps its
            ' value from the previous category (0 for the first), and that value is still added to
            ' the running total.
            If moy2 <> 0 And amplitjenks <> 0 Then
                ' With width 9.5, group mean 12 and midpoint 15.25 this gives |0.7917 - 0.6230| ≈
                ' 0.169.
                somjenks = System.Math.Abs(bornejenks / moy2 - bornejenks / amplitjenks)
            End If

            somjenks2 = somjenks2 + somjenks
        Next
        ' Averaged over every category, including empty or skipped ones.
        jenks = somjenks2 / shpgrillegeo2.Categories.Count

        'Adéquation
        somjenks = 0
        somjenks2 = 0
        For h = 0 To shpgrillegeo2.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + shpgrillegeo2.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc <> 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If
            'somme Xi-xbargc
            For poi = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.get_ShapeCategory(poi) = h Then
                    somjenks = System.Math.Abs(shpgrillegeo2.CellValue(indexchamp, poi) - moy2)
                    somjenks2 = somjenks2 + somjenks
                End If
            Next
        Next
        Dim somtotal As Double
        Dim somtotal2 As Double
        somtotal = 0
        somtotal2 = 0
        'somme Xi-xbarg
        For h = 0 To shpgrillegeo2.NumShapes - 1
            somtotal = System.Math.Abs(shpgrillegeo2.CellValue(indexchamp, h) - moyenne)
            somtotal2 = somtotal2 + somtotal
        Next
        ' One minus within-class over total deviation: 30 against 120 gives 0.75. If every value
        ' equals moyenne, the total is 0 and the division is by zero.
        tai = 1 - (somjenks2 / somtotal2)

    End Sub

    Public Sub vardiscret()
        Dim indexchamp As Integer
        Dim namefld As String

        ' Points take the field of SymbologiePOINT, lines and polygons that of SymSURFACE.
        If [myClass] = "Point" Then
            namefld = SymbologiePOINT.ComboBox2.SelectedItem
        End If

        'carto choroplèthe (polygones)
        If [myClass] = "Polygon" Or [myClass] = "Line" Then
            namefld = SymSURFACE.ComboBox1.SelectedItem
        End If

        ' From here on the computation repeats vardiscret2 step for step, on activshapefile with
        ' the field picked from the symbology form that matches the layer's geometry class. If
        ' myClass is none of the three names, namefld stays Nothing and indexchamp stays 0.
        For f = 0 To activshapefile.NumFields - 1
            If activshapefile.Field(f).Name = namefld Then
                indexchamp = f
                GoTo champ
            End If
        Next
champ:
        Dim moy As Double
        Dim moy2 As Double
        Dim varinter As Double
        Dim varitotaldiff As Double
        Dim varintra As Double
        Dim valdiff As Double
        Dim ggnbc As Integer
        Dim valtotalgroupe As Double
        Dim vargroup As Double
        Dim varigroup As Double
        varitotaldiff = 0

        'calcul vinter groupe
        For h = 0 To activshapefile.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To activshapefile.NumShapes - 1
                If activshapefile.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + activshapefile.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc <> 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If
            vargroup = (moy2 - moyenne) * (moy2 - moyenne) * ggnbc
            varitotaldiff = varitotaldiff + vargroup
        Next
        ' Between-group variance over categories minus one, as in vardiscret2.
        vintergroupe = varitotaldiff / (activshapefile.Categories.Count - 1)

        'calcul intra
        varitotaldiff = 0

        For h = 0 To activshapefile.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To activshapefile.NumShapes - 1
                If activshapefile.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + activshapefile.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc <> 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If
            For g = 0 To activshapefile.NumShapes - 1
                If activshapefile.get_ShapeCategory(g) = h Then
                    varigroup = ((moy2 - activshapefile.CellValue(indexchamp, g)) * (moy2 - activshapefile.CellValue(indexchamp, g)))
                    varitotaldiff = varitotaldiff + varigroup
                End If
            Next
        Next
        ' Within-group variance over shapes minus categories, as in vardiscret2.
        vintragroupe = varitotaldiff / (activshapefile.NumShapes - (activshapefile.Categories.Count))

        'вычисление jenks
        Dim somjenks As Double
        Dim somjenks2 As Double
        Dim namefld2 As String
        Dim namechamp2 As Object
        somjenks = 0
        somjenks2 = 0
        namefld2 = activshapefile.Field(indexchamp).Name
        'вычисление jenks
        For h = 0 To activshapefile.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To activshapefile.NumShapes - 1
                If activshapefile.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + activshapefile.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc > 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If

            Dim tabsplitjenks(50) As Double
            Dim id As Integer
            id = 0
            Dim intervaljenks() As String
            Dim bornejenks As Double
            Dim amplitjenks As Double

            ' The same token stripping as in vardiscret2, applied to activshapefile's category
            ' expressions.
            intervaljenks = Split(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(activshapefile.Categories(h).Expression.ToString(), "[", ""), "]", ""), ">=", ""), "<", ""), namefld2, ""), "<=", ""), "AND", ""), "=", ""), ".", ","), " ")
            id = 0
            For l = 0 To intervaljenks.Length - 1
                Dim test As String
                test = intervaljenks(l)
                If IsNumeric(intervaljenks(l)) Then
                    tabsplitjenks(id) = CDbl(intervaljenks(l))
                    id = id + 1
                End If
            Next
            bornejenks = tabsplitjenks(1) - tabsplitjenks(0)
            amplitjenks = (tabsplitjenks(1) + tabsplitjenks(0)) / 2
            If moy2 <> 0 And amplitjenks <> 0 Then
                somjenks = System.Math.Abs(bornejenks / moy2 - bornejenks / amplitjenks)
            End If

            somjenks2 = somjenks2 + somjenks
        Next
        ' Mean per-category score over all categories of activshapefile.
        jenks = somjenks2 / activshapefile.Categories.Count

        'Adéquation
        somjenks = 0
        somjenks2 = 0
        For h = 0 To activshapefile.Categories.Count - 1
            valtotalgroupe = 0
            ggnbc = 0
            For j = 0 To activshapefile.NumShapes - 1
                If activshapefile.get_ShapeCategory(j) = h Then
                    ggnbc = ggnbc + 1
                    valtotalgroupe = valtotalgroupe + activshapefile.CellValue(indexchamp, j)
                End If
            Next
            If ggnbc <> 0 Then
                moy2 = valtotalgroupe / ggnbc
            End If
            'somme Xi-xbargc
            For poi = 0 To activshapefile.NumShapes - 1
                If activshapefile.get_ShapeCategory(poi) = h Then
                    somjenks = System.Math.Abs(activshapefile.CellValue(indexchamp, poi) - moy2)
                    somjenks2 = somjenks2 + somjenks
                End If
            Next
        Next
        Dim somtotal As Double
        Dim somtotal2 As Double
        somtotal = 0
        somtotal2 = 0
        'somme Xi-xbarg
        For h = 0 To activshapefile.NumShapes - 1
            somtotal = System.Math.Abs(activshapefile.CellValue(indexchamp, h) - moyenne)
            somtotal2 = somtotal2 + somtotal
        Next
        ' Same ratio as in vardiscret2; it needs moyenne to be computed for this field of
        ' activshapefile.
        tai = 1 - (somjenks2 / somtotal2)
    End Sub

    Public Sub testzero()
        Dim g As Integer
        For g = 0 To activshapefile.Categories.Count - 1
            ' Rows are addressed by category index, so the grid must have at least as many rows as
            ' activshapefile has categories. A zero in column 5 is painted yellow, anything else
            ' white.
            If SymbologiePOINT.DataGridView2.Rows(g).Cells(5).Value = 0 Then
                For f = 0 To 5 Step 1
                    SymbologiePOINT.DataGridView2.Rows(g).Cells(5).Style.BackColor = Color.Yellow
                Next
            Else
                For f = 0 To 5 Step 1
                    SymbologiePOINT.DataGridView2.Rows(g).Cells(5).Style.BackColor = Color.White
                Next
            End If
        Next
    End Sub
    Public Sub Lancermesure()
        ' Nothing happens unless at least one of the three maps holds a layer.
        If (Principal.AxMap1.NumLayers > 0) Or (Principal.AxMap2.NumLayers > 0) Or (Principal.AxMap3.NumLayers > 0) Then 'si au moins une couche
            ' mesureok guards against re-entry; it stays True after the first call, so later calls
            ' do nothing here, while capturext keeps working off the same flag.
            If mesureok = False Then
                mesureok = True
                Mesure.Show()
                ' Order matters: capturext selects from capturex, which conversionpoint rebuilds
                ' here first.
                conversionpoint()
                capturext()
                tabact()
                ' tabactif, refreshed by tabact() just above, picks which of the three maps gets
                ' the cursor change.
                If tabactif = 0 Then
                    Principal.AxMap1.CursorMode = MapWinGIS.tkCursorMode.cmNone
                    Dim curseur2 As MapWinGIS.tkCursor = Principal.AxMap1.MapCursor
                    Principal.AxMap1.MapCursor = 3
                End If
                If tabactif = 1 Then
                    Principal.AxMap2.CursorMode = MapWinGIS.tkCursorMode.cmNone
                    Dim curseur2 As MapWinGIS.tkCursor = Principal.AxMap1.MapCursor
                    Principal.AxMap2.MapCursor = 3
                End If
                If tabactif = 2 Then
                    Principal.AxMap3.CursorMode = MapWinGIS.tkCursorMode.cmNone
                    Dim curseur2 As MapWinGIS.tkCursor = Principal.AxMap1.MapCursor
                    Principal.AxMap3.MapCursor = 3
                End If
            End If
        End If
    End Sub

    Public Sub conversionpoint()
        ' layactif is called before activshapefile is read below.
        layactif()
        Dim j As Integer
        Dim j2 As Long
        Dim inc As Long
        Dim v As Integer 'v=nombre de polyline
        inc = 0
        Dim x2 As Double
        Dim y2 As Double

        ' Both layers are created in memory with an empty file name and replace any earlier
        ' instances; capturex2 is rebuilt again in capturext.
        capturex = New Shapefile
        capturex.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POINT)
        v = activshapefile.NumShapes - 1
        capturex2 = New Shapefile
        capturex2.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POINT)
        ' The returned indices are stored in module fields that capturext overwrites. Both layers
        ' get the same fields in the same order, so the indices agree.
        fldindexx = capturex.EditAddField("X", MapWinGIS.FieldType.DOUBLE_FIELD, 12, 12)
        fldindexy = capturex.EditAddField("Y", MapWinGIS.FieldType.DOUBLE_FIELD, 12, 12)

        For j = 0 To v
            Dim shplocal1 As Shape
            shplocal1 = New Shape
            shplocal1 = activshapefile.Shape(j)
            Dim cache As String
            cache = shplocal1.SerializeToString
            Dim linePoints2() As String
            'isole le coords des points
            linePoints2 = Split(cache.Substring(cache.LastIndexOf(";") + 1), "|")
            j2 = 0
            Dim i1A As Double
            Dim i2A As Double
            i1A = 0
            i2A = 1
            ' The bound is (Count+1)/2 - 2. If three points serialize as six values plus a
            ' trailing empty token, Count is 7 and the bound is 2, giving three iterations.
            For i As Double = 0 To (linePoints2.Count + 1) / 2 - 2 Step 1
                Dim pnt1 As MapWinGIS.Point
                pnt1 = New MapWinGIS.Point
                pnt1.x = Double.Parse(linePoints2(i1A))
                pnt1.y = Double.Parse(linePoints2(i2A))
                x2 = Double.Parse(linePoints2(i1A))
                y2 = Double.Parse(linePoints2(i2A))
                Dim sh2 As Shape
                sh2 = New Shape
                sh2.Create(ShpfileType.SHP_POINT)
                sh2.InsertPoint(pnt1, j2)
                ' inc runs across all source shapes, so every vertex of every shape becomes its
                ' own point shape, appended in order, with X and Y copied into attributes.
                capturex.EditInsertShape(sh2, inc)
                capturex.EditCellValue(fldindexx, inc, x2)
                capturex.EditCellValue(fldindexy, inc, y2)
                i1A = i1A + 2
                i2A = i2A + 2
                j2 = j2 + 1
                inc = inc + 1

            Next
        Next
    End Sub

    Public Sub capturext()
        ' Only runs once the measuring tool is active; each call discards capturex2 and refills it
        ' from scratch.
        If mesureok = True Then
            capturex2.Close()
            capturex2 = New Shapefile
            capturex2.CreateNewWithShapeID("", MapWinGIS.ShpfileType.SHP_POINT)
            fldindexx = capturex2.EditAddField("X", MapWinGIS.FieldType.DOUBLE_FIELD, 12, 12)
            fldindexy = capturex2.EditAddField("Y", MapWinGIS.FieldType.DOUBLE_FIELD, 12, 12)
            Dim area As Extents
            area = New Extents
            tabact()
            If tabactif = 0 Then
                area = Principal.AxMap1.Extents
            End If
            If tabactif = 1 Then
                area = Principal.AxMap2.Extents
            End If
            If tabactif = 2 Then
                area = Principal.AxMap3.Extents
            End If
            ' shapescap receives the indices of capturex points intersecting the current extent,
            ' with zero tolerance. When none are selected the method exits, leaving capturex2
            ' empty apart from its fields.
            If Not capturex.SelectShapes(area, 0, MapWinGIS.SelectMode.INTERSECTION, shapescap) Then
                Exit Sub
            End If
            Dim anz As Long
            anz = 0
            Dim inc As Long
            Dim num As Long
            Dim v As Long

            v = UBound(shapescap)
            Dim x2 As Double
            Dim y2 As Double
            inc = 0
            For j2 = 0 To UBound(shapescap)
                Dim shp1 As Shape
                shp1 = New Shape
                Dim shp2 As MapWinGIS.Shape
                shp2 = New Shape
                Dim invShp2 As MapWinGIS.Shape
                shp2 = capturex.Shape(shapescap(j2))
                Dim pnt1 As MapWinGIS.Point
                pnt1 = New MapWinGIS.Point
                Dim cache As String
                cache = shp2.SerializeToString
                Dim linePoints() As String
                'isole le coords des points
                linePoints = Split(cache.Substring(cache.LastIndexOf(";") + 1), "|")
                pnt1.x = Double.Parse(linePoints(0))
                pnt1.y = Double.Parse(linePoints(1))
                x2 = Double.Parse(linePoints(0))
                y2 = Double.Parse(linePoints(1))
                shp1.Create(ShpfileType.SHP_POINT)
                Dim indexx As Integer
                indexx = 0
                shp1.InsertPoint(pnt1, indexx)
                ' inc restarts at 0 for each call, so capturex2 indices follow the order of
                ' shapescap.
                capturex2.EditInsertShape(shp1, inc)
                capturex2.EditCellValue(fldindexx, inc, x2)
                capturex2.EditCellValue(fldindexy, inc, y2)
                inc = inc + 1
            Next
        End If
    End Sub
End Module
