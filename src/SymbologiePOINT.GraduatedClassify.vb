Partial Public Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This handler builds the legend classes for the chosen field using the method in ComboBox3
    ''' and the class count in ComboBox4. It then colours the classes and lists each one with its
    ''' point count in DataGridView2. Nothing changes unless a field, a method and a count are all
    ''' selected; otherwise only a message is shown.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' fd is the index of the chosen field, and every CellValue, Sort, Generate and expression
        ' call below takes it. As an Integer local it starts at 0, and only an exact name match in
        ' the search loop overwrites it.
        Dim fd As Integer
        ' h holds the rar2 position of the smallest value found in one pass of the selection sort.
        ' That slot is then overwritten with the sentinel. The value only means something within a
        ' single outer pass.
        Dim h As Integer
        ' cpt is the running tally used near the end to count how many shapes each category holds.
        ' As an Integer local it starts at 0, so the first category's count needs no reset before
        ' its loop.
        Dim cpt As Integer
        ' SelectedIndex is -1 when a combo box has nothing selected, so the three tests require a
        ' field, a classification method and a class count. VB's And evaluates all three operands,
        ' which are plain property reads with no side effect. If any test fails, control goes
        ' straight to the Else branch at the bottom, which only shows the bilingual prompt.
        If ComboBox2.SelectedIndex <> -1 And ComboBox3.SelectedIndex <> -1 And ComboBox4.SelectedIndex <> -1 Then

            ' Generating on field 0 and clearing at once leaves the category list empty before any
            ' method runs.
            activshapefile.Categories.Generate(0, MapWinGIS.tkClassificationType.ctEqualIntervals, 5)
            activshapefile.Categories.Clear()
            ' The grid must be empty, because rows are later addressed by the same index as their
            ' category.
            DataGridView2.Rows.Clear()
            ' Refresh repaints the grid at once. The emptied table is therefore shown while the
            ' statistics and classification run, instead of the previous run's rows.
            DataGridView2.Refresh()

            ' The range warnings are cleared so that they only report on this run.
            Label9.Text = ""
            Label10.Text = ""

            ' The selected item is assigned to a String implicitly. The search below compares it
            ' with each Field(i).Name.
            Dim nomchamp As String = ComboBox2.SelectedItem
            ' The loop stops at the first field whose name matches exactly. If none matches, fd
            ' keeps its default of 0 and the first field is used.
            For i As Integer = 0 To activshapefile.NumFields
                If activshapefile.Field(i).Name = nomchamp Then
                    fd = i
                    Exit For
                End If
            Next
            ' NOMC is the field name written between brackets in every expression built below, and
            ' it is stripped again when the labels are made.
            Dim NOMC As String = activshapefile.Field(fd).Name

            'Taille points
            activshapefile.DefaultDrawingOptions.PointSize = CSng(NumericUpDown2.Value)

            'Nombre de classes
            nbclasse = CInt(CSng(ComboBox4.SelectedItem))
            ' There must be more points than classes. Otherwise the handler stops with a message,
            ' leaving the categories and grid already cleared.
            If activshapefile.NumShapes <= nbclasse Then
                ' LN picks the language of every message and warning label in this handler. The
                ' value "FR" gives French text and any other value gives English. The clamped
                ' breaks and created categories are the same in both languages.
                If LN = "FR" Then
                    MsgBox("Nombre de classes trop important")
                Else
                    MsgBox("Too many classes")
                End If
                Exit Sub
            End If

            'Statistiques
            activshapefile.Categories.Clear()
            ' Sort is called with the field index and True before any value is read. None of the
            ' statistics below depends on shape order. Min, max and the sum come from a scan in
            ' any order, and the median is taken from a copy that is sorted explicitly.
            activshapefile.Sort(fd, True)
            ' These are sentinels for the scan. Any value below 10^18 replaces min and any value
            ' above -10^18 replaces max, so both hold real data once a shape has been read.
            min = 1 * 10 ^ 18
            max = -1 * 10 ^ 18
            ' somme is not declared in this handler, so it keeps its value between clicks. Setting
            ' it to 0 here keeps one run's mean from including the previous run's total. Example:
            ' two clicks over values 1, 2 and 3 each give 6, not 6 and then 12.
            somme = 0
            Dim variable As Boolean
            ' y is True when NumShapes is odd, for example 7 / 2 - Int(7 / 2) = 0.5. variable is
            ' its inverse, True for an even count, and it selects the median formula below.
            Dim y As Boolean = activshapefile.NumShapes / 2 - Int(activshapefile.NumShapes / 2) > 0
            If y = False Then
                variable = True
            Else
                variable = False
            End If
            ' A single pass collects min, max and the sum used for the mean.
            For j As Integer = 0 To activshapefile.NumShapes - 1

                ' Worked example: values 4, 9 and 1 leave min 1, max 9 and somme 14 after this
                ' pass. étendue below is then 9 - 1 = 8, and moyenne is 14 / 3, about 4.667.
                If activshapefile.CellValue(fd, j) < min Then
                    min = activshapefile.CellValue(fd, j)
                End If
                If activshapefile.CellValue(fd, j) > max Then
                    max = activshapefile.CellValue(fd, j)
                End If
                somme = somme + activshapefile.CellValue(fd, j)
            Next
            ' Both arrays have room for indexes 0 to NumShapes + 1. rar2 uses 0 to n - 1 and rar1
            ' uses 1 to n, so rar1(0) stays 0 and is never read by the median.
            Dim rar1(activshapefile.NumShapes + 1) As Double
            Dim rar2(activshapefile.NumShapes + 1) As Double
            ' rar2 is a working copy of the field values, because the sort below overwrites it.
            For g As Integer = 0 To activshapefile.NumShapes - 1
                rar2(g) = activshapefile.CellValue(fd, g)
            Next
            ' This is a selection sort into rar1(1..n). Each pass takes the smallest value still
            ' in rar2 and overwrites it with 10^18 so it is not picked again. With <= a tie takes
            ' the last matching index, which leaves the sorted values the same. Example: rar2 = 7,
            ' 3, 9 gives rar1(1..3) = 3, 7, 9. The cost grows with the square of NumShapes.
            For f As Integer = 1 To activshapefile.NumShapes
                ' minbis restarts at the 10^18 sentinel on each outer pass. Any value not yet
                ' taken is below the sentinel, so it beats every slot already overwritten. Without
                ' this reset the pass would keep the previous minimum and could never move on to a
                ' larger value.
                Dim minbis As Double = 1 * 10 ^ 18
                ' Taken slots are marked rather than removed, so the inner scan walks all
                ' NumShapes slots of rar2 each time, used or not. Slots NumShapes and NumShapes +
                ' 1 exist in the array but are outside this range and are never scanned.
                For g2 As Integer = 0 To activshapefile.NumShapes - 1
                    If rar2(g2) <= minbis Then
                        minbis = rar2(g2)
                        h = g2
                    End If
                Next
                rar1(f) = minbis
                rar2(h) = 1 * 10 ^ 18
            Next
            If variable = False Then
                ' rar1 is 1-based, so for an odd count the middle item sits at (n + 1) / 2. With 5
                ' values that is rar1(3). The division is exact for odd n, so CInt does no
                ' rounding.
                médiane = rar1(CInt((activshapefile.NumShapes + 1) / 2))
            Else
                ' For an even count the median is the mean of items n / 2 and n / 2 + 1. Example:
                ' sorted values 1, 3, 5, 9 give (3 + 5) / 2 = 4.
                Dim m1 As Double = rar1(CInt(activshapefile.NumShapes / 2))
                ' For an even count both indexes are whole numbers. With n = 6, CInt(3) and
                ' CInt(4) pick rar1(3) and rar1(4), the two middle items of the 1-based sorted
                ' list.
                Dim m2 As Double = rar1(CInt(activshapefile.NumShapes / 2 + 1))
                médiane = (m1 + m2) / 2
            End If
            étendue = max - min
            ' The earlier check ensures NumShapes is greater than nbclasse at this point.
            moyenne = somme / activshapefile.NumShapes
            ' compte copies the shape count and is the divisor for the variance below, the same
            ' divisor used for moyenne. Both statistics therefore treat the data as a full
            ' population.
            compte = activshapefile.NumShapes
            ' som is a local, so it restarts at 0 on every click. It collects only the squared
            ' deviations from moyenne.
            Dim som As Double = 0
            ' This second pass sums squared deviations, so it has to come after moyenne is known.
            For p As Integer = 0 To activshapefile.NumShapes - 1
                ' c1 is one value of the chosen field. Squaring its deviation makes values below
                ' and above the mean count equally. Example: with mean 4, both 2 and 6 add 4 to
                ' som.
                Dim c1 As Double = activshapefile.CellValue(fd, p)
                som = som + (c1 - moyenne) * (c1 - moyenne)
            Next
            ' This is the population variance: the sum of squares is divided by the count, not by
            ' count - 1. Example: values 2, 4, 6 give mean 4, a sum of squares of 8, variance 8 /
            ' 3 = 2.667 and Et = 1.633.
            Dim var As Double = som / compte
            ' Et is the standard deviation. Methods 2 and 4 use it directly as the unit for every
            ' break offset, and methods 3 and 5 use half of it. If every value is equal, var and
            ' Et are 0, so all breaks in those methods fall on the mean or on 0.
            Et = Math.Sqrt(var)

            ' The fill gradient type is set on the shapefile's default drawing options before the
            ' method branches. It is therefore the same whichever classification runs, manual mode
            ' included.
            activshapefile.DefaultDrawingOptions.FillGradientType = MapWinGIS.tkGradientType.gtLinear
            ' Method 0 uses the library's unique-value classification, asking for nbclasse
            ' classes.
            If ComboBox3.SelectedIndex = 0 Then
                ' Label9 is emptied again inside each method branch, while Label10 is emptied only
                ' at the top of the handler. Both are blank when the branch begins.
                Label9.Text = ""
                ' Column 4 shows the expression, and every generated method locks it. Manual mode
                ' leaves this setting as it finds it.
                DataGridView2.Columns(4).ReadOnly = True

                activshapefile.Categories.Generate(fd, MapWinGIS.tkClassificationType.ctUniqueValues, nbclasse)
                ' Unique-value generation can return more categories than requested, and at most
                ' one merge is done here. The last two categories become one whose text before "
                ' AND " comes from the second-to-last and whose text after it comes from the last,
                ' and then the last is removed. Split is case-sensitive, so the last expression must
                ' contain the exact text " AND " to be joined this way; otherwise the two whole
                ' expressions are joined with " OR ".
                If activshapefile.Categories.Count > nbclasse Then
                    ' prem1 and prem2 are the expressions of the last two categories, read before
                    ' either one changes. Count - 2 and Count - 1 refer to the list as it stands
                    ' before the removal below.
                    Dim prem1 As String = activshapefile.Categories.Item(activshapefile.Categories.Count - 2).Expression
                    Dim prem2 As String = activshapefile.Categories.Item(activshapefile.Categories.Count - 1).Expression
                    Dim prem11() As String = Split(prem1, " AND ")
                    Dim prem22() As String = Split(prem2, " AND ")
                    Dim comb As String
                    ' Split returns a one-element array when " AND " is absent, so Length > 1
                    ' means the last expression had the connector. Example: "[F] >= 1 AND [F] < 5"
                    ' and "[F] >= 5 AND [F] <= 9" join to "[F] >= 1 AND [F] <= 9". Without the
                    ' connector, "[F] = 4" and "[F] = 5" join to "[F] = 4 OR [F] = 5".
                    If prem22.Length > 1 Then
                        comb = prem11(0) + " AND " + prem22(1)
                    Else
                        comb = prem1 + " OR " + prem2
                    End If
                    ' The kept category gets the joined text as both Expression and Name. The
                    ' label loop below overwrites the Name, so only the Expression decides which
                    ' shapes match.
                    activshapefile.Categories.Item(activshapefile.Categories.Count - 2).Expression = comb
                    activshapefile.Categories.Item(activshapefile.Categories.Count - 2).Name = comb
                    ' Count - 1 is evaluated now and is still the last index, since nothing has
                    ' been added or removed since prem2 was read. When exactly one category was in
                    ' excess, Count equals nbclasse after this removal.
                    activshapefile.Categories.Remove(activshapefile.Categories.Count - 1)
                End If
                ' Expressions are applied after the merge, so shapes of the removed category are
                ' assigned again.
                activshapefile.Categories.ApplyExpressions()

                ' tab1 collects the numeric tokens of one expression. Only tab1(0) and tab1(1) are
                ' read to build a label, and they hold the numbers in the order they appear in the
                ' expression.
                Dim tab1(50) As Double
                Dim parse1 As String
                ' cpt1 is a Double in this branch and an Integer in the other branches. Used as an
                ' array index it is converted to Integer, so it counts tokens the same way.
                Dim cpt1 As Double = 0
                ' The loop sees the categories as they are after the merge, so a merged category
                ' is labelled from its joined text. For example, "[F] = 4 OR [F] = 5" leaves the
                ' numbers 4 and 5, and since it is now the last category its label is "[4 ; 5]".
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' This builds the legend label from the expression text. Brackets, comparison
                    ' signs, the field name and the connector are stripped so that only the bound
                    ' numbers and spaces remain. ">=" has to go before "=" is stripped, or a lone
                    ' ">" would be left in the text.
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    ' Removing "<" here also removes the "<" of any "<=". The "=" left behind is
                    ' stripped a few lines further on, so neither comparison form remains in the
                    ' text.
                    parse1 = Replace(parse1, "<", "")
                    ' The field name is removed only after the brackets are gone and it stands
                    ' bare. Replace removes every occurrence, typically two for a range expression
                    ' and one for a single-value test.
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    ' Replace is case-sensitive by default, so "And" does not remove an "AND"
                    ' connector. Any connector word that is left over is not numeric, and the
                    ' token filter below drops it anyway.
                    parse1 = Replace(parse1, "And", "")
                    ' Removing "=" last reduces a single-value test to its number. Trace: "[F] =
                    ' 7" becomes "F = 7" without brackets, then " = 7" without the name, then "
                    ' 7" here. Split later yields two empty tokens and "7".
                    parse1 = Replace(parse1, "=", "")
                    ' The decimal point is turned into a comma here for the intermediate text. The
                    ' parse below turns the comma back into a point before converting.
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    ' Name holds the stripped text only long enough to be split here, and it is
                    ' overwritten with the final label below.
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    ' tab1 is shared by all categories and is not cleared between them. An
                    ' expression with a single numeric token is labelled with that value alone;
                    ' with none, the label takes its bounds from the previous category.
                    cpt1 = 0
                    ' The scan visits every token, so numbers after the second one are still
                    ' counted. Only the first two slots feed the label.
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        ' Only tokens that IsNumeric accepts are kept as bounds. The empty strings
                        ' produced by the repeated spaces are skipped.
                        If IsNumeric(ens(j1)) = True Then
                            ' Unlike the other methods, unique-value bounds are not rounded for
                            ' the label.
                            tab1(cpt1) = Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                            ' cpt1 advances only for kept tokens. After the scan it holds how many
                            ' numbers the expression had: 1 for a single-value test and 2 for a
                            ' range.
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' Every class but the last is half-open, "[low ; high[", which matches its "<"
                    ' test. The last ends in "]" because its expression closes with "<=". Example:
                    ' bounds 0 and 12.5 give "[0 ; 12.5[", with the numbers written in the current
                    ' culture's format.
                    If cpt1 = 1 Then
                        ' When cpt1 is 1, exactly one slot was filled on this pass, so tab1(0) is
                        ' this category's own value. The label becomes that number alone, for
                        ' example "7".
                        activshapefile.Categories.Item(i1).Name = tab1(0).ToString
                    ElseIf i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret runs once the labels are final, before the shared ApplyExpressions,
                ' colouring, counting and grid filling after the method branches. Manual mode,
                ' index 8, is the only branch that does not call it.
                vardiscret()
            End If

            ' Method 1 takes natural breaks from the library; only the labels are rewritten here.
            If ComboBox3.SelectedIndex = 1 Then
                ' Label9 is emptied again. Natural breaks set no range warning, so it stays blank
                ' for this method.
                Label9.Text = ""
                ' Locking column 4 keeps the expressions built by the library from being edited in
                ' the grid for this method.
                DataGridView2.Columns(4).ReadOnly = True
                ' The library builds natural-break categories on field fd, asking for nbclasse
                ' classes. Unlike method 0, no merge step follows, so the list is used as the
                ' library returns it.
                activshapefile.Categories.Generate(fd, MapWinGIS.tkClassificationType.ctNaturalBreaks, nbclasse)

                ' A fresh 51-slot tab1 is declared for this branch. Each category writes its
                ' bounds into slots 0 and 1 on its own pass.
                Dim tab1(50) As Double
                Dim parse1 As String
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    parse1 = Replace(parse1, "And", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    ' As in the other branches, the stripped text is kept in Name only long enough
                    ' to be split on the next line.
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    ' Resetting cpt1 for each category makes its first number land in slot 0 and
                    ' its second in slot 1.
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        ' IsNumeric is tested on the comma form of the text. The parse then turns
                        ' the comma back into a point and reads it with the invariant culture, so
                        ' the stored bound does not depend on the current culture's decimal sign.
                        If IsNumeric(ens(j1)) = True Then
                            ' Natural-break bounds are rounded to two decimals for the label only.
                            ' The expression keeps the full value, so the way shapes are assigned
                            ' does not change.
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' Natural-break labels have no single-value case, so every category is written
                    ' as an interval from tab1(0) and tab1(1). Example: bounds 3.456 and 7.891
                    ' give "[3.46 ; 7.89[" in a culture that uses a decimal point.
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next
                ' vardiscret is called once every natural-break label has been written.
                vardiscret()
            End If

            ' Method 2 builds classes centred on the mean, with breaks at whole or half multiples
            ' of the standard deviation.
            If ComboBox3.SelectedIndex = 2 Then
                ' Label9 is emptied at the start of the branch, so only a break clamped in this
                ' run can set it.
                Label9.Text = ""
                ' Column 4 is locked because the expressions are built here from the statistics
                ' rather than typed in.
                DataGridView2.Columns(4).ReadOnly = True
                ' The category list is still empty at this point. Colours are applied again near
                ' the end of the handler, after the classes exist.
                activshapefile.Categories.ApplyColorScheme(MapWinGIS.tkColorSchemeType.ctSchemeGraduated, scheme)

                ' The mean-and-deviation methods build only 3 to 8 classes. A count of 9 to 12 is
                ' lowered to 8, 1 or 2 is raised to 3, and the combo box is updated to show the
                ' count actually used. nbclasse and the NumShapes check above were taken before
                ' this change and keep the original pick.
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ' Assigning "8" to SelectedItem selects the matching item in the list. The
                    ' branches below test this adjusted value, not nbclasse.
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ' A pick of 1 or 2 becomes 3. Together with the line above, exactly one branch
                    ' from "3" to "8" runs for a pick between 1 and 12.
                    ComboBox4.SelectedItem = "3"
                End If

                'STDEV/2 Ou moyenne +-Et/2 - Unrounded
                If ComboBox4.SelectedItem = "3" Then
                    ' Three classes: the breaks at mean ± Et / 2 put the mean inside the middle
                    ' class. Example: mean 10 and Et 4 give breaks 8 and 12 and the classes [min ;
                    ' 8[, [8 ; 12[, [12 ; max].
                    Dim pp1 As Double = moyenne - 0.5 * Et
                    ' pp2 mirrors pp1 on the other side of the mean, so the middle class is one Et
                    ' wide, from mean - Et / 2 up to mean + Et / 2.
                    Dim pp2 As Double = moyenne + 0.5 * Et
                    ' Breaks are rounded to 7 decimals before they are compared with min and max
                    ' and written into the expressions. min and max themselves go in unrounded.
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    If pp1 < min Then
                        ' A break below the data is lifted to min, which keeps the bounds in
                        ' ascending order. The class before it then reads ">= min And < min" and
                        ' holds no point, and Label9 warns that the requested range runs past the
                        ' data.
                        pp1 = min
                        ' The clamped value is the same in either language; LN only picks the
                        ' wording of the warning.
                        If LN = "FR" Then
                            Label9.Text = "Valeur minimum dépassée"
                        Else
                            Label9.Text = "Minimum value exceeded"
                        End If
                    End If
                    ' pp1 lies at or below the mean and pp2 at or above it. In the three-class
                    ' case the lower break is therefore compared only with min, and the upper
                    ' break only with max.
                    If pp2 > max Then
                        ' A break above the data is set to max + 1 rather than max. That way the
                        ' class ending at this break still holds the maximum itself through its "<
                        ' break" test, and the class after it, ">= max + 1 And <= max", matches no
                        ' point. Example: max 20 and a break at 23 gives 21, so [.. ; 21[ keeps
                        ' the value 20.
                        pp2 = max + 1
                        If LN = "FR" Then
                            Label10.Text = "Valeur maximum dépassée"
                        Else
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' Each expression has the form [FIELD]>=low And [FIELD]<high. The first class
                    ' starts at min and the last ends with <= max, so with ascending breaks every
                    ' value from min to max falls in exactly one class.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    ' Add appends to the list emptied above, so Item(0), Item(1) and so on line up
                    ' with the classes in the order they are added.
                    activshapefile.Categories.Add(v1)
                    ' Name starts as the raw expression. After the class-count branches, the
                    ' relabelling loop rewrites every Name from the Expression, so only the
                    ' Expression has to stay exact.
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    ' pp1 is both the exclusive upper bound of class 0 and the inclusive lower
                    ' bound of class 1. No value is counted twice, and none falls in a gap between
                    ' them.
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' The last class closes with <= instead of <, its only difference from the
                    ' others. With mean 10, Et 4, min 3 and max 20, the three expressions read >=3
                    ' And <8, >=8 And <12 and >=12 And <=20.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Applying the expressions assigns shapes to categories. It must come after
                    ' all classes are added, because the counts below read ShapeCategory.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1 Ou moyenne +-Et/1 - Unrounded
                If ComboBox4.SelectedItem = "4" Then
                    ' Four classes: the breaks are mean - Et, mean and mean + Et, so the mean is
                    ' itself a bound. Example: mean 10 and Et 4 give 6, 10, 14.
                    Dim pp1 As Double = CDbl(moyenne - 1 * Et)
                    ' The three breaks are one Et apart. Example: mean 10, Et 4, min 3 and max 15
                    ' give 6, 10 and 14, all inside the range, so neither warning label is set.
                    Dim pp2 As Double = CDbl(moyenne)
                    Dim pp3 As Double = CDbl(moyenne + 1 * Et)
                    ' Each break keeps at most 7 decimals in the expression text. Example:
                    ' 10.123456789 becomes 10.1234568.
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    ' Every break is checked against both ends, since a large Et can push several
                    ' breaks out of range. Label9 and Label10 keep only the last text set, which
                    ' is the same message each time.
                    If LN = "FR" Then
                        ' Example: mean 10, Et 8 and min 3 give a first break of 2, which is
                        ' lifted to 3. The class ">= 3 And < 3" is then empty.
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' Example: mean 10, Et 8 and max 15 give a last break of 18, which becomes
                        ' 16. The class before it ends at < 16 and keeps the value 15.
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        ' If more than one break is moved, the moved breaks share the same value.
                        ' Each class between two equal breaks is then empty, because no value is
                        ' both >= and < the same number.
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        ' The English block repeats the French clamping step for step, and only
                        ' the label text differs. A change to the limits has to be made in both
                        ' blocks.
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    ' Class 1 runs from mean - Et up to the mean. With mean 10 and Et 4 it is >=6
                    ' And <10, so a value equal to the mean falls in class 2.
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 starts at the mean, so a value exactly equal to the mean is counted
                    ' here and not in class 1.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Of the three breaks, only pp3 lies above the mean, so it is the one a large
                    ' Et moves to max + 1. Class 3 then runs from that break to max inclusive.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    ' ApplyExpressions runs once, after all four classes exist. Each shape is
                    ' assigned by testing the expressions, and the counts at the end read that
                    ' assignment.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1.5 Ou moyenne +-Et/1.5 - Unrounded (1)
                If ComboBox4.SelectedItem = "5" Then
                    ' Five classes: offsets of ±0.5 and ±1.5 Et keep the mean inside the middle
                    ' class. Example: mean 10 and Et 4 give 4, 8, 12, 16.
                    Dim pp1 As Double = CDbl(moyenne - 1.5 * Et)
                    ' Example: mean 10, Et 4, min 5 and max 14. pp1 = 4 is below 5 and is lifted
                    ' to 5, and pp4 = 16 is above 14 and becomes 15. The first and last classes
                    ' are then empty, and both warning labels are set.
                    Dim pp2 As Double = CDbl(moyenne - 0.5 * Et)
                    Dim pp3 As Double = CDbl(moyenne + 0.5 * Et)
                    Dim pp4 As Double = CDbl(moyenne + 1.5 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    ' With four breaks, each language block runs eight tests, one per break
                    ' against each end of the data.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    ' Class 0 takes min unrounded as its lower bound and pp1 as its upper bound.
                    ' min is also the value a lifted low break takes.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 is the middle of five classes, centred on the mean and one Et wide.
                    ' With mean 10 and Et 4 it is >=8 And <12.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    ' Class 4 is the only one closed at both ends, by >= pp4 and <= max.
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    ' The counts read later from ShapeCategory reflect these five expressions, so
                    ' an emptied class shows 0 in the grid.
                    activshapefile.Categories.ApplyExpressions()
                End If


                'STDEV/2 Ou moyenne +-Et/2 - Unrounded (2)
                If ComboBox4.SelectedItem = "6" Then
                    ' Six classes: whole-step breaks from mean - 2 Et to mean + 2 Et, with the
                    ' mean as the middle break. Example: mean 10 and Et 4 give 2, 6, 10, 14, 18.
                    Dim pp1 As Double = CDbl(moyenne - 2 * Et)
                    ' The breaks are one Et apart and symmetric around the mean, with pp3 as the
                    ' mean itself. With mean 50, Et 10, min 0 and max 100 they are 30, 40, 50, 60
                    ' and 70, and none is clamped.
                    Dim pp2 As Double = CDbl(moyenne - 1 * Et)
                    Dim pp3 As Double = CDbl(moyenne)
                    Dim pp4 As Double = CDbl(moyenne + 1 * Et)
                    Dim pp5 As Double = CDbl(moyenne + 2 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' Six expressions follow at indexes 0 to 5. Each Add appends, and the list was
                    ' empty before the first, so Item(k) reads back the one just added.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 ends at the mean. With the example breaks above it reads >=40 And
                    ' <50.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    ' The last class starts at mean + 2 Et and covers the upper tail up to max
                    ' inclusive.
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    ' Shapes are assigned only once all six classes exist, so a value is tested
                    ' against the full set of ranges.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/2.5 Ou moyenne +-Et/2.5 - Unrounded
                If ComboBox4.SelectedItem = "7" Then
                    ' Seven classes: offsets of ±0.5, ±1.5 and ±2.5 Et. Example: mean 10 and Et 4
                    ' give 0, 4, 8, 12, 16, 20.
                    Dim pp1 As Double = CDbl(moyenne - 2.5 * Et)
                    ' Half-step offsets keep the mean strictly inside class 3. With mean 10 and Et
                    ' 4, class 3 is >=8 And <12.
                    Dim pp2 As Double = CDbl(moyenne - 1.5 * Et)
                    Dim pp3 As Double = CDbl(moyenne - 0.5 * Et)
                    Dim pp4 As Double = CDbl(moyenne + 0.5 * Et)
                    Dim pp5 As Double = CDbl(moyenne + 1.5 * Et)
                    Dim pp6 As Double = CDbl(moyenne + 2.5 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    ' Class 0 holds the values below mean - 2.5 Et. With mean 10, Et 4 and min -5
                    ' it reads >=-5 And <0.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    ' Class 6 covers the values from mean + 2.5 Et up to and including max.
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    activshapefile.Categories.ApplyExpressions()
                End If


                'STDEV/3 Ou moyenne +-Et/3 - Unrounded
                If ComboBox4.SelectedItem = "8" Then
                    ' Eight classes: the mean plus breaks at ±1, ±2 and ±3 Et. Example: mean 10
                    ' and Et 4 give -2, 2, 6, 10, 14, 18, 22. With min 0 the first break is lifted
                    ' to 0 and the first class is empty.
                    Dim pp1 As Double = CDbl(moyenne - 3 * Et)
                    Dim pp2 As Double = CDbl(moyenne - 2 * Et)
                    Dim pp3 As Double = CDbl(moyenne - 1 * Et)
                    Dim pp4 As Double = CDbl(moyenne)
                    Dim pp5 As Double = CDbl(moyenne + 1 * Et)
                    Dim pp6 As Double = CDbl(moyenne + 2 * Et)
                    Dim pp7 As Double = CDbl(moyenne + 3 * Et)
                    ' The seven breaks are rounded one at a time. Rounding ascending values to the
                    ' same number of decimals cannot reverse their order, though a very small Et
                    ' can make neighbours equal.
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    pp7 = Math.Round(pp7, 7)
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' Label10 is set at the first break found above max and rewritten with the
                        ' same text for each later one.
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 ends at the mean (pp4) and class 4 starts there, so the mean divides
                    ' the eight classes four and four.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " And " & "[" & NOMC & "]" & "<" & pp7.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    ' Class 7 holds everything from mean + 3 Et to max. With mean 10, Et 4 and max
                    ' 30 it reads >=22 And <=30.
                    Dim v8 As String = "[" & NOMC & "]" & ">=" & pp7.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v8)
                    activshapefile.Categories.Item(7).Name = v8
                    activshapefile.Categories.Item(7).Expression = v8
                    ' One ApplyExpressions call assigns every shape against all eight ranges.
                    activshapefile.Categories.ApplyExpressions()
                End If


                ' This runs once for whichever count was built and relabels all of its classes
                ' with bounds rounded to two decimals.
                Dim tab1(50) As Double
                Dim parse1 As String
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' Trace for "[POP]>=8 And [POP]<12.5": removing the brackets, ">=" and "<"
                    ' gives "POP8 And POP12.5". Removing the name gives "8 And 12.5". Removing
                    ' "And" and swapping the point gives "8  12,5", and split on spaces yields
                    ' "8", "" and "12,5".
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    parse1 = Replace(parse1, "And", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    ' cpt1 goes back to 0 for each category, so a new category's bounds overwrite
                    ' slots 0 and 1.
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        If IsNumeric(ens(j1)) = True Then
                            ' The bound is rounded to two decimals for the label. Example: 12.5
                            ' stays 12.5 and 7.1234568 becomes 7.12. Math.Round rounds exact
                            ' halves to the even digit, so 2.125 gives 2.12.
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' A clamped class shows its clamped bounds. With max 14 and a top break moved
                    ' to 15, the last class ">=15 And <=14" is labelled "[15 ; 14]", and a lifted
                    ' low class shows equal bounds such as "[5 ; 5[".
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret is called once, after the labels of whichever class count was built.
                vardiscret()
            End If

            ' Method 3 follows method 2, but the step is half a standard deviation.
            If ComboBox3.SelectedIndex = 3 Then
                ' Unlike methods 2 and 4, this branch applies no colour scheme before the classes
                ' are built. Its colours come only from the shared step after ApplyExpressions.
                Label9.Text = ""
                DataGridView2.Columns(4).ReadOnly = True

                ' The count is clamped exactly as in method 2, so a pick between 1 and 12 reaches
                ' one of the branches from "3" to "8".
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ComboBox4.SelectedItem = "8"
                End If

                ' As in method 2, nbclasse keeps the original pick while ComboBox4 shows the
                ' adjusted one.
                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If


                ' Every break sits half as far from the mean as in method 2. Example: Et 4 gives a
                ' step of 2.
                Dim moitiestdev As Double = Et / 2

                'STDEV/2 Ou moyenne +-Et/2 - Unrounded
                If ComboBox4.SelectedItem = "3" Then
                    ' Three classes: mean ± 0.5 × (Et / 2), which is mean ± Et / 4. Example: mean
                    ' 10 and Et 4 give 9 and 11.
                    Dim pp1 As Double = CDbl(moyenne - 0.5 * moitiestdev)
                    Dim pp2 As Double = CDbl(moyenne + 0.5 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    ' With offsets of Et / 4, the mean must lie within a quarter deviation of min
                    ' or max before a break is clamped. Example: mean 10, Et 8 and min 9 give pp1
                    ' = 8, which is lifted to 9.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' Only the upper break is compared with max, because pp2 lies above the
                        ' mean and pp1 below it.
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' Class 0 of three runs from min to mean - Et / 4. With mean 10, Et 4 and min
                    ' 2 it reads >=2 And <9.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    ' The middle class is half as wide as in method 2. With mean 10 and Et 4 it is
                    ' >=9 And <11 instead of >=8 And <12.
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' The last class closes at max with <=, so the largest value falls in it
                    ' unless pp2 was moved to max + 1.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' The three expressions are applied together, so every shape is tested against
                    ' all three ranges.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1 Ou moyenne +-Et/1 - Unrounded
                If ComboBox4.SelectedItem = "4" Then
                    ' Four classes: mean - Et / 2, mean and mean + Et / 2. Example: mean 10 and Et
                    ' 4 give 8, 10, 12.
                    Dim pp1 As Double = CDbl(moyenne - 1 * moitiestdev)
                    Dim pp2 As Double = CDbl(moyenne)
                    Dim pp3 As Double = CDbl(moyenne + 1 * moitiestdev)
                    ' As elsewhere, the breaks are rounded to 7 decimals before they are compared
                    ' with min and max.
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    ' Example of a clamp with four classes: mean 10, Et 4 and min 9 give pp1 = 8,
                    ' which is lifted to 9. Class 0 becomes >=9 And <9 and holds no point.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    ' Class 1 runs from mean - Et / 2 up to the mean, for example >=8 And <10 with
                    ' mean 10 and Et 4.
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 starts at the mean and runs to mean + Et / 2, so a value equal to
                    ' the mean lands here.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 covers the rest of the upper values, from mean + Et / 2 to max
                    ' inclusive.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1.5 Ou moyenne +-Et/1.5 - Unrounded (1)
                If ComboBox4.SelectedItem = "5" Then
                    ' Five classes: ±0.5 and ±1.5 half-deviations. Example: mean 10 and Et 4 give
                    ' 7, 9, 11, 13.
                    Dim pp1 As Double = CDbl(moyenne - 1.5 * moitiestdev)
                    ' Example: mean 10, Et 4, min 6 and max 12. pp1 = 7, pp2 = 9 and pp3 = 11
                    ' stay. pp4 = 13 exceeds 12 and becomes max + 1, which is 13 again. The class
                    ' >=13 And <=12 is then empty.
                    Dim pp2 As Double = CDbl(moyenne - 0.5 * moitiestdev)
                    Dim pp3 As Double = CDbl(moyenne + 0.5 * moitiestdev)
                    Dim pp4 As Double = CDbl(moyenne + 1.5 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    ' Four breaks give eight range tests in each language block, each setting the
                    ' same warning text.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 is the centre class, mean ± Et / 4. With mean 10 and Et 4 it reads
                    ' >=9 And <11.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    ' Class 4 closes at max, while its lower bound is mean + 0.75 Et, which is 1.5
                    ' half-deviations.
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    activshapefile.Categories.ApplyExpressions()
                End If


                'STDEV/2 Ou moyenne +-Et/2 - Unrounded (2)
                If ComboBox4.SelectedItem = "6" Then
                    ' Six classes: ±1 and ±2 half-deviations around the mean. Example: mean 10 and
                    ' Et 4 give 6, 8, 10, 12, 14.
                    Dim pp1 As Double = CDbl(moyenne - 2 * moitiestdev)
                    ' Example: mean 0 and Et 2 give a step of 1 and the breaks -2, -1, 0, 1 and 2,
                    ' all one step apart.
                    Dim pp2 As Double = CDbl(moyenne - 1 * moitiestdev)
                    Dim pp3 As Double = CDbl(moyenne)
                    Dim pp4 As Double = CDbl(moyenne + 1 * moitiestdev)
                    Dim pp5 As Double = CDbl(moyenne + 2 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    ' As in the other branches, every break is compared with both ends of the
                    ' data.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    ' Class 1 runs from mean - Et up to mean - Et / 2, one half-deviation wide.
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    ' The last of six classes runs from mean + Et to max inclusive.
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/2.5 Ou moyenne +-Et/2.5 - Unrounded
                If ComboBox4.SelectedItem = "7" Then
                    ' Seven classes: ±0.5, ±1.5 and ±2.5 half-deviations. Example: mean 10 and Et
                    ' 4 give 5, 7, 9, 11, 13, 15.
                    Dim pp1 As Double = CDbl(moyenne - 2.5 * moitiestdev)
                    ' Example: mean 100 and Et 10 give a step of 5 and the breaks 87.5, 92.5,
                    ' 97.5, 102.5, 107.5 and 112.5.
                    Dim pp2 As Double = CDbl(moyenne - 1.5 * moitiestdev)
                    Dim pp3 As Double = CDbl(moyenne - 0.5 * moitiestdev)
                    Dim pp4 As Double = CDbl(moyenne + 0.5 * moitiestdev)
                    Dim pp5 As Double = CDbl(moyenne + 1.5 * moitiestdev)
                    Dim pp6 As Double = CDbl(moyenne + 2.5 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    ' Six breaks give twelve range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 is the centre class of seven, mean ± Et / 4. With the example above
                    ' it is >=97.5 And <102.5.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    ' The seven expressions are applied together once they all exist.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/3 Ou moyenne +-Et/3 - Unrounded
                If ComboBox4.SelectedItem = "8" Then
                    ' Eight classes: ±1, ±2 and ±3 half-deviations around the mean. Example: mean
                    ' 10 and Et 4 give 4, 6, 8, 10, 12, 14, 16.
                    Dim pp1 As Double = CDbl(moyenne - 3 * moitiestdev)
                    ' Example with clamping: mean 10, Et 4, min 5 and max 15. pp1 = 4 is lifted to
                    ' 5, pp7 = 16 exceeds 15 and becomes max + 1 = 16, and the breaks from 6 to 14
                    ' stay.
                    Dim pp2 As Double = CDbl(moyenne - 2 * moitiestdev)
                    Dim pp3 As Double = CDbl(moyenne - 1 * moitiestdev)
                    Dim pp4 As Double = CDbl(moyenne)
                    Dim pp5 As Double = CDbl(moyenne + 1 * moitiestdev)
                    Dim pp6 As Double = CDbl(moyenne + 2 * moitiestdev)
                    Dim pp7 As Double = CDbl(moyenne + 3 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    pp7 = Math.Round(pp7, 7)
                    ' Seven breaks give fourteen tests per language block. Only the last text set
                    ' remains in each label.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 ends at the mean (pp4), and class 4 starts there.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " And " & "[" & NOMC & "]" & "<" & pp7.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    Dim v8 As String = "[" & NOMC & "]" & ">=" & pp7.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v8)
                    activshapefile.Categories.Item(7).Name = v8
                    activshapefile.Categories.Item(7).Expression = v8
                    ' The eight expressions are applied together before the labels are rebuilt
                    ' below.
                    activshapefile.Categories.ApplyExpressions()
                End If


                Dim tab1(50) As Double
                Dim parse1 As String
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' This relabelling loop matches method 2's. It reads each Expression built
                    ' above and writes the rounded interval back into Name.
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    ' The expressions in this branch use " And ", which this line removes before
                    ' the tokens are split.
                    parse1 = Replace(parse1, "And", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        If IsNumeric(ens(j1)) = True Then
                            ' The label bounds are rounded to two decimals while the expression
                            ' keeps 7. Example: 9.1234567 shows as 9.12.
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' Every class but the last gets "[" at both ends of its label. The last ends
                    ' in "]" to show that max is included.
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret runs after the method 3 labels are written.
                vardiscret()
            End If

            ' Method 4 uses the same offsets as method 2, but centred on 0 instead of the mean, so
            ' breaks for a field with only positive values are often lifted to min.
            If ComboBox3.SelectedIndex = 4 Then
                ' Label9 is emptied for this run of method 4.
                Label9.Text = ""
                DataGridView2.Columns(4).ReadOnly = True
                ' The scheme is applied while the category list is still empty, as in method 2,
                ' and applied again near the end after the classes exist.
                activshapefile.Categories.ApplyColorScheme(MapWinGIS.tkColorSchemeType.ctSchemeGraduated, scheme)

                ' The count is clamped to the range 3 to 8 exactly as in methods 2 and 3.
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If

                'STDEV/2 Ou moyenne +-Et/2 - Unrounded
                If ComboBox4.SelectedItem = "3" Then
                    ' Three classes: ±Et / 2 around 0. Example: Et 4 gives -2 and 2. With min 5,
                    ' the first break becomes 5.
                    Dim pp1 As Double = CDbl(0 - 0.5 * Et)
                    ' pp2 is +Et / 2. Breaks in this method are offsets from 0 and do not use
                    ' moyenne.
                    Dim pp2 As Double = CDbl(0 + 0.5 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    ' Example: a field with values from 5 to 20 and Et 4 gives breaks -2 and 2,
                    ' both below 5. Both are lifted to 5, the first two classes are empty, and the
                    ' last holds every shape.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        ' With only two breaks, the upper one is compared with max and the lower
                        ' one with min, as in method 2's three-class case.
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    ' Class 0 runs from min up to -Et / 2, or is empty when that break was lifted
                    ' to min.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' The last class runs from +Et / 2 to max inclusive.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1 Ou moyenne +-Et/1 - Unrounded
                If ComboBox4.SelectedItem = "4" Then
                    ' Four classes: -Et, 0 and +Et. Example: Et 4 gives -4, 0, 4.
                    Dim pp1 As Double = CDbl(0 - 1 * Et)
                    Dim pp2 As Double = CDbl(0)
                    Dim pp3 As Double = CDbl(0 + 1 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    ' Example: values from 5 to 20 and Et 4 give breaks -4, 0 and 4, all below 5.
                    ' All three become 5, classes 0 to 2 are empty, and class 3, >=5 And <=20,
                    ' holds everything.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    ' Class 0 runs from min to -Et. With min -10 and Et 4 it reads >=-10 And <-4.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 starts at 0, so a value of exactly 0 falls here and not in class 1.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 runs from +Et to max inclusive.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    ' The four expressions are applied together.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1.5 Ou moyenne +-Et/1.5 - Unrounded (1)
                If ComboBox4.SelectedItem = "5" Then
                    ' Five classes: ±0.5 and ±1.5 Et around 0. Example: Et 4 gives -6, -2, 2, 6.
                    Dim pp1 As Double = CDbl(0 - 1.5 * Et)
                    ' Example: min -10, max 10 and Et 4 give -6, -2, 2 and 6, all inside the data,
                    ' so neither warning is set.
                    Dim pp2 As Double = CDbl(0 - 0.5 * Et)
                    Dim pp3 As Double = CDbl(0 + 0.5 * Et)
                    Dim pp4 As Double = CDbl(0 + 1.5 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    ' Four breaks give eight range tests in each language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 is the centre class, -Et / 2 up to +Et / 2. With Et 4 it is >=-2 And
                    ' <2.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    ' Shapes are assigned only after all five classes exist.
                    activshapefile.Categories.ApplyExpressions()
                End If


                'STDEV/2 Ou moyenne +-Et/2 - Unrounded (2)
                If ComboBox4.SelectedItem = "6" Then
                    ' Six classes: ±1 and ±2 Et around 0. Example: Et 4 gives -8, -4, 0, 4, 8.
                    Dim pp1 As Double = CDbl(0 - 2 * Et)
                    ' Example: min -3, max 3 and Et 2 give -4, -2, 0, 2 and 4. -4 is lifted to -3
                    ' and 4 becomes max + 1 = 4, so the first and last classes are empty.
                    Dim pp2 As Double = CDbl(0 - 1 * Et)
                    Dim pp3 As Double = CDbl(0)
                    Dim pp4 As Double = CDbl(0 + 1 * Et)
                    Dim pp5 As Double = CDbl(0 + 2 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    ' Five breaks give ten range tests in each language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 ends at 0 and class 3 starts there, splitting the six classes three
                    ' and three.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    ' The six expressions are applied together.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/2.5 Ou moyenne +-Et/2.5 - Unrounded
                If ComboBox4.SelectedItem = "7" Then
                    ' Seven classes: ±0.5, ±1.5 and ±2.5 Et around 0. Example: Et 4 gives -10, -6,
                    ' -2, 2, 6, 10.
                    Dim pp1 As Double = CDbl(0 - 2.5 * Et)
                    ' Example: min -20, max 20 and Et 4 give -10, -6, -2, 2, 6 and 10, all inside
                    ' the range.
                    Dim pp2 As Double = CDbl(0 - 1.5 * Et)
                    Dim pp3 As Double = CDbl(0 - 0.5 * Et)
                    Dim pp4 As Double = CDbl(0 + 0.5 * Et)
                    Dim pp5 As Double = CDbl(0 + 1.5 * Et)
                    Dim pp6 As Double = CDbl(0 + 2.5 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    ' Six breaks give twelve tests per block. Each moved break takes the value min
                    ' or max + 1.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " And " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " And " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " And " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 is the centre class, -Et / 2 up to +Et / 2 around 0.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " And " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " And " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " And " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    ' The seven expressions are applied together before the labels are rebuilt.
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/3 Ou moyenne +-Et/3 - Unrounded
                If ComboBox4.SelectedItem = "8" Then
                    ' Eight classes: ±1, ±2 and ±3 Et around 0. Example: Et 4 gives -12, -8, -4,
                    ' 0, 4, 8, 12.
                    Dim pp1 As Double = CDbl(0 - 3 * Et)
                    ' Example: min -15, max 15 and Et 4 give -12, -8, -4, 0, 4, 8 and 12, all
                    ' within the data.
                    Dim pp2 As Double = CDbl(0 - 2 * Et)
                    Dim pp3 As Double = CDbl(0 - 1 * Et)
                    Dim pp4 As Double = CDbl(0)
                    Dim pp5 As Double = CDbl(0 + 1 * Et)
                    Dim pp6 As Double = CDbl(0 + 2 * Et)
                    Dim pp7 As Double = CDbl(0 + 3 * Et)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    pp7 = Math.Round(pp7, 7)
                    ' Seven breaks give fourteen range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 ends at 0 (pp4), which divides the eight classes four and four.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " AND " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " AND " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " AND " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " AND " & "[" & NOMC & "]" & "<" & pp7.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    Dim v8 As String = "[" & NOMC & "]" & ">=" & pp7.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v8)
                    activshapefile.Categories.Item(7).Name = v8
                    activshapefile.Categories.Item(7).Expression = v8
                    ' The eight expressions are applied together.
                    activshapefile.Categories.ApplyExpressions()
                End If


                Dim tab1(50) As Double
                Dim parse1 As String
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' The relabelling loop for method 4 reads each Expression and writes the
                    ' rounded interval back into Name.
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    ' The four-class to seven-class expressions above mix " And " and " AND ", and
                    ' only "AND" is stripped here. Any "And" left over is a non-numeric token and
                    ' is dropped by the filter below.
                    parse1 = Replace(parse1, "AND", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        If IsNumeric(ens(j1)) = True Then
                            ' Rounding to two decimals here affects only the label, not the
                            ' expression used for assignment.
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' As in the other branches, every label but the last ends in "[" and the last
                    ' ends in "]".
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret runs after the method 4 labels are written.
                vardiscret()
            End If


            ' Method 5 centres on 0 with a step of half a standard deviation.
            If ComboBox3.SelectedIndex = 5 Then
                ' Label9 is emptied for this run of method 5.
                Label9.Text = ""
                DataGridView2.Columns(4).ReadOnly = True

                ' The count is clamped to 3 to 8 as in methods 2 to 4. nbclasse keeps the original
                ' pick.
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If

                ' The step is half a standard deviation, as in method 3. Example: Et 3 gives 1.5.
                Dim moitiestdev As Double = Et / 2

                'STDEV/2 Ou moyenne +-Et/2 - Unrounded
                If ComboBox4.SelectedItem = "3" Then
                    ' Three classes: ±Et / 4 around 0. Example: Et 4 gives -1 and 1.
                    Dim pp1 As Double = CDbl(0 - 0.5 * moitiestdev)
                    ' pp2 is the positive mirror of pp1 around 0, so the middle class is Et / 2
                    ' wide.
                    Dim pp2 As Double = CDbl(0 + 0.5 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    ' Only the lower break is compared with min and only the upper with max.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    ' Class 0 runs from min to -Et / 4. With Et 4 and min -3 it reads >=-3 AND
                    ' <-1.
                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' The last class runs from +Et / 4 to max inclusive.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1 Ou moyenne +-Et/1 - Unrounded
                If ComboBox4.SelectedItem = "4" Then
                    ' Four classes: example Et 4 gives -2, 0, 2.
                    Dim pp1 As Double = CDbl(0 - 1 * moitiestdev)
                    ' pp2 is 0 itself. For a field whose min is above 0 it is lifted to min, which
                    ' empties the classes below it.
                    Dim pp2 As Double = CDbl(0)
                    Dim pp3 As Double = CDbl(0 + 1 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    ' Three breaks give six range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If


                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 runs from 0 to +Et / 2, so a value of exactly 0 lands here.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/1.5 Ou moyenne +-Et/1.5 - Unrounded (1)
                If ComboBox4.SelectedItem = "5" Then
                    ' Five classes: example Et 4 gives -3, -1, 1, 3.
                    Dim pp1 As Double = CDbl(0 - 1.5 * moitiestdev)
                    ' Example: min -2, max 2 and Et 4 give -3, -1, 1 and 3. -3 is lifted to -2 and
                    ' 3 becomes max + 1 = 3.
                    Dim pp2 As Double = CDbl(0 - 0.5 * moitiestdev)
                    Dim pp3 As Double = CDbl(0 + 0.5 * moitiestdev)
                    Dim pp4 As Double = CDbl(0 + 1.5 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    ' Four breaks give eight range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 is the centre class, -Et / 4 up to +Et / 4.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " AND " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    activshapefile.Categories.ApplyExpressions()
                End If


                'STDEV/2 Ou moyenne +-Et/2 - Unrounded (2)
                If ComboBox4.SelectedItem = "6" Then
                    ' Six classes: example Et 4 gives -4, -2, 0, 2, 4.
                    Dim pp1 As Double = CDbl(0 - 2 * moitiestdev)
                    ' Example: min -5, max 5 and Et 4 give -4, -2, 0, 2 and 4, all inside the
                    ' range.
                    Dim pp2 As Double = CDbl(0 - 1 * moitiestdev)
                    Dim pp3 As Double = CDbl(0)
                    Dim pp4 As Double = CDbl(0 + 1 * moitiestdev)
                    Dim pp5 As Double = CDbl(0 + 2 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    ' Five breaks give ten range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    ' Class 2 ends at 0 and class 3 starts there.
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " AND " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " AND " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/2.5 Ou moyenne +-Et/2.5 - Unrounded
                If ComboBox4.SelectedItem = "7" Then
                    ' Seven classes: example Et 4 gives -5, -3, -1, 1, 3, 5.
                    Dim pp1 As Double = CDbl(0 - 2.5 * moitiestdev)
                    ' Example: min 0, max 10 and Et 4 give -5, -3 and -1, all lifted to 0, and 1,
                    ' 3 and 5, which stay. The first three classes are empty.
                    Dim pp2 As Double = CDbl(0 - 1.5 * moitiestdev)
                    Dim pp3 As Double = CDbl(0 - 0.5 * moitiestdev)
                    Dim pp4 As Double = CDbl(0 + 0.5 * moitiestdev)
                    Dim pp5 As Double = CDbl(0 + 1.5 * moitiestdev)
                    Dim pp6 As Double = CDbl(0 + 2.5 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    ' Six breaks give twelve range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 is the centre class, -Et / 4 up to +Et / 4 around 0.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " AND " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " AND " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " AND " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    activshapefile.Categories.ApplyExpressions()
                End If

                'STDEV/3 Ou moyenne +-Et/3 - Unrounded
                If ComboBox4.SelectedItem = "8" Then
                    ' Eight classes: example Et 4 gives -6, -4, -2, 0, 2, 4, 6.
                    Dim pp1 As Double = CDbl(0 - 3 * moitiestdev)
                    ' Example: min -4, max 4 and Et 4 give -6, -4, -2, 0, 2, 4 and 6. -6 is lifted
                    ' to -4, and 6 becomes max + 1 = 5.
                    Dim pp2 As Double = CDbl(0 - 2 * moitiestdev)
                    Dim pp3 As Double = CDbl(0 - 1 * moitiestdev)
                    Dim pp4 As Double = CDbl(0)
                    Dim pp5 As Double = CDbl(0 + 1 * moitiestdev)
                    Dim pp6 As Double = CDbl(0 + 2 * moitiestdev)
                    Dim pp7 As Double = CDbl(0 + 3 * moitiestdev)
                    pp1 = Math.Round(pp1, 7)
                    pp2 = Math.Round(pp2, 7)
                    pp3 = Math.Round(pp3, 7)
                    pp4 = Math.Round(pp4, 7)
                    pp5 = Math.Round(pp5, 7)
                    pp6 = Math.Round(pp6, 7)
                    pp7 = Math.Round(pp7, 7)
                    ' Seven breaks give fourteen range tests per language block.
                    If LN = "FR" Then
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Valeur minimum dépassée"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Valeur maximum dépassée"
                        End If
                    Else
                        If pp1 < min Then
                            pp1 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp2 < min Then
                            pp2 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp3 < min Then
                            pp3 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp4 < min Then
                            pp4 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp5 < min Then
                            pp5 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp6 < min Then
                            pp6 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp7 < min Then
                            pp7 = min
                            Label9.Text = "Minimum value exceeded"
                        End If
                        If pp1 > max Then
                            pp1 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp2 > max Then
                            pp2 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp3 > max Then
                            pp3 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp4 > max Then
                            pp4 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp5 > max Then
                            pp5 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp6 > max Then
                            pp6 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                        If pp7 > max Then
                            pp7 = max + 1
                            Label10.Text = "Maximum value exceeded"
                        End If
                    End If

                    Dim v1 As String = "[" & NOMC & "]" & ">=" & min.ToString & " AND " & "[" & NOMC & "]" & "<" & pp1.ToString
                    activshapefile.Categories.Add(v1)
                    activshapefile.Categories.Item(0).Name = v1
                    activshapefile.Categories.Item(0).Expression = v1
                    Dim v2 As String = "[" & NOMC & "]" & ">=" & pp1.ToString & " AND " & "[" & NOMC & "]" & "<" & pp2.ToString
                    activshapefile.Categories.Add(v2)
                    activshapefile.Categories.Item(1).Name = v2
                    activshapefile.Categories.Item(1).Expression = v2
                    Dim v3 As String = "[" & NOMC & "]" & ">=" & pp2.ToString & " AND " & "[" & NOMC & "]" & "<" & pp3.ToString
                    activshapefile.Categories.Add(v3)
                    activshapefile.Categories.Item(2).Name = v3
                    activshapefile.Categories.Item(2).Expression = v3
                    ' Class 3 ends at 0 (pp4), splitting the eight classes four and four.
                    Dim v4 As String = "[" & NOMC & "]" & ">=" & pp3.ToString & " AND " & "[" & NOMC & "]" & "<" & pp4.ToString
                    activshapefile.Categories.Add(v4)
                    activshapefile.Categories.Item(3).Name = v4
                    activshapefile.Categories.Item(3).Expression = v4
                    Dim v5 As String = "[" & NOMC & "]" & ">=" & pp4.ToString & " AND " & "[" & NOMC & "]" & "<" & pp5.ToString
                    activshapefile.Categories.Add(v5)
                    activshapefile.Categories.Item(4).Name = v5
                    activshapefile.Categories.Item(4).Expression = v5
                    Dim v6 As String = "[" & NOMC & "]" & ">=" & pp5.ToString & " AND " & "[" & NOMC & "]" & "<" & pp6.ToString
                    activshapefile.Categories.Add(v6)
                    activshapefile.Categories.Item(5).Name = v6
                    activshapefile.Categories.Item(5).Expression = v6
                    Dim v7 As String = "[" & NOMC & "]" & ">=" & pp6.ToString & " AND " & "[" & NOMC & "]" & "<" & pp7.ToString
                    activshapefile.Categories.Add(v7)
                    activshapefile.Categories.Item(6).Name = v7
                    activshapefile.Categories.Item(6).Expression = v7
                    Dim v8 As String = "[" & NOMC & "]" & ">=" & pp7.ToString & " AND " & "[" & NOMC & "]" & "<=" & max.ToString
                    activshapefile.Categories.Add(v8)
                    activshapefile.Categories.Item(7).Name = v8
                    activshapefile.Categories.Item(7).Expression = v8
                    activshapefile.Categories.ApplyExpressions()
                End If


                Dim tab1(50) As Double
                Dim parse1 As String
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' This relabelling loop matches method 4's, including the removal of "AND".
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    parse1 = Replace(parse1, "AND", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        If IsNumeric(ens(j1)) = True Then
                            ' The label bound is rounded to two decimals. Example: -0.6666667
                            ' shows as -0.67.
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret runs after the method 5 labels are written.
                vardiscret()
            End If

            ' Method 6 takes equal intervals from the library, and only the labels are rewritten
            ' below.
            If ComboBox3.SelectedIndex = 6 Then
                ' Label9 is emptied for this run. Equal intervals set no range warning.
                Label9.Text = ""
                ' Column 4 is locked because the expressions come from the library.
                DataGridView2.Columns(4).ReadOnly = True

                ' The library builds equal-interval categories on field fd, asking for nbclasse
                ' classes. No merge step follows.
                activshapefile.Categories.Generate(fd, MapWinGIS.tkClassificationType.ctEqualIntervals, nbclasse)
                Dim parse1 As String

                Dim tab1(50) As Double
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' The library's expression text is parsed as in the other branches, and only
                    ' its numeric tokens reach the label.
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    parse1 = Replace(parse1, "AND", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        If IsNumeric(ens(j1)) = True Then
                            ' The label shows the bound rounded to two decimals. Example:
                            ' 3.3333333 shows as 3.33.
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' Every label but the last ends in "[", and the last ends in "]".
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret runs after the equal-interval labels are written.
                vardiscret()
            End If

            ' Method 7 uses progressive steps, with each class wider than the one before by one
            ' base step.
            If ComboBox3.SelectedIndex = 7 Then
                ' Label9 is emptied. This method's breaks come from min and max themselves, so it
                ' sets no range warning.
                Label9.Text = ""
                DataGridView2.Columns(4).ReadOnly = True

                ' min and max are scanned again over the same field with fresh sentinels, before
                ' the breaks are built from them.
                min = 1 * 10 ^ 18
                max = -1 * 10 ^ 18
                For j As Integer = 0 To activshapefile.NumShapes - 1
                    If activshapefile.CellValue(fd, j) < min Then
                        min = activshapefile.CellValue(fd, j)
                    End If
                    If activshapefile.CellValue(fd, j) > max Then
                        max = activshapefile.CellValue(fd, j)
                    End If
                Next
                Dim intervallevariable1 As Double
                ' With min equal to max the range is 0 and S1 is 0. Every break then equals min,
                ' all classes but the last read >=v AND <v and are empty, and the last holds every
                ' shape.
                intervallevariable1 = max - min
                ' nd1 is read from the combo box as it stands, because this method does not clamp
                ' the count. tab has room for breaks 0 to 15.
                Dim nd1 As Integer = Int32.Parse(ComboBox4.SelectedItem)
                ' avant1 starts at 0 and collects the triangular number of steps.
                Dim avant1 As Integer = 0
                ' avant1 becomes 1 + 2 + ... + nd1, which is 6 for 3 classes and 10 for 4, so the
                ' step widths add up exactly to the range.
                For i3 As Integer = 1 To nd1
                    avant1 = avant1 + i3
                Next
                ' S1 is the base step, and class i is i × S1 wide, so widths grow as 1, 2, 3
                ' steps. Example: min 0, max 60 and 3 classes give avant1 = 6, S1 = 10 and breaks
                ' 0, 10, 30, 60, which make the classes [0 ; 10[, [10 ; 30[, [30 ; 60].
                Dim S1 As Double = intervallevariable1 / avant1
                Dim tab(15) As Double
                ' tab(0) is min, so class 0 starts exactly at the smallest value.
                tab(0) = min
                ' Each break adds i3 steps to the one before. For 4 classes over 0 to 100, avant1
                ' = 10, S1 = 10 and the breaks are 0, 10, 30 and 60, before tab(4) is set to 100.
                ' With one class this loop does not run and the single class spans min to max.
                For i3 As Integer = 1 To nd1 - 1
                    tab(i3) = tab(i3 - 1) + i3 * S1
                Next
                ' The last break is set to max directly instead of through the running sum. Any
                ' floating-point drift in the additions therefore cannot leave the maximum outside
                ' the last class.
                tab(nd1) = max
                ' One category per class is appended in order, so Item(k1) is the one just added.
                For k1 As Integer = 0 To nd1 - 1
                    Dim v1 As String
                    ' Every class but the last uses < for its upper bound, and the last uses <= so
                    ' that max itself is included.
                    If k1 < nd1 - 1 Then
                        ' Upper bounds use <, so a value equal to a break belongs to the next
                        ' class. With breaks 0, 10 and 30, the value 10 falls in class 1.
                        v1 = "[" & NOMC & "]" & ">=" & tab(k1) & " AND " & "[" & NOMC & "]" & "<" & tab(k1 + 1)
                        activshapefile.Categories.Add(v1)
                        activshapefile.Categories.Item(k1).Name = v1
                        activshapefile.Categories.Item(k1).Expression = v1
                    Else
                        ' The last class uses <= tab(nd1), which is max, so the maximum is
                        ' included.
                        v1 = "[" & NOMC & "]" & ">=" & tab(k1) & " AND " & "[" & NOMC & "]" & "<=" & tab(k1 + 1)
                        activshapefile.Categories.Add(v1)
                        activshapefile.Categories.Item(k1).Name = v1
                        activshapefile.Categories.Item(k1).Expression = v1
                    End If
                Next
                ' ApplyExpressions assigns the shapes before the labels are rebuilt from the same
                ' expressions.
                activshapefile.Categories.ApplyExpressions()
                Dim parse1 As String

                Dim tab1(50) As Double
                Dim cpt1 As Integer = 0
                For i1 As Integer = 0 To activshapefile.Categories.Count - 1
                    ' The relabelling loop reads each expression built above and writes the
                    ' rounded interval back into Name.
                    parse1 = activshapefile.Categories.Item(i1).Expression.ToString
                    parse1 = Replace(parse1, "[", "")
                    parse1 = Replace(parse1, "]", "")
                    parse1 = Replace(parse1, ">=", "")
                    parse1 = Replace(parse1, "<", "")
                    parse1 = Replace(parse1, NOMC, "")
                    parse1 = Replace(parse1, "<=", "")
                    ' The expressions in this branch use " AND ", which this line strips before
                    ' the split.
                    parse1 = Replace(parse1, "AND", "")
                    parse1 = Replace(parse1, "=", "")
                    parse1 = Replace(parse1, ".", ",")
                    activshapefile.Categories.Item(i1).Name = parse1
                    Dim ens() As String = Split(CStr(activshapefile.Categories.Item(i1).Name), " ")
                    cpt1 = 0
                    For j1 = 0 To ens.Length - 1
                        Dim ch = ens(j1)
                        If IsNumeric(ens(j1)) = True Then
                            tab1(cpt1) = Math.Round(Double.Parse(ens(j1).Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture), 2)
                            cpt1 = cpt1 + 1
                        End If
                    Next
                    ' Example: breaks 0, 10, 30 and 60 give the labels "[0 ; 10[", "[10 ; 30[" and
                    ' "[30 ; 60]".
                    If i1 < activshapefile.Categories.Count - 1 Then
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "["
                    Else
                        activshapefile.Categories.Item(i1).Name = "[" & tab1(0).ToString & " ; " & tab1(1) & "]"
                    End If
                Next

                ' vardiscret runs after the progressive-step labels are written.
                vardiscret()
            End If

            ' Method 8 is manual: it creates nbclasse classes with empty names, each holding a
            ' prompt in place of an expression, for the bounds to be typed in column 4.
            If ComboBox3.SelectedIndex = 8 Then
                ' Label9 is emptied. No break is built from the statistics here, so no range
                ' warning can be set in this mode.
                Label9.Text = ""
                ' nbclasse is the count picked in ComboBox4 without the 3-to-8 clamp used by
                ' methods 2 to 5.
                For i3 As Integer = 0 To nbclasse - 1
                    Dim v1 As String
                    ' Every category but the last gets the prompt in this If; the last one relies
                    ' on the carry-over described below.
                    If i3 < nbclasse - 1 Then
                        ' This reads as (LN = "FR") = True and gives the same result as the plain
                        ' test used elsewhere.
                        If LN = "FR" = True Then
                            v1 = " [Saisir les deux bornes séparées par un espace]"
                        Else
                            v1 = " [Enter the two class boundaries separated by a space]"
                        End If
                    End If
                    ' v1 is declared inside the loop body without an initialiser, and in VB such a
                    ' local keeps its value from the previous pass. The If above assigns nothing
                    ' on the last pass, so the last category reuses the prompt set on the pass
                    ' before it. With nbclasse = 1 no pass assigns v1, and that single category
                    ' gets Nothing as its expression.
                    activshapefile.Categories.Add(v1)
                    ' Names start empty, so column 3 of the grid is blank for every manual class.
                    activshapefile.Categories.Item(i3).Name = ""
                    ' The prompt text is stored as the Expression, so column 4 shows it in each
                    ' row, where the bounds are to be typed.
                    activshapefile.Categories.Item(i3).Expression = v1
                Next
            End If


            ' This runs for every method, including manual mode, whose prompt expressions have not
            ' been applied anywhere else.
            activshapefile.Categories.ApplyExpressions()


            ' Both colours at 0 is taken to mean that none has been chosen yet. The gradient then
            ' defaults to RGB(255, 255, 255) at the start and RGB(5, 5, 5) at the end, and
            ' memodegrad becomes 2. Pure black is also 0, so picking black for both ends counts as
            ' no choice and is replaced by these defaults.
            If cola = 0 And colb = 0 Then
                ' scheme keeps its stops between clicks, so it is cleared first and only the stops
                ' added below define the gradient.
                scheme.Clear()
                Dim a1 As Integer = 255
                Dim a2 As Integer = 255
                Dim a3 As Integer = 255
                ' RGB puts red in the low byte, so RGB(255, 255, 255) is 16777215. The Integer
                ' result is converted to UInt32 before it is stored in cola.
                cola = Convert.ToUInt32(RGB(a1, a2, a3))

                Dim b1 As Integer = 5
                Dim b2 As Integer = 5
                Dim b3 As Integer = 5
                ' RGB(5, 5, 5) is 5 + 5 × 256 + 5 × 65536 = 328965.
                colb = Convert.ToUInt32(RGB(b1, b2, b3))

                ' Stops at the two ends of the 0-to-1 range give a two-colour gradient from cola
                ' to colb.
                scheme.AddBreak(0, cola)
                scheme.AddBreak(1, colb)
                ' memodegrad 2 lies outside 9 to 12. A later click, with cola and colb now
                ' non-zero, takes the two-stop path in the Else branch.
                memodegrad = 2
                activshapefile.Categories.ApplyColorScheme(MapWinGIS.tkColorSchemeType.ctSchemeGraduated, scheme)
            Else
                ' In this branch cola and colb are used as they are stored, with the first stop at
                ' position 0.
                scheme.Clear()
                scheme.AddBreak(0, cola)
                ' memodegrad 9 to 12 adds colc as a middle stop at 0.5, giving a three-colour
                ' gradient; any other value uses two stops.
                If memodegrad = 9 Or memodegrad = 10 Or memodegrad = 11 Or memodegrad = 12 Then
                    scheme.AddBreak(0.5, colc)
                End If
                scheme.AddBreak(1, colb)
                activshapefile.Categories.ApplyColorScheme(MapWinGIS.tkColorSchemeType.ctSchemeGraduated, scheme)
                ' This redraws map 1 whatever tabactif is. The Select at the end redraws the map
                ' for the active tab.
                Principal.AxMap1.Redraw()
                ' Legend1 is refreshed together with map 1, so the legend shows the new category
                ' colours.
                Contrôle.Legend1.Refresh()
            End If


            ' nb has room for 1001 categories. Each category is counted with a full pass over the
            ' shapes, so the cost is categories times shapes. A shape whose ShapeCategory equals
            ' no category index is counted in no row.
            Dim nb(1000) As Integer
            ' m is a category index and ShapeCategory(n) the category assigned to shape n.
            ' Example: ShapeCategory values 0, 2, 0 and 1 over four shapes give nb(0) = 2, nb(1) =
            ' 1 and nb(2) = 1.
            For m = 0 To activshapefile.Categories.Count - 1
                For n = 0 To activshapefile.NumShapes - 1
                    If activshapefile.ShapeCategory(n) = m Then
                        cpt = cpt + 1
                    End If
                Next
                ' The count for category m is stored at index m, so the grid loop below reads it
                ' as nb(r).
                nb(m) = cpt
                ' cpt is reset after each store, so every count starts from 0.
                cpt = 0
            Next


            ' The grid rows were cleared at the start, so row r lines up with category r.
            For r As Integer = 0 To activshapefile.Categories.Count - 1
                ' l is the final label from the relabelling loop, or an empty name in manual mode.
                Dim l As String = activshapefile.Categories.Item(r).Name
                ' expr is the text that actually selects shapes; in manual mode it is the typing
                ' prompt.
                Dim expr As String = activshapefile.Categories.Item(r).Expression.ToString
                ' The colours come from VB's RGB, with red in the low byte, which is the order
                ' ColorTranslator.FromWin32 reads.
                Dim tstvarc As Integer = activshapefile.Categories.Item(r).DrawingOptions.FillColor
                Dim c As Color = ColorTranslator.FromWin32(CInt(tstvarc))
                Dim oo As Image
                ' Every row shows the same symbol: the image at ListView3's focused index, or the
                ' first image when no item has focus.
                If ListView3.FocusedItem Is Nothing Then
                    oo = ImageList1.Images(0)
                Else
                    oo = ImageList1.Images(ListView3.FocusedItem.Index)
                End If

                DataGridView2.Rows.Add()
                ' Columns 0 to 5 receive, in order: True, the symbol image, the category colour as
                ' the cell background, the label, the expression and the shape count.
                DataGridView2.Rows(r).Cells(0).Value = True
                DataGridView2.Rows(r).Cells(1).Value = oo
                DataGridView2.Rows(r).Cells(2).Style.BackColor = c
                DataGridView2.Rows(r).Cells(3).Value = l
                DataGridView2.Rows(r).Cells(4).Value = expr
                ' nb(r) is the count from the pass above. A class emptied by clamping, or one that
                ' matches no shape, shows 0.
                DataGridView2.Rows(r).Cells(5).Value = nb(r)
            Next

            ' In manual mode the selection is put on the first expression cell, where the bounds
            ' are typed.
            If ComboBox3.SelectedIndex = 8 Then
                ' Rows(0) exists as long as at least one category was created, which manual mode
                ' does whenever nbclasse is 1 or more.
                DataGridView2.Rows(0).Cells(4).Selected = True
            End If

            ' o receives the population variance computed above before testzero runs.
            o = var
            ' testzero is called only after o is set and the grid is filled.
            testzero()

            ' tabactif picks the map and legend to refresh. Tab 0 uses map 1 and tab 2 uses map 3.
            ' Tab 1 uses map 2 for Interfacex 0 to 3 and map 3 for Interfacex 4, and any other
            ' value refreshes nothing.
            Select Case tabactif
                Case 0
                    ' With tab 0, map 1 and Legend1 are redrawn. After the Else branch of the
                    ' colour step this is the second redraw of map 1 in this run.
                    Principal.AxMap1.Redraw()
                    Contrôle.Legend1.Refresh()
                Case 1
                    ' For tab 1, Interfacex values 0 to 3 redraw map 2 and its legend. Value 4
                    ' redraws map 3, and any other value redraws nothing.
                    If Interfacex = 0 Or Interfacex = 1 Or Interfacex = 3 Or Interfacex = 2 Then
                        Principal.AxMap2.Redraw()
                        Contrôle.Legend2.Refresh()
                    ElseIf Interfacex = 4 Then
                        Principal.AxMap3.Redraw()
                        Contrôle.Legend3.Refresh()
                    End If
                Case 2
                    ' Tab 2 redraws map 3 and Legend3, the same pair as tab 1 with Interfacex 4.
                    Principal.AxMap3.Redraw()
                    Contrôle.Legend3.Refresh()
            End Select

        Else
            ' This message appears when a field, a method or a class count is missing. Nothing
            ' else in the handler runs, so the categories and grid keep their previous state.
            If LN = "FR" = True Then
                MsgBox("Sélectionnez un champ, un mode de discrétisation et le nombre de classes")
            Else
                MsgBox("Select a field, a discretization mode and the number of classes")
            End If
        End If
    End Sub
End Class
