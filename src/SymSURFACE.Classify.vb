' Classifies the active shapefile's features on one numeric field, using the field chosen in
' ComboBox1, the method at ComboBox2's index (0 to 8) and the class count in ComboBox3, all in one
' click handler. The handler first skips layers it will not classify and refuses class counts that
' are not below the shape count. It then computes the field's minimum, maximum, sum, mean, median,
' range and population standard deviation. Each method fills activshapefile.Categories with one
' filter expression per class, applies them and relabels each class as an interval such as "[4 ;
' 6[". A graduated colour scheme, per-class shape counts in DataGridView1 and a redraw of the
' active map and legend follow. The fill and outline check boxes are applied on every path except
' the two early exits.
Imports MapWinGIS

Partial Class SymSURFACE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole classification for one click. min, max, somme, moyenne, médiane, étendue,
    ''' compte, Et and nbclasse are assigned here without a local declaration, so after the click
    ''' they keep the figures of the field last classified for any other code of the class that
    ''' reads them. The order is fixed: filter the layer, validate the counts, clear old categories,
    ''' compute the statistics, build and apply categories, colour them, fill the grid, then redraw.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim tot As String = PathPROJET & "\Image_" ' Le n° de la première image de la pile

        ' Bool marks a layer whose file path contains tot, the project folder followed by
        ' "\Image_". Such a layer is classified even when its name matches none of the grid
        ' suffixes tested below.
        Dim Bool As Boolean
        ' InStr returns the 1-based position of tot inside the file name, or 0 when it is absent.
        ' For example, a layer Image_3.shp stored directly in the project folder gives a position
        ' above 0 and so sets Bool to True.
        If InStr(activshapefile.Filename, tot) <> 0 Then
            Bool = True ' Pour images raster
        Else
            Bool = False
        End If

        ' tabactif is tested right after this call. Its values 0, 1 and 2 also choose which of the
        ' AxMap1/Legend1, AxMap2/Legend2 or AxMap3/Legend3 pairs is refreshed at the end of the
        ' handler.
        tabact()

        ' The layer filter below runs only when tabactif is 0. For any other value, classification
        ' goes ahead whatever the layer's file name is.
        If tabactif = 0 Then
            ' The "FR" branch and the other branch differ only in the file suffixes they accept.
            ' With Interfacex at 2 or 3, a layer goes on to classification only if its name ends
            ' with a grid suffix or Bool is True. Any other layer jumps to patteraster, which sets
            ' fill and outline visibility and redraws but leaves categories and grid untouched.
            If LN = "FR" Then
                ' "Grille_G.shp" has 12 characters and "_IL.shp" has 7, which is why Right takes
                ' those lengths. A layer named roads.shp under Interfacex 2 therefore jumps, while
                ' zone_IL.shp is classified.
                If ((Interfacex = 2) Or (Interfacex = 3)) AndAlso (Strings.Right(activshapefile.Filename, 12) <> "Grille_G.shp" And Strings.Right(activshapefile.Filename, 7) <> "_IL.shp" And Bool = False) Then
                    GoTo patteraster
                End If
            Else
                ' This is the same test with "Grid_G.shp" (10 characters) and "_BG.shp" (7
                ' characters) as the accepted endings.
                If ((Interfacex = 2) Or (Interfacex = 3)) AndAlso (Strings.Right(activshapefile.Filename, 10) <> "Grid_G.shp" And Strings.Right(activshapefile.Filename, 7) <> "_BG.shp" And Bool = False) Then
                    GoTo patteraster
                End If
            End If
        End If

        ' A class count must be strictly below the number of shapes: 12 shapes allow at most 11
        ' classes, and 5 shapes with 5 classes are refused. With no class selected, CInt of
        ' Nothing is 0, so the test passes unless the layer has no shapes, and the missing choice
        ' is reported by the selection check further down.
        If LN = "FR" Then
            If activshapefile.NumShapes <= CInt(ComboBox3.SelectedItem) Then
                MsgBox("Nombre de classes trop important")
                ' Exit Sub returns before any category, label or grid is touched, and before the
                ' visibility check boxes are applied.
                Exit Sub
            End If

        Else
            ' This is the same rule as the French branch with the message in English, and it also
            ' leaves the layer unchanged.
            If activshapefile.NumShapes <= CInt(ComboBox3.SelectedItem) Then
                MsgBox("Too many classes")
                Exit Sub
            End If
        End If

        ' All three combo boxes need a selection. Otherwise the Else branch at the end shows a
        ' message, and control still falls through to patteraster, so the visibility check boxes
        ' and the redraw run anyway.
        If ComboBox1.SelectedIndex <> -1 And ComboBox2.SelectedIndex <> -1 And ComboBox3.SelectedIndex <> -1 Then
            ' The fill type on the layer's default drawing options is reset to standard before the
            ' categories are rebuilt.
            activshapefile.DefaultDrawingOptions.FillType = tkFillType.ftStandard
            ' The categories generated here on field 0 with five natural-breaks classes are
            ' cleared on the very next line. The list is therefore empty when the method code
            ' runs.
            activshapefile.Categories.Generate(0, tkClassificationType.ctNaturalBreaks, 5)
            ' An empty list is required by methods 2 to 5 and 7: they call Add and then address
            ' the category just added as Item(0), Item(1) and so on, which matches only when
            ' counting starts from an empty list.
            activshapefile.Categories.Clear()
            ' The grid rows and both warning labels are emptied so that rows or warnings from the
            ' previous click don't mix with this one. Label10 is cleared only here, while each
            ' method clears Label9 again.
            DataGridView1.Rows.Clear()
            DataGridView1.Refresh()
            Label9.Text = ""
            Label10.Text = ""

            Dim champ As String = ComboBox1.SelectedItem
            Dim ind As Integer

            ' This loop finds the index of the field whose name equals the chosen item. If no name
            ' matches, ind keeps its initial 0. ind then drives Generate, CellValue and Sort.
            For i = 0 To activshapefile.NumFields
                If activshapefile.Field(i).Name = champ Then
                    ind = i
                    Exit For
                End If
            Next i

            ' sha is the field name as the shapefile stores it. It is wrapped in brackets to build
            ' expressions such as "[sha]>=2 AND [sha]<4", and later removed from those same
            ' expressions so that only the numbers remain.
            Dim sha As String = activshapefile.Field(ind).Name

            ' The selected text passes through CSng and CInt, so "5" gives 5. Methods 0, 1, 6 and
            ' 8 use nbclasse, while methods 2 to 5 read ComboBox3 again after clamping it.
            nbclasse = CInt(CSng(ComboBox3.SelectedItem))

            ' A second Clear also removes anything added since the one above, so the statistics
            ' and the methods start from an empty category list.
            activshapefile.Categories.Clear()

            activshapefile.Sort(ind, True)

            ' The sentinels ±10^18 make the first value read replace both min and max.
            min = 10 ^ 18
            max = -1 * (10 ^ 18)
            somme = 0


            Dim composit As Boolean

            ' composit is True for an even shape count and False for an odd one. For 8 shapes, 8/2
            ' - Int(8/2) = 0 gives True; for 7 shapes, 3.5 - 3 = 0.5 > 0 gives False. It chooses
            ' between the two median formulas below.
            If activshapefile.NumShapes / 2 - Int(activshapefile.NumShapes / 2) > 0 Then
                composit = False
            Else
                composit = True
            End If

            ' One pass gives min, max and somme. With the example values 2, 4, 4, 4, 5, 5, 7, 9,
            ' used in several comments below, it yields min = 2, max = 9 and somme = 40.
            For i = 0 To activshapefile.NumShapes - 1

                If activshapefile.CellValue(ind, i) < min Then min = activshapefile.CellValue(ind, i)
                If activshapefile.CellValue(ind, i) > max Then max = activshapefile.CellValue(ind, i)

                somme = somme + activshapefile.CellValue(ind, i)
            Next i


            Dim val() As Double
            ' val and valo have indices 0 to NumShapes + 1. valo holds the raw values from index
            ' 0, and val receives them in ascending order from index 1, so val(k) is the k-th
            ' smallest value.
            ReDim val(activshapefile.NumShapes + 1)

            Dim valo() As Double
            ReDim valo(activshapefile.NumShapes + 1)


            ' valo is a working copy of the field values, which the sort below overwrites slot by
            ' slot without touching the shapefile.
            For j = 0 To activshapefile.NumShapes - 1
                valo(j) = activshapefile.CellValue(ind, j)
            Next j

            ' This is a selection sort. Each pass finds the smallest value left in valo, stores it
            ' in val(ee) and sets its slot to 10^18 so it is not picked again. For 7, 3, 9, 3 the
            ' passes give val(1) = 3, val(2) = 3, val(3) = 7 and val(4) = 9. With <=, the last of
            ' equal values is taken, which does not change the order. The cost is NumShapes
            ' squared comparisons.
            For ee = 1 To activshapefile.NumShapes

                Dim mini As Double = 10 ^ 18
                Dim ita As Integer

                For k = 0 To activshapefile.NumShapes - 1

                    If valo(k) <= mini Then
                        mini = valo(k)
                        ita = k
                    End If
                Next k

                val(ee) = mini
                valo(ita) = 10 ^ 18

            Next ee

            If composit = False Then
                ' For an odd count the median is the middle element val((N + 1) / 2). For 3, 7, 9
                ' (N = 3) that is val(2) = 7.
                médiane = val((activshapefile.NumShapes + 1) / 2)
            Else
                ' For an even count the median is the mean of the two middle elements. For the
                ' eight example values it is (val(4) + val(5)) / 2 = (4 + 5) / 2 = 4.5.
                médiane = (val(activshapefile.NumShapes / 2) + val(activshapefile.NumShapes / 2 + 1)) / 2
            End If

            étendue = max - min
            ' moyenne is the arithmetic mean, 40 / 8 = 5 for the example. The range set just above
            ' is 9 - 2 = 7. compte keeps the shape count and is the divisor of the variance.
            moyenne = somme / activshapefile.NumShapes
            compte = activshapefile.NumShapes

            Dim val2 As Double
            Dim somme2 As Double = 0

            ' A second pass sums squared deviations from the mean. For the example: 9 + 3 × 1 + 2
            ' × 0 + 4 + 16 = 32.
            For i = 0 To activshapefile.NumShapes - 1
                val2 = activshapefile.CellValue(ind, i)
                somme2 = somme2 + ((val2 - moyenne) * (val2 - moyenne))
            Next i

            ' Dividing by compte, N rather than N - 1, gives the population variance: 32 / 8 = 4,
            ' and its square root Et = 2. Methods 2 to 5 place their class limits at multiples of
            ' Et or Et / 2.
            Dim variance As Double = somme2 / (compte)
            Et = Math.Sqrt(variance)

            ' The linear gradient fill type is set on the default drawing options before any
            ' method runs, so every method shares it.
            activshapefile.DefaultDrawingOptions.FillGradientType = tkGradientType.gtLinear

            'LE SYSTEME CONTINUE :

            If ComboBox2.SelectedIndex = 0 Then

                ' Method 0 delegates the limits to the library's equal-count classification on
                ' field ind with nbclasse classes. Only the last-category merge and the labels are
                ' handled here.
                Label9.Text = ""

                activshapefile.Categories.Generate(ind, tkClassificationType.ctEqualCount, nbclasse)

                ' nbeclasse records how many categories Generate returned. The block below handles
                ' the case where that is more than nbclasse.
                Dim nbeclasse As Integer = activshapefile.Categories.Count

                ' Only the last two categories are merged, so one surplus category is absorbed.
                ' The lower-bound half of the second-to-last expression is joined to the
                ' upper-bound half of the last. For example, "[F] >= 5 AND [F] < 8" and "[F] >= 8
                ' AND [F] <= 9" become "[F] >= 5 AND [F] <= 9".
                If activshapefile.Categories.Count > nbclasse Then

                    Dim Var As String = activshapefile.Categories.Item(activshapefile.Categories.Count - 2).Expression

                    Dim Va As String = activshapefile.Categories.Item(activshapefile.Categories.Count - 1).Expression

                    ' Splitting on " AND " gives the lower-bound part at index 0 and the
                    ' upper-bound part at index 1 of each expression. The merge reads only Tab(0)
                    ' and Tab2(1).
                    Dim Tab() As String = Split(Var, " AND ")
                    Dim Tab2() As String = Split(Va, " AND ")

                    Dim VarD As String
                    VarD = Tab(0) & " AND " & Tab2(1)
                    ' The surviving category gets the merged text as both expression and name. The
                    ' name is rewritten into an interval label by the loop below, and the last
                    ' category is then dropped.
                    activshapefile.Categories.Item(activshapefile.Categories.Count - 2).Expression = VarD
                    activshapefile.Categories.Item(activshapefile.Categories.Count - 2).Name = VarD
                    activshapefile.Categories.Remove(activshapefile.Categories.Count - 1)
                End If

                ' The expressions are applied after the merge, so the shape-to-category assignment
                ' uses the final list.
                activshapefile.Categories.ApplyExpressions()

                Dim var2 As String
                ' Corr2 gathers the numbers found in one category's expression. Only the first two
                ' slots are read, as the label's bounds.
                Dim Corr2(50) As Double
                Dim ite2 As Double = 0

                ' Each expression is stripped to its bare numbers. For "[POP]>=2 AND [POP]<=9":
                ' removing the brackets gives "POP>=2 AND POP<=9"; removing ">=" gives "POP2 AND
                ' POP<=9"; removing "<" turns "<=" into "=". Removing sha then gives "2 AND =9",
                ' removing "AND" and "=" gives "2  9", and decimal points become commas.
                For ee = 0 To (activshapefile.Categories.Count - 1)
                    var2 = activshapefile.Categories.Item(ee).Expression.ToString
                    var2 = Replace(var2, "[", "")
                    var2 = Replace(var2, "]", "")
                    var2 = Replace(var2, ">=", "")
                    var2 = Replace(var2, "<", "")
                    ' sha is removed only after the brackets are gone and ">=" has been cut. This
                    ' leaves tokens like "POP2" fused, so removing the field name frees the
                    ' number.
                    var2 = Replace(var2, sha, "")
                    var2 = Replace(var2, "<=", "")
                    var2 = Replace(var2, "AND", "")
                    var2 = Replace(var2, "=", "")
                    var2 = Replace(var2, ".", ",")
                    ' The stripped text is stored in Name only so that the next line can split it.
                    ' Name is overwritten with the final label at the end of the iteration.
                    activshapefile.Categories.Item(ee).Name = var2

                    ' Splitting on single spaces leaves empty strings where two spaces met around
                    ' the removed AND. IsNumeric rejects them, so only the two bounds reach Corr2.
                    Dim Tab() As String = Split(activshapefile.Categories.Item(ee).Name.ToString, " ")
                    Dim ParcoursTableau As Integer

                    ' ite2 restarts at 0 for every category, so Corr2(0) and Corr2(1) always
                    ' receive this category's lower and upper bounds, in expression order.
                    ite2 = 0

                    For ParcoursTableau = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(ParcoursTableau)
                        If IsNumeric(Tab(ParcoursTableau)) Then
                            ' The comma is turned back into a point and the value is parsed with
                            ' the invariant culture, then rounded to two decimals. For example,
                            ' "10,456" becomes 10.456 and then 10.46.
                            Corr2(ite2) = Math.Round(Double.Parse(Tab(ParcoursTableau).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite2 = ite2 + 1
                        End If
                    Next

                    ' Every class except the last gets a half-open label "[a ; b[", matching the <
                    ' in its expression. The last gets "[a ; b]" because its expression ends with
                    ' <=. This gives, for instance, [2 ; 4[, [4 ; 6[, [6 ; 9]. Numbers are written
                    ' in the current culture's format.
                    If ee < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(ee).Name = "[" & Corr2(0).ToString & " ; " & Corr2(1) & "["
                    Else
                        activshapefile.Categories.Item(ee).Name = "[" & Corr2(0).ToString & " ; " & Corr2(1) & "]"
                    End If

                Next

                ' vardiscret() is called after the categories of methods 0 to 7 are built and
                ' labelled. The manual mode 8 does not call it.
                vardiscret()

            End If

            If ComboBox2.SelectedIndex = 1 Then
                Label9.Text = ""
                ' Method 1 delegates to the library's equal-interval classification. Unlike method
                ' 0, it has no surplus-category merge, so the category count is whatever Generate
                ' returns.
                activshapefile.Categories.Generate(ind, tkClassificationType.ctEqualIntervals, nbclasse)

                Dim var As String

                Dim Corr(50) As Double


                Dim ite As Integer = 0

                Dim nbei As Long = activshapefile.Categories.Count

                ' This is the same number-stripping loop as method 0. An expression like
                ' "[POP]>=-1.5 AND [POP]<3" becomes "-1,5  3" and then the label "[-1.5 ; 3["; the
                ' minus sign survives because no Replace targets it.
                For i = 0 To (activshapefile.Categories.Count - 1)
                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")

                    activshapefile.Categories.Item(i).Name = var

                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ' ite restarts per category, so each label takes its own first two numeric
                    ' tokens, the lower bound then the upper bound.
                    ite = 0

                    Dim PT As Integer
                    For PT = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PT)
                        If IsNumeric(Tab(PT)) Then
                            Corr(ite) = Math.Round(Double.Parse(Tab(PT).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    ' The closing bracket faces inward on all but the last class, matching the <
                    ' of those expressions and the <= max that ends the last one.
                    If i < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next

                ' The categories here are applied later, by the ApplyExpressions that follows all
                ' methods, before colours and counts are computed.
                vardiscret()

            End If

            ' Method 2 puts the n - 1 limits one Et apart and symmetric about moyenne. For an even
            ' class count the mean itself is a limit; for an odd count it falls inside the middle
            ' class.
            If ComboBox2.SelectedIndex = 2 Then

                Label9.Text = ""
                ' A graduated scheme is applied here before any category exists. The scheme is
                ' applied again once the categories are built, near the end of the handler.
                activshapefile.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeGraduated, scheme)

                ' Only 3 to 8 classes have a block below, so 9 to 12 are lowered to 8. The combo
                ' box then shows the value actually used, while nbclasse keeps the value read
                ' earlier.
                If ComboBox3.SelectedItem = "9" Or ComboBox3.SelectedItem = "10" Or ComboBox3.SelectedItem = "11" Or ComboBox3.SelectedItem = "12" Then
                    ComboBox3.SelectedItem = "8"
                End If

                ' 1 or 2 classes are raised to 3, the smallest count with its own block.
                If ComboBox3.SelectedItem = "1" Or ComboBox3.SelectedItem = "2" Then
                    ComboBox3.SelectedItem = "3"
                End If


                If ComboBox3.SelectedItem = "3" Then

                    ' The two limits are moyenne ∓ 0.5·Et. With the example (mean 5, Et 2) they
                    ' are 4 and 6, giving [2,4), [4,6) and [6,9], holding 1, 5 and 2 shapes.
                    Dim limi As Double = moyenne - 0.5 * Et
                    Dim limi2 As Double = moyenne + 0.5 * Et

                    ' Rounding to 7 decimals keeps long binary fractions out of the expression
                    ' text. For example, 5 - 0.5 × 1.4142135623 becomes 4.2928932.
                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)

                    ' Only two checks are needed for three classes. The mean lies between min and
                    ' max, so the lower limit can only fall below min and the upper limit only
                    ' above max.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' When limi2 becomes max + 1, the third expression reads ">= max + 1 AND
                        ' <= max" and matches nothing. The maximum itself then falls in the second
                        ' class through "< max + 1", and Label10 reports it.
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' These are the same clamps as in the French branch, with English warnings
                        ' in the same labels.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The expressions tile [min, max]. Each lower bound repeats the previous upper
                    ' bound with >= on the left and < on the right, and the last class closes with
                    ' <= max. The clamps keep the limits in ascending order, so every field value
                    ' matches exactly one class.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    ' Add creates the category and Item(0) then addresses it directly. This pairs
                    ' the right index with the right category only because the list was emptied
                    ' before the method ran.
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    ' The middle class runs from limi to limi2, both already clamped and rounded,
                    ' so its text carries at most seven decimals.
                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    ' The last class closes with <= max so that the largest value is included
                    ' rather than left without a class.
                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    ' The three expressions are applied here, and again after all methods, so the
                    ' counts further down see the final assignment.
                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "4" Then

                    ' The limits are moyenne - Et, moyenne and moyenne + Et: 3, 5 and 7 for the
                    ' example. The classes [2,3), [3,5), [5,7) and [7,9] receive 1, 3, 2 and 2
                    ' shapes.
                    Dim limi As Double = moyenne - 1 * Et
                    Dim limi2 As Double = moyenne
                    Dim limi3 As Double = moyenne + 1 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)

                    ' Each of the three limits is tested against both ends in turn. If several
                    ' fall below min they all become min, leaving empty classes [min, min) before
                    ' the first populated one.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' Limits above max become max + 1. Any class that starts there matches no
                        ' value, and the warning shows in Label10.
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the same six checks. Keep it in step with
                        ' the French one when changing a clamp.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The first class starts at min rather than at a computed limit, so values
                    ' below mean - Et are always included.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    ' The fourth class closes with <= max. After a clamp to max + 1 it becomes an
                    ' empty range.
                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "5" Then

                    ' The limits are moyenne ∓ 1.5·Et and ∓ 0.5·Et: 2, 4, 6 and 8 for the example.
                    ' limi equals min, and 2 < 2 is false, so no warning appears. The first class
                    ' [2,2) is empty, and the counts are 0, 1, 5, 1, 1.
                    Dim limi As Double = moyenne - 1.5 * Et
                    Dim limi2 As Double = moyenne - 0.5 * Et
                    Dim limi3 As Double = moyenne + 0.5 * Et
                    Dim limi4 As Double = moyenne + 1.5 * Et

                    ' All four limits are rounded before the clamps, so a clamp compares the same
                    ' value that will be written into the expression.
                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)

                    ' Four limits each get a low and a high check. Label9 or Label10 keeps its
                    ' message even if several limits trip it.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' A limit above max is set to max + 1, not max, so "< limit" in the
                        ' preceding class still takes the maximum value.
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the eight clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The five expressions follow the pattern min, limi, limi2, limi3, limi4, max,
                    ' each class sharing its lower bound with the previous upper bound.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    ' The closing class uses <= max, covering the top of the data range.
                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "6" Then

                    ' The limits are mean ∓ 2·Et, ∓ Et and the mean: 1, 3, 5, 7 and 9 for the
                    ' example. 1 < 2, so limi becomes 2 and Label9 warns. limi5 = 9 is not above
                    ' max, so the last class is [9,9] and holds the 9. The counts are 0, 1, 3, 2,
                    ' 1, 1.
                    Dim limi As Double = moyenne - 2 * Et
                    Dim limi2 As Double = moyenne - 1 * Et
                    Dim limi3 As Double = moyenne
                    Dim limi4 As Double = moyenne + 1 * Et
                    Dim limi5 As Double = moyenne + 2 * Et

                    ' limi3 is the mean itself, so rounding only trims its decimals. It is the
                    ' middle limit of the six classes.
                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)

                    ' There are five limits, each tested against min and then max. Since the mean
                    ' lies within the data, the negative-side limits can only drop below min and
                    ' the positive-side ones only rise above max.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' A limit raised to max + 1 makes its following class empty while keeping
                        ' the expressions in ascending order.
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the ten clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' Category indices 0 to 5 are assigned in the same order the categories are
                    ' added.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    ' The sixth class ends with <= max. With the example it is [9,9] and holds
                    ' exactly the maximum.
                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "7" Then

                    ' The limits are mean ∓ 0.5, 1.5 and 2.5·Et: 0, 2, 4, 6, 8 and 10. 0 becomes 2
                    ' with a warning; 2 is kept; 10 > 9 becomes max + 1 = 10 with a warning. The
                    ' classes are [2,2), [2,2), [2,4), [4,6), [6,8), [8,10) and [10,9], and the 9
                    ' falls in the sixth.
                    Dim limi As Double = moyenne - 2.5 * Et
                    Dim limi2 As Double = moyenne - 1.5 * Et
                    Dim limi3 As Double = moyenne - 0.5 * Et
                    Dim limi4 As Double = moyenne + 0.5 * Et
                    Dim limi5 As Double = moyenne + 1.5 * Et
                    Dim limi6 As Double = moyenne + 2.5 * Et

                    ' Rounding keeps the expression text short before the clamps.
                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)

                    ' Six limits give twelve checks per language. Each clamp is independent, so
                    ' the order of the checks does not change the result.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' Upper clamps set the limit to max + 1. In the example, limi6 = 10 is
                        ' already max + 1, but Label10 still shows the warning because 10 > 9.
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the twelve clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The seven expressions chain min, limi to limi6, and max, each class sharing
                    ' its lower bound with the previous upper bound.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    ' The seventh class closes with <= max. In the example it reads [10,9] and is
                    ' empty.
                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "8" Then

                    ' The limits run every Et from mean - 3·Et to mean + 3·Et: -1, 1, 3, 5, 7, 9
                    ' and 11 for the example. The first two are raised to 2 and the last is
                    ' lowered to 10. The classes are [2,2), [2,2), [2,3), [3,5), [5,7), [7,9),
                    ' [9,10) and [10,9].
                    Dim limi As Double = moyenne - 3 * Et
                    Dim limi2 As Double = moyenne - 2 * Et
                    Dim limi3 As Double = moyenne - 1 * Et
                    Dim limi4 As Double = moyenne
                    Dim limi5 As Double = moyenne + 1 * Et
                    Dim limi6 As Double = moyenne + 2 * Et
                    Dim limi7 As Double = moyenne + 3 * Et

                    ' All seven limits are rounded to seven decimals before any clamp is applied.
                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)
                    limi7 = Math.Round(limi7, 7)

                    ' There are seven limits, each tested against min and max. Eight classes is
                    ' the largest count methods 2 to 5 can build, because of the combo box clamp
                    ' above.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' Upper clamps to max + 1 leave the matching higher classes empty while
                        ' still covering the maximum through the < of the class below.
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the fourteen clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The eight categories are added and addressed as Item(0) to Item(7), with the
                    ' first starting at min.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<" & limi7.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    ' The last class closes with <= max.
                    Dim varg8 As String = "[" & sha & "]" & ">=" & limi7.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg8)
                    activshapefile.Categories.Item(7).Name = varg8
                    activshapefile.Categories.Item(7).Expression = varg8

                    activshapefile.Categories.ApplyExpressions()

                End If

                ' This labelling loop serves every class count of method 2, since it runs after
                ' whichever block was taken.
                Dim var As String

                Dim Corr(50) As Double

                Dim ite As Integer = 0
                For i = 0 To (activshapefile.Categories.Count - 1)
                    ' The expressions here were built in this method as "[sha]>=a AND [sha]<b",
                    ' with no spaces around the operators. That is why removing the operators
                    ' fuses the numbers to the field name until sha itself is removed.
                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")

                    activshapefile.Categories.Item(i).Name = var

                    ' After stripping, a typical name is "4  6": splitting on spaces yields "4",
                    ' "" and "6", and only the two numbers pass IsNumeric.
                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ite = 0

                    Dim PT As Integer

                    For PT = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PT)
                        If IsNumeric(Tab(PT)) Then
                            ' The round trip from comma back to point, with invariant parsing,
                            ' keeps the parsed value the same whatever the machine's decimal
                            ' separator is.
                            Corr(ite) = Math.Round(Double.Parse(Tab(PT).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    If i < (activshapefile.Categories.Count - 1) Then
                        ' With the example's 4-class result, the labels read [2 ; 3[, [3 ; 5[, [5
                        ' ; 7[ and [7 ; 9].
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next

                ' vardiscret() runs once after method 2's labels are final.
                vardiscret()

            End If

            ' Method 3 has the same layout as method 2, but every limit uses Et2 = Et / 2. The
            ' limits are therefore twice as close to the mean: with Et = 2 they are 1 apart.
            If ComboBox2.SelectedIndex = 3 Then

                Label9.Text = ""

                ' This is the same class-count clamp as method 2: 9 to 12 become 8, and 1 or 2
                ' become 3.
                If ComboBox3.SelectedItem = "9" Or ComboBox3.SelectedItem = "10" Or ComboBox3.SelectedItem = "11" Or ComboBox3.SelectedItem = "12" Then
                    ComboBox3.SelectedItem = "8"
                End If

                If ComboBox3.SelectedItem = "1" Or ComboBox3.SelectedItem = "2" Then
                    ComboBox3.SelectedItem = "3"
                End If

                ' Et2 is computed once per click from the Et of the current field.
                Dim Et2 As Double = Et / 2

                If ComboBox3.SelectedItem = "3" Then

                    ' The limits are 4.5 and 5.5 for the example, giving [2,4.5), [4.5,5.5) and
                    ' [5.5,9] with 4, 2 and 2 shapes.
                    Dim limi As Double = moyenne - 0.5 * Et2
                    Dim limi2 As Double = moyenne + 0.5 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)

                    ' As in method 2, the lower limit can only fall below min and the upper only
                    ' above max, so two checks suffice.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If

                        ' An upper limit past max becomes max + 1, leaving the last class empty
                        ' and the maximum in the middle one.
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If

                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The three expressions chain min, limi, limi2 and max, with <= only on the
                    ' last.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    ' The expressions are applied here for the three-class case.
                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "4" Then

                    ' The limits are 4, 5 and 6 for the example: [2,4), [4,5), [5,6) and [6,9]
                    ' with 1, 3, 2 and 2 shapes.
                    Dim limi As Double = moyenne - 1 * Et2
                    Dim limi2 As Double = moyenne
                    Dim limi3 As Double = moyenne + 1 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)

                    ' Each of the three limits is checked against both ends. With half-width
                    ' steps, clamps happen only when the data are narrower than about 1.5 Et2 on a
                    ' side.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the six clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The four expressions use the same tiling rule as method 2.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    ' The closing class uses <= max.
                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "5" Then

                    ' The limits are 3.5, 4.5, 5.5 and 6.5: counts 1, 3, 2, 0, 2. [5.5,6.5) is
                    ' empty because no example value lies between 5 and 7.
                    Dim limi As Double = moyenne - 1.5 * Et2
                    Dim limi2 As Double = moyenne - 0.5 * Et2
                    Dim limi3 As Double = moyenne + 0.5 * Et2
                    Dim limi4 As Double = moyenne + 1.5 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)

                    ' There are four limits, each tested against min and max.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The five expressions are added in order from min upward.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    ' The last class closes with <= max.
                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "6" Then

                    ' The limits are 3, 4, 5, 6 and 7 for the example, and none clamps. The counts
                    ' are 1, 0, 3, 2, 0, 2: [3,4) and [6,7) contain no example value.
                    Dim limi As Double = moyenne - 2 * Et2
                    Dim limi2 As Double = moyenne - 1 * Et2
                    Dim limi3 As Double = moyenne
                    Dim limi4 As Double = moyenne + 1 * Et2
                    Dim limi5 As Double = moyenne + 2 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)

                    ' There are five limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The six expressions tile [min, max] in the same way as the other blocks.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    ' The sixth class closes with <= max.
                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    activshapefile.Categories.ApplyExpressions()
                End If

                If ComboBox3.SelectedItem = "7" Then

                    ' The limits are 2.5, 3.5, 4.5, 5.5, 6.5 and 7.5, with no clamp. The counts
                    ' are 1, 0, 3, 2, 0, 1, 1, so each of 7 and 9 sits alone in a class.
                    Dim limi As Double = moyenne - 2.5 * Et2
                    Dim limi2 As Double = moyenne - 1.5 * Et2
                    Dim limi3 As Double = moyenne - 0.5 * Et2
                    Dim limi4 As Double = moyenne + 0.5 * Et2
                    Dim limi5 As Double = moyenne + 1.5 * Et2
                    Dim limi6 As Double = moyenne + 2.5 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)

                    ' There are six limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The seven expressions are added from min upward.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    ' The last class closes with <= max.
                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "8" Then

                    ' The limits are 2 to 8 in steps of 1. limi equals min and is kept without a
                    ' warning, so the first class [2,2) is empty. The counts are 0, 1, 0, 3, 2, 0,
                    ' 1, 1.
                    Dim limi As Double = moyenne - 3 * Et2
                    Dim limi2 As Double = moyenne - 2 * Et2
                    Dim limi3 As Double = moyenne - 1 * Et2
                    Dim limi4 As Double = moyenne
                    Dim limi5 As Double = moyenne + 1 * Et2
                    Dim limi6 As Double = moyenne + 2 * Et2
                    Dim limi7 As Double = moyenne + 3 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)
                    limi7 = Math.Round(limi7, 7)

                    ' There are seven limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The eight expressions run from min to max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<" & limi7.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    ' The last class closes with <= max.
                    Dim varg8 As String = "[" & sha & "]" & ">=" & limi7.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg8)
                    activshapefile.Categories.Item(7).Name = varg8
                    activshapefile.Categories.Item(7).Expression = varg8

                    activshapefile.Categories.ApplyExpressions()

                End If

                ' This labelling loop is shared by all class counts of method 3.
                Dim var As String
                Dim Corr(50) As Double
                Dim ite As Integer = 0

                For i = 0 To (activshapefile.Categories.Count - 1)

                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")
                    activshapefile.Categories.Item(i).Name = var

                    ' The label tokens come from the expressions built just above, so each yields
                    ' exactly two numbers after stripping.
                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ite = 0

                    Dim PT As Integer
                    For PT = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PT)
                        If IsNumeric(Tab(PT)) Then
                            ' The two-decimal rounding applies only to the label; the expressions
                            ' keep their seven-decimal limits.
                            Corr(ite) = Math.Round(Double.Parse(Tab(PT).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    ' With the 3-class example, the labels read [2 ; 4.5[, [4.5 ; 5.5[ and [5.5 ;
                    ' 9].
                    If i < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next

                ' vardiscret() runs once after method 3's labels are final.
                vardiscret()

            End If

            ' Method 4 uses the multiples of Et from method 2 but centres them on 0 instead of
            ' moyenne. For data entirely on one side of 0, most limits are clamped. The examples
            ' below use -3, -1, 0, 1, 3 (mean 0, Et 2, min -3, max 3).
            If ComboBox2.SelectedIndex = 4 Then

                Label9.Text = ""

                ' As in method 2, the scheme applied here is applied again after the categories
                ' exist.
                activshapefile.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeGraduated, scheme)


                ' This is the same clamp of the class count to the range 3 to 8.
                If ComboBox3.SelectedItem = "9" Or ComboBox3.SelectedItem = "10" Or ComboBox3.SelectedItem = "11" Or ComboBox3.SelectedItem = "12" Then
                    ComboBox3.SelectedItem = "8"
                End If

                If ComboBox3.SelectedItem = "1" Or ComboBox3.SelectedItem = "2" Then
                    ComboBox3.SelectedItem = "3"
                End If


                If ComboBox3.SelectedItem = "3" Then

                    ' The limits are -Et/2 and +Et/2: -1 and 1, giving [-3,-1), [-1,1) and [1,3]
                    ' with 1, 2 and 2 shapes. With all-positive data such as min 2, -1 is raised
                    ' to 2 and the first class is empty.
                    Dim limi As Double = 0 - 0.5 * Et
                    Dim limi2 As Double = 0 + 0.5 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)

                    ' Around 0, a lower limit can exceed max only if max is negative, and that
                    ' case is not tested here; only the two checks below run.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' A positive upper limit beyond max becomes max + 1, emptying the last
                        ' class.
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The three expressions chain min, limi, limi2 and max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    ' The last class closes with <= max.
                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    activshapefile.Categories.ApplyExpressions()


                End If

                If ComboBox3.SelectedItem = "4" Then

                    ' The limits are -2, 0 and 2: [-3,-2), [-2,0), [0,2) and [2,3] with 1, 1, 2
                    ' and 1 shapes. limi2 is always 0 before clamping.
                    Dim limi As Double = 0 - 1 * Et
                    Dim limi2 As Double = 0
                    Dim limi3 As Double = 0 + 1 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)

                    ' All three limits are tested against both ends, since around 0 any of them
                    ' can lie outside the data.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The four expressions tile [min, max] in the order of the limits.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    ' The closing class uses <= max.
                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "5" Then

                    ' The limits are -3, -1, 1 and 3. None clamps (-3 < -3 and 3 > 3 are false).
                    ' The classes are [-3,-3), [-3,-1), [-1,1), [1,3) and [3,3], and the edge
                    ' classes hold 0 and 1 shapes.
                    Dim limi As Double = 0 - 1.5 * Et
                    Dim limi2 As Double = 0 - 0.5 * Et
                    Dim limi3 As Double = 0 + 0.5 * Et
                    Dim limi4 As Double = 0 + 1.5 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)

                    ' There are four limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The five expressions are added from min upward.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    ' The last class closes with <= max. In the example it is [3,3] and holds only
                    ' the 3.
                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "6" Then

                    ' The limits are -4, -2, 0, 2 and 4. -4 is raised to -3 and 4 becomes max + 1
                    ' = 4, each with a warning. The classes are [-3,-3), [-3,-2), [-2,0), [0,2),
                    ' [2,4) and [4,3], with counts 0, 1, 1, 2, 1, 0.
                    Dim limi As Double = 0 - 2 * Et
                    Dim limi2 As Double = 0 - 1 * Et
                    Dim limi3 As Double = 0
                    Dim limi4 As Double = 0 + 1 * Et
                    Dim limi5 As Double = 0 + 2 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)

                    ' There are five limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The six expressions are built in ascending order of the clamped limits.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    ' The last class closes with <= max.
                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "7" Then

                    ' The limits are ±0.5, ±1.5 and ±2.5·Et: -5, -3, -1, 1, 3 and 5. -5 becomes
                    ' -3, -3 is kept, and 5 becomes 4. This gives two empty classes at the bottom
                    ' and an empty [4,3] at the top.
                    Dim limi As Double = 0 - 2.5 * Et
                    Dim limi2 As Double = 0 - 1.5 * Et
                    Dim limi3 As Double = 0 - 0.5 * Et
                    Dim limi4 As Double = 0 + 0.5 * Et
                    Dim limi5 As Double = 0 + 1.5 * Et
                    Dim limi6 As Double = 0 + 2.5 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)

                    ' There are six limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The seven expressions chain min, the six limits and max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    ' The last class closes with <= max.
                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "8" Then

                    ' The limits are -6, -4, -2, 0, 2, 4 and 6. -6 and -4 become -3, and 4 and 6
                    ' become 4. The classes are [-3,-3), [-3,-3), [-3,-2), [-2,0), [0,2), [2,4),
                    ' [4,4) and [4,3].
                    Dim limi As Double = 0 - 3 * Et
                    Dim limi2 As Double = 0 - 2 * Et
                    Dim limi3 As Double = 0 - 1 * Et
                    Dim limi4 As Double = 0
                    Dim limi5 As Double = 0 + 1 * Et
                    Dim limi6 As Double = 0 + 2 * Et
                    Dim limi7 As Double = 0 + 3 * Et

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)
                    limi7 = Math.Round(limi7, 7)

                    ' There are seven limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The eight expressions are added and addressed as Item(0) to Item(7).
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<" & limi7.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    ' The last class closes with <= max.
                    Dim varg8 As String = "[" & sha & "]" & ">=" & limi7.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg8)
                    activshapefile.Categories.Item(7).Name = varg8
                    activshapefile.Categories.Item(7).Expression = varg8

                    activshapefile.Categories.ApplyExpressions()

                End If

                ' This labelling loop is shared by all class counts of method 4.
                Dim var As String
                Dim Corr(50) As Double
                Dim ite As Integer = 0

                For i = 0 To (activshapefile.Categories.Count - 1)

                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")
                    ' For the 4-class example, the stripped names are "-3  -2", "-2  0", "0  2"
                    ' and "2  3".
                    activshapefile.Categories.Item(i).Name = var

                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ite = 0

                    Dim PT As Integer

                    For PT = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PT)
                        If IsNumeric(Tab(PT)) Then
                            ' Negative bounds parse normally, because the minus sign survives
                            ' every Replace above.
                            Corr(ite) = Math.Round(Double.Parse(Tab(PT).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    ' The labels for that example read [-3 ; -2[, [-2 ; 0[, [0 ; 2[ and [2 ; 3].
                    If i < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next

                ' vardiscret() runs once after method 4's labels are final.
                vardiscret()

            End If

            ' Method 5 centres the limits on 0 like method 4, but steps by Et2 = Et / 2 like
            ' method 3. The examples use -3, -1, 0, 1, 3 (Et 2, so Et2 = 1).
            If ComboBox2.SelectedIndex = 5 Then

                Label9.Text = ""

                ' This is the same clamp of the class count to the range 3 to 8.
                If ComboBox3.SelectedItem = "9" Or ComboBox3.SelectedItem = "10" Or ComboBox3.SelectedItem = "11" Or ComboBox3.SelectedItem = "12" Then
                    ComboBox3.SelectedItem = "8"
                End If

                If ComboBox3.SelectedItem = "1" Or ComboBox3.SelectedItem = "2" Then
                    ComboBox3.SelectedItem = "3"
                End If

                Dim Et2 As Double = Et / 2

                If ComboBox3.SelectedItem = "3" Then

                    ' The limits are -0.5 and 0.5: [-3,-0.5), [-0.5,0.5) and [0.5,3] with 2, 1 and
                    ' 2 shapes.
                    Dim limi As Double = 0 - 0.5 * Et2
                    Dim limi2 As Double = 0 + 0.5 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)

                    ' Only the lower limit is checked against min and the upper against max, as in
                    ' the other three-class blocks.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If

                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If

                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The three expressions chain min, limi, limi2 and max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "4" Then

                    ' The limits are -1, 0 and 1: [-3,-1), [-1,0), [0,1) and [1,3] with 1, 1, 1
                    ' and 2 shapes.
                    Dim limi As Double = 0 - 1 * Et2
                    Dim limi2 As Double = 0
                    Dim limi3 As Double = 0 + 1 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)

                    ' All three limits are tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The four expressions tile [min, max], with the last one closing at <= max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "5" Then

                    ' The limits are -1.5, -0.5, 0.5 and 1.5. Each of the five example values then
                    ' sits alone in its class.
                    Dim limi As Double = 0 - 1.5 * Et2
                    Dim limi2 As Double = 0 - 0.5 * Et2
                    Dim limi3 As Double = 0 + 0.5 * Et2
                    Dim limi4 As Double = 0 + 1.5 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)

                    ' There are four limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The five expressions are added from min upward, with the last one closing at
                    ' <= max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "6" Then

                    ' The limits are -2, -1, 0, 1 and 2: the counts are 1, 0, 1, 1, 1, 1, as no
                    ' value lies in [-2,-1).
                    Dim limi As Double = 0 - 2 * Et2
                    Dim limi2 As Double = 0 - 1 * Et2
                    Dim limi3 As Double = 0
                    Dim limi4 As Double = 0 + 1 * Et2
                    Dim limi5 As Double = 0 + 2 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)

                    ' There are five limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The six expressions chain min, the limits and max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    activshapefile.Categories.ApplyExpressions()
                End If

                If ComboBox3.SelectedItem = "7" Then

                    ' The limits are ±0.5, ±1.5 and ±2.5. The counts are 1, 0, 1, 1, 1, 0, 1,
                    ' leaving [-2.5,-1.5) and [1.5,2.5) empty.
                    Dim limi As Double = 0 - 2.5 * Et2
                    Dim limi2 As Double = 0 - 1.5 * Et2
                    Dim limi3 As Double = 0 - 0.5 * Et2
                    Dim limi4 As Double = 0 + 0.5 * Et2
                    Dim limi5 As Double = 0 + 1.5 * Et2
                    Dim limi6 As Double = 0 + 2.5 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)

                    ' There are six limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The seven expressions chain min, the limits and max.
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    activshapefile.Categories.ApplyExpressions()

                End If

                If ComboBox3.SelectedItem = "8" Then

                    ' The limits are -3 to 3 in steps of 1. -3 is not below min, so it is kept
                    ' without a warning and the first class [-3,-3) is empty. The counts are 0, 1,
                    ' 0, 1, 1, 1, 0, 1.
                    Dim limi As Double = 0 - 3 * Et2
                    Dim limi2 As Double = 0 - 2 * Et2
                    Dim limi3 As Double = 0 - 1 * Et2
                    Dim limi4 As Double = 0
                    Dim limi5 As Double = 0 + 1 * Et2
                    Dim limi6 As Double = 0 + 2 * Et2
                    Dim limi7 As Double = 0 + 3 * Et2

                    limi = Math.Round(limi, 7)
                    limi2 = Math.Round(limi2, 7)
                    limi3 = Math.Round(limi3, 7)
                    limi4 = Math.Round(limi4, 7)
                    limi5 = Math.Round(limi5, 7)
                    limi6 = Math.Round(limi6, 7)
                    limi7 = Math.Round(limi7, 7)

                    ' There are seven limits, each tested against both ends.
                    If LN = "FR" Then
                        If limi < min Then
                            limi = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' This is the English copy of the clamps above.
                        If limi < min Then
                            limi = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi2 < min Then
                            limi2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi3 < min Then
                            limi3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi4 < min Then
                            limi4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi5 < min Then
                            limi5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi6 < min Then
                            limi6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi7 < min Then
                            limi7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If limi > max Then
                            limi = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi2 > max Then
                            limi2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi3 > max Then
                            limi3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi4 > max Then
                            limi4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi5 > max Then
                            limi5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi6 > max Then
                            limi6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If limi7 > max Then
                            limi7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' The eight expressions are added and addressed as Item(0) to Item(7).
                    Dim varg1 As String = "[" & sha & "]" & ">=" & min.ToString & " AND [" & sha & "]" & "<" & limi.ToString
                    activshapefile.Categories.Add(varg1)
                    activshapefile.Categories.Item(0).Name = varg1
                    activshapefile.Categories.Item(0).Expression = varg1

                    Dim varg2 As String = "[" & sha & "]" & ">=" & limi.ToString & " AND [" & sha & "]" & "<" & limi2.ToString
                    activshapefile.Categories.Add(varg2)
                    activshapefile.Categories.Item(1).Name = varg2
                    activshapefile.Categories.Item(1).Expression = varg2

                    Dim varg3 As String = "[" & sha & "]" & ">=" & limi2.ToString & " AND [" & sha & "]" & "<" & limi3.ToString
                    activshapefile.Categories.Add(varg3)
                    activshapefile.Categories.Item(2).Name = varg3
                    activshapefile.Categories.Item(2).Expression = varg3

                    Dim varg4 As String = "[" & sha & "]" & ">=" & limi3.ToString & " AND [" & sha & "]" & "<" & limi4.ToString
                    activshapefile.Categories.Add(varg4)
                    activshapefile.Categories.Item(3).Name = varg4
                    activshapefile.Categories.Item(3).Expression = varg4

                    Dim varg5 As String = "[" & sha & "]" & ">=" & limi4.ToString & " AND [" & sha & "]" & "<" & limi5.ToString
                    activshapefile.Categories.Add(varg5)
                    activshapefile.Categories.Item(4).Name = varg5
                    activshapefile.Categories.Item(4).Expression = varg5

                    Dim varg6 As String = "[" & sha & "]" & ">=" & limi5.ToString & " AND [" & sha & "]" & "<" & limi6.ToString
                    activshapefile.Categories.Add(varg6)
                    activshapefile.Categories.Item(5).Name = varg6
                    activshapefile.Categories.Item(5).Expression = varg6

                    Dim varg7 As String = "[" & sha & "]" & ">=" & limi6.ToString & " AND [" & sha & "]" & "<" & limi7.ToString
                    activshapefile.Categories.Add(varg7)
                    activshapefile.Categories.Item(6).Name = varg7
                    activshapefile.Categories.Item(6).Expression = varg7

                    ' The last class closes with <= max. In the example it is [3,3] and holds the
                    ' 3.
                    Dim varg8 As String = "[" & sha & "]" & ">=" & limi7.ToString & " AND [" & sha & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(varg8)
                    activshapefile.Categories.Item(7).Name = varg8
                    activshapefile.Categories.Item(7).Expression = varg8

                    activshapefile.Categories.ApplyExpressions()

                End If

                ' This labelling loop is shared by all class counts of method 5.
                Dim var As String
                Dim Corr(50) As Double
                Dim ite As Integer = 0

                For i = 0 To (activshapefile.Categories.Count - 1)
                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")
                    activshapefile.Categories.Item(i).Name = var

                    ' Tokens come from the "[sha]>=a AND [sha]<b" texts built above, so each
                    ' category yields exactly its two bounds.
                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ite = 0

                    Dim PT As Integer
                    For PT = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PT)
                        If IsNumeric(Tab(PT)) Then
                            Corr(ite) = Math.Round(Double.Parse(Tab(PT).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    ' The labels for the 4-class example read [-3 ; -1[, [-1 ; 0[, [0 ; 1[ and [1
                    ' ; 3].
                    If i < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next

                ' vardiscret() runs once after method 5's labels are final.
                vardiscret()

            End If

            If ComboBox2.SelectedIndex = 6 Then

                Label9.Text = ""

                ' Method 6 delegates to the library's natural-breaks classification on field ind
                ' with nbclasse classes, and then only relabels the categories.
                activshapefile.Categories.Generate(ind, tkClassificationType.ctNaturalBreaks, nbclasse)
                Dim var As String
                Dim Corr(50) As Double
                Dim ite As Integer = 0

                ' This is the same number-stripping loop as the other methods, applied to the
                ' library's own expression text.
                For i = 0 To (activshapefile.Categories.Count - 1)
                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")
                    activshapefile.Categories.Item(i).Name = var

                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ite = 0
                    Dim PR As Integer

                    For PR = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PR)
                        If IsNumeric(Tab(PR)) Then
                            Corr(ite) = Math.Round(Double.Parse(Tab(PR).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    ' The last natural-breaks class gets a closed bracket and every other class a
                    ' half-open one.
                    If i < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next

                ' vardiscret() runs once after method 6's labels are final.
                vardiscret()

            End If

            If ComboBox2.SelectedIndex = 7 Then

                ' Method 7 builds classes whose widths grow in the ratio 1 : 2 : … : n and
                ' together span exactly [min, max].
                Label9.Text = ""

                ' min and max are recomputed over the same field with the same sentinels, so they
                ' equal the values found earlier.
                min = 10 ^ 18
                max = -1 * (10 ^ 18)

                For i = 0 To (activshapefile.NumShapes - 1)

                    If activshapefile.CellValue(ind, i) < min Then min = activshapefile.CellValue(ind, i)
                    If activshapefile.CellValue(ind, i) > max Then max = activshapefile.CellValue(ind, i)
                Next i

                ' zé is the range max - min, the total width to divide among the classes.
                Dim zé As Double = max - min


                ' The class count is parsed straight from the combo box, and this method does not
                ' clamp it.
                Dim nbclass As Integer = Integer.Parse(ComboBox3.SelectedItem)
                Dim nneu As Integer = 0

                ' nneu is the triangular number 1 + 2 + … + n. For 4 classes it is 10.
                For i As Integer = 1 To nbclass
                    nneu = nneu + i
                Next

                ' ezè is the unit width. Class i has width i × ezè, so the n widths add up to nneu
                ' × ezè = zé.
                Dim ezè As Double = zé / nneu
                ' limites has indices 0 to 15, and limites(nbclass) is written, so up to 15
                ' classes fit.
                Dim limites(15) As Double

                limites(0) = min

                ' Each limit adds i unit widths to the previous one. For min 0, max 100 and 4
                ' classes: ezè = 10 and the limits are 0, 10, 30, 60, then 100. For the eight
                ' example values with 3 classes: ezè = 7/6 and the limits are 2, 3.1667, 5.5 and
                ' 9.
                For i As Integer = 1 To nbclass - 1
                    limites(i) = limites(i - 1) + i * ezè
                Next
                ' The last limit is set to max directly rather than accumulated, so rounding in
                ' the running sum cannot leave the top value outside the last class.
                limites(nbclass) = max
                Dim varg As String

                ' These limits are not rounded before they are written, so an expression can carry
                ' many decimals, such as 3.16666666666667. The number is written in the current
                ' culture's format.
                For i As Integer = 0 To nbclass - 1

                    ' Every class but the last uses < for its upper bound, and the last uses <= so
                    ' that max is included.
                    If i < nbclass - 1 Then
                        varg = "[" & sha & "]" & ">=" & limites(i) & " AND [" & sha & "]" & "<" & limites(i + 1)
                        activshapefile.Categories.Add(varg)
                        activshapefile.Categories.Item(i).Name = varg
                        activshapefile.Categories.Item(i).Expression = varg
                    Else
                        varg = "[" & sha & "]" & ">=" & limites(i) & " AND [" & sha & "]" & "<=" & limites(i + 1)
                        activshapefile.Categories.Add(varg)
                        activshapefile.Categories.Item(i).Name = varg
                        activshapefile.Categories.Item(i).Expression = varg
                    End If
                Next

                ' The categories of method 7 are applied before they are relabelled.
                activshapefile.Categories.ApplyExpressions()


                Dim var As String
                Dim Corr(50) As Double
                Dim ite As Integer = 0

                ' This is the same relabelling as elsewhere. The 3-class example gives [2 ; 3.17[,
                ' [3.17 ; 5.5[ and [5.5 ; 9].
                For i = 0 To (activshapefile.Categories.Count - 1)
                    var = activshapefile.Categories.Item(i).Expression.ToString
                    var = Replace(var, "[", "")
                    var = Replace(var, "]", "")
                    var = Replace(var, ">=", "")
                    var = Replace(var, "<", "")
                    var = Replace(var, sha, "")
                    var = Replace(var, "<=", "")
                    var = Replace(var, "AND", "")
                    var = Replace(var, "=", "")
                    var = Replace(var, ".", ",")
                    activshapefile.Categories.Item(i).Name = var

                    Dim Tab() As String = Split(activshapefile.Categories.Item(i).Name.ToString, " ")
                    ite = 0
                    Dim PR As Integer

                    For PR = 0 To (Tab.Length - 1)
                        Dim Frag As String = Tab(PR)
                        If IsNumeric(Tab(PR)) Then
                            Corr(ite) = Math.Round(Double.Parse(Tab(PR).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            ite = ite + 1
                        End If
                    Next

                    If i < (activshapefile.Categories.Count - 1) Then
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "["
                    Else
                        activshapefile.Categories.Item(i).Name = "[" & Corr(0).ToString & " ; " & Corr(1) & "]"
                    End If

                Next
                ' vardiscret() runs once after method 7's labels are final.
                vardiscret()

            End If

            ' Method 8 creates nbclasse categories whose expression is an instruction text rather
            ' than a filter, with empty names. The grid shows that text in its expression column,
            ' and the first row's cell is selected further down.
            If ComboBox2.SelectedIndex = 8 Then
                Label9.Text = ""
                ' For every class but the last, the language branch fills ajo with the instruction
                ' text. In the "FR" branch the text is in French, otherwise in English.
                For i As Integer = 0 To nbclasse - 1
                    Dim ajo As String
                    If LN = "FR" Then
                        If i < nbclasse - 1 Then
                            ajo = " [Saisir les deux bornes séparées par un espace]"
                        End If
                    Else
                        If i < nbclasse - 1 Then
                            ajo = " [Enter the two class boundaries separated by a space]"
                        End If
                    End If

                    ' Add and Item(i) refer to the same category because the list started empty.
                    ' The instruction text goes into Expression, not Name.
                    activshapefile.Categories.Add(ajo)
                    activshapefile.Categories.Item(i).Name = ""
                    activshapefile.Categories.Item(i).Expression = ajo
                Next
            End If

            ' Every method passes through this call, so the final category list is applied before
            ' colours and counts are read.
            activshapefile.Categories.ApplyExpressions()
            ' The zero pair means no colours are stored yet, so a white-to-near-black pair is
            ' created. RGB(255,255,255) is 16777215 and RGB(5,5,5) is 328965, both non-zero, so
            ' later clicks take the Else branch and reuse them.
            If cola = 0 And colb = 0 Then

                scheme.Clear()
                Dim codeR As Integer = 255
                Dim codev As Integer = 255
                Dim codeB As Integer = 255
                cola = Convert.ToUInt32(RGB(codeR, codev, codeB))
                codeR = 5
                codev = 5
                codeB = 5
                colb = Convert.ToUInt32(RGB(codeR, codev, codeB))
                ' The gradient breaks run from cola at position 0 to colb at position 1. The
                ' graduated scheme spreads the categories between them.
                scheme.AddBreak(0, cola)
                scheme.AddBreak(1, colb)

                ' memodegrad is set to 2 together with the default colours.
                memodegrad = 2
                ' Colours are applied after the categories exist, so each class gets its graduated
                ' fill.
                activshapefile.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeGraduated, scheme)

                ' tabactif is tested again after this call to pick the map and legend to redraw.
                tabact()

                If tabactif = 0 Then
                    Principal.AxMap1.Redraw()
                    Contrôle.Legend1.Refresh()
                End If
                If tabactif = 1 Then
                    Principal.AxMap2.Redraw()
                    Contrôle.Legend2.Refresh()
                End If
                If tabactif = 2 Then
                    Principal.AxMap3.Redraw()
                    Contrôle.Legend3.Refresh()
                End If
            Else
                ' The scheme is rebuilt from the stored cola and colb, so the colours chosen on
                ' earlier clicks carry over to the new classes.
                scheme.Clear()
                scheme.AddBreak(0, cola)
                ' When memodegrad is 9 to 12, colc is inserted at the midpoint, giving a
                ' three-colour gradient cola → colc → colb.
                If memodegrad = 9 Or memodegrad = 10 Or memodegrad = 11 Or memodegrad = 12 Then
                    scheme.AddBreak(0.5, colc)
                End If
                scheme.AddBreak(1, colb)
                ' The scheme is applied only after the breaks are complete, so the middle colour
                ' is included when present.
                activshapefile.Categories.ApplyColorScheme(tkColorSchemeType.ctSchemeGraduated, scheme)
                tabact()

                If tabactif = 0 Then
                    Principal.AxMap1.Redraw()
                    Contrôle.Legend1.Refresh()
                End If
                If tabactif = 1 Then
                    Principal.AxMap2.Redraw()
                    Contrôle.Legend2.Refresh()
                End If
                If tabactif = 2 Then
                    Principal.AxMap3.Redraw()
                    Contrôle.Legend3.Refresh()
                End If
            End If

            ' tt(j) will hold the number of shapes in category j. Its 1001 slots cover any
            ' category count up to 1000.
            Dim tt(1000) As Integer
            Dim p As Integer
            ' For each category, this loop scans every shape and counts those whose assigned
            ' category equals j. The cost is categories × shapes. p is reset after each category.
            For j = 0 To (activshapefile.Categories.Count - 1)
                For i = 0 To (activshapefile.NumShapes - 1)
                    If activshapefile.ShapeCategory(i) = j Then
                        p = p + 1
                    End If
                Next i
                tt(j) = p
                p = 0
            Next

            ' There is one grid row per category, in category order. Since the grid was cleared at
            ' the start, row j matches category j.
            For j = 0 To (activshapefile.Categories.Count - 1)

                Dim nom As String = activshapefile.Categories.Item(j).Name
                Dim expression As String = activshapefile.Categories.Item(j).Expression.ToString
                ' The category fill colour is a Win32 colour value (red in the low byte).
                ' ColorTranslator.FromWin32 reads it in that order, so the cell shows the same
                ' colour as the map.
                Dim couleur As Color = ColorTranslator.FromWin32(CInt(activshapefile.Categories.Item(j).DrawingOptions.FillColor))
                ' The columns are: 0 the colour swatch, 1 the interval label, 2 the expression and
                ' 3 the shape count from tt.
                DataGridView1.Rows.Add()
                DataGridView1.Rows(j).Cells(0).Style.BackColor = couleur
                DataGridView1.Rows(j).Cells(1).Value = nom
                DataGridView1.Rows(j).Cells(2).Value = expression
                DataGridView1.Rows(j).Cells(3).Value = tt(j)

            Next

            ' In manual mode the first row's expression cell is selected. The ClearSelection at
            ' the end is skipped for this mode, so the selection stays.
            If ComboBox2.SelectedIndex = 8 Then
                DataGridView1.Rows(0).Cells(2).Selected = True
            End If
            DataGridView1.Refresh()
            o = variance
            ' After the grid is filled, tabactif is read again and the matching map and legend are
            ' redrawn.
            tabact()

            If tabactif = 0 Then
                Principal.AxMap1.Redraw()
                Contrôle.Legend1.Refresh()
            End If
            If tabactif = 1 Then
                Principal.AxMap2.Redraw()
                Contrôle.Legend2.Refresh()
            End If
            If tabactif = 2 Then
                Principal.AxMap3.Redraw()
                Contrôle.Legend3.Refresh()
            End If

        Else
            ' This is reached when a combo box has no selection. Execution then continues to
            ' patteraster.
            If LN = "FR" Then
                MsgBox("Sélectionnez un champ, un mode de discrétisation et le nombre de classes")
            Else

                MsgBox("Select a field, a discretization mode and the number of classes")

            End If
        End If

' Every path that does not exit early arrives here, whether by the jump for skipped layers, after
' the missing-selection message or after a full classification.
patteraster:

        ' Fill visibility on the default drawing options follows CheckBox2.
        If CheckBox2.Checked = True Then
            activshapefile.DefaultDrawingOptions.FillVisible = True
        Else
            activshapefile.DefaultDrawingOptions.FillVisible = False
        End If


        ' Outline visibility follows CheckBox3 in the same way.
        If CheckBox3.Checked = True Then
            activshapefile.DefaultDrawingOptions.LineVisible = True
        Else
            activshapefile.DefaultDrawingOptions.LineVisible = False
        End If

        ' A final redraw makes the visibility change show even when no classification ran.
        tabact()
        If tabactif = 0 Then
            Principal.AxMap1.Redraw()
            Contrôle.Legend1.Refresh()
        End If
        If tabactif = 1 Then
            Principal.AxMap2.Redraw()
            Contrôle.Legend2.Refresh()
        End If
        If tabactif = 2 Then
            Principal.AxMap3.Redraw()
            Contrôle.Legend3.Refresh()
        End If

        ' Every mode except manual mode 8 clears the grid selection.
        If ComboBox2.SelectedIndex <> 8 Then
            DataGridView1.ClearSelection()
        End If

    End Sub
End Class
