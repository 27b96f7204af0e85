Imports MapWinGIS
Imports System.Drawing.Color
Imports Accord.Statistics
Imports Accord.MachineLearning
Imports Accord.Math
Partial Public Class Grille_géo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole classification in one fixed order with no early exit: validation, statistics,
    ''' one mode block, label rewriting, expression application, colouring, grid filling, then layer
    ''' visibility and redraws. The statistics must come before the mode blocks, because every
    ''' manual mode reads min, max, moyenne or Et. The category collection must be empty before a
    ''' manual mode starts, because those blocks address the classes they add by position.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        ' All three selectors must have a selection: the field (ComboBox2), the mode (ComboBox3)
        ' and the class count (ComboBox4). VB's And evaluates all three tests rather than stopping
        ' at the first false one. When any selection is missing the user only gets the message
        ' box, but the redraw of the three maps at the end of the handler still runs.
        If ComboBox2.SelectedIndex <> -1 And ComboBox3.SelectedIndex <> -1 And ComboBox4.SelectedIndex <> -1 Then
            ' Puts the layer's default fill back to a standard fill before the categories are
            ' rebuilt, so the solid category colours set by the ramp further down are what the
            ' polygons show.
            shpgrillegeo2.DefaultDrawingOptions.FillType = tkFillType.ftStandard

            ' Generating categories on field 0 and clearing them straight after leaves the
            ' collection empty. What the rest of the handler relies on is that Count starts at 0,
            ' so the Add calls in the manual modes land at indices 0, 1, 2 and so on. Those are
            ' exactly the Item(n) indices the blocks then write Name and Expression to.
            shpgrillegeo2.Categories.Generate(0, 0, 5)
            shpgrillegeo2.Categories.Clear()
            ' The grid is emptied so that row i added at the end lines up with category i. A
            ' leftover row from a previous click would shift every colour, label and count by one
            ' row.
            DataGridView2.Rows.Clear()
            DataGridView2.Refresh()
            ' Both warning labels are reset here. Each mode clears Label9 again, but Label10 is
            ' only reset at this point, so a "maximum exceeded" message stays visible for the rest
            ' of the click whatever happens later.
            Label9.Text = ""
            Label10.Text = ""
            '--------------------------------------------Attribution de la variable à traiter
            Dim NomCol As String
            ' Numero is a fresh local, so it starts at 0 on every click. The search below only
            ' changes it on a name match, so with no match the column at index 0 is the one
            ' classified.
            Dim Numero As Integer


            ' The selected item is the field's display name. The search below turns it into the
            ' column index that CellValue, Sort and Generate need.
            Dim NomVar2 As String = ComboBox2.SelectedItem
            ' Names are compared exactly, and the loop exits on the first match, so if two fields
            ' share a name the lower index is used.
            For j As Integer = 0 To shpgrillegeo2.NumFields

                If shpgrillegeo2.Field(j).Name = NomVar2 Then
                    Numero = j
                    Exit For
                End If
            Next
            ' NomCol is read back from the field at Numero rather than taken from the combo box,
            ' so it names the column actually used, including the no-match case where Numero is 0.
            ' It is embedded as [NomCol] in every hand-written expression and removed again, as
            ' plain text, when labels are rebuilt.
            NomCol = shpgrillegeo2.Field(Numero).Name
            Dim varian As Double
            '--------------------------------------------Choix du nombre de classes
            nbclasse = CSng(ComboBox4.SelectedItem)
            shpgrillegeo2.Categories.Clear()


            Dim SFVar As Collection
            'nécessaire à la lecture du champ avant discrétisation / Gaussienne
            shpgrillegeo2.Sort(Numero, True)
            'ordonne les valeurs du champ par ordre croissant dans SF
            '-----------Début Gaussienne-----------------------------
            min = 1.0E+18
            ' Starting min at 1E18 and max at -1E18 lets the first cell value replace both. On a
            ' layer with no shapes the loop below never runs, so they keep these starting values
            ' and étendue becomes -2E18.
            max = -1.0E+18
            ' somme holds the running total for the mean. It must be reset here because it is not
            ' local to this procedure and would otherwise carry the previous click's total into
            ' the new mean.
            somme = 0.0#
            Dim pair As Boolean
            '-------------Distingue si pair ou non pour la médiane------
            If ((shpgrillegeo2.NumShapes) / 2) - Int((shpgrillegeo2.NumShapes) / 2) > 0 Then
                pair = False
            Else
                pair = True
            End If

            ' A single pass finds the minimum, the maximum and the sum together. The tests compare
            ' the raw CellValue results, and the extremes are stored through CDbl. For values 2, 4
            ' and 6 the pass ends with min 2, max 6 and somme 12.
            For ii As Integer = 0 To shpgrillegeo2.NumShapes - 1
                If shpgrillegeo2.CellValue(Numero, ii) < min Then

                    min = CDbl(shpgrillegeo2.CellValue(Numero, ii))

                End If
                If shpgrillegeo2.CellValue(Numero, ii) > max Then
                    max = CDbl(shpgrillegeo2.CellValue(Numero, ii))
                End If
                somme = somme + (shpgrillegeo2.CellValue(Numero, ii))
            Next
            '-----------Généralisation Médiane---------
            Dim min2 As Double
            ' Both arrays have NumShapes + 2 slots (indices 0 to N+1). ordre holds the unsorted
            ' copy at indices 0 to N-1, and ordr receives the sorted values at indices 1 to N,
            ' which is why the median indices below are 1-based.
            Dim ordr(shpgrillegeo2.NumShapes + 1) As Double
            Dim ordre(shpgrillegeo2.NumShapes + 1) As Double
            ' ordre is a working copy because the sort below overwrites each value it picks. The
            ' shapefile cells themselves are not touched.
            For i As Integer = 0 To shpgrillegeo2.NumShapes - 1
                ordre(i) = CDbl(shpgrillegeo2.CellValue(Numero, i))
            Next


            'tri par comparaison successive des valeurs du champ
            Dim ind As Integer
            ' This is a selection sort. Each of the N outer passes scans all N working values for
            ' the smallest one still in play, so the cost grows with N squared: 10,000 shapes mean
            ' 100 million comparisons before the median is known.
            For i As Integer = 1 To shpgrillegeo2.NumShapes
                ' min2 restarts at the same 1E18 value used to retire picked entries. The sort
                ' therefore assumes every field value is below 1E18, because a value at or above
                ' it could not be told apart from a retired slot.
                min2 = 1.0E+18
                For j As Integer = 0 To shpgrillegeo2.NumShapes - 1
                    ' With <=, the last of several equal minima in the scan is picked. Ties still
                    ' come out in order, because each pass retires only one slot. A retired slot
                    ' (1E18) passes the test only while min2 is still 1E18; any real value met
                    ' later in the scan lowers min2 and replaces it.
                    If ordre(j) <= min2 Then
                        min2 = ordre(j)
                        ind = j
                    End If
                Next
                ' ordr(i), with i starting at 1, receives the i-th smallest value. For inputs 7,
                ' 3, 5 the three passes give ordr(1) = 3, ordr(2) = 5 and ordr(3) = 7.
                ordr(i) = min2
                ' The literal equals the 1E18 starting value of min2. A retired slot therefore
                ' compares equal to that start value rather than below it, and so loses to any
                ' real value later in the same pass.
                ordre(ind) = 1000000000000000000 'valeur arbitrairement recodée pour ne pas être reprise lors du prochain tri

            Next
            ' With an odd count the median is ordr((N+1)/2): for 7, 3, 5 that is ordr(2) = 5. VB's
            ' / operator returns a Double, but N+1 is even in this branch, so the index is an
            ' exact whole number.
            If pair = False Then
                'médiane pour un nombre non pair d'individus
                'medianne est déclarée en global
                médiane = ordr((shpgrillegeo2.NumShapes + 1) / 2)
            Else
                'médiane pour un nombre pair d'individus
                Dim x1, x2 As Double
                ' For an even count the two middle values sit at N/2 and N/2+1 in the 1-based
                ' ordr. For 1, 4, 2, 8 the sorted values are 1, 2, 4, 8, so x1 = ordr(2) = 2 and
                ' x2 = ordr(3) = 4.
                x1 = ordr((shpgrillegeo2.NumShapes) / 2)
                x2 = ordr((shpgrillegeo2.NumShapes) / 2 + 1)
                ' The median is their average, 3 in that example. With zero shapes pair is True
                ' and the indices are 0 and 1, both slots still holding the array default 0, so
                ' médiane becomes 0.
                médiane = (x1 + x2) / 2
            End If

            '-----------Calcul de l'étendue et de la moyenne
            étendue = max - min
            ' moyenne divides the total by the shape count. With no shapes, somme is 0 and the
            ' Double division 0/0 gives NaN instead of raising an error. That NaN then flows into
            ' Et and into every break built from the mean.
            moyenne = somme / (shpgrillegeo2.NumShapes)
            ' compte keeps the shape count as the divisor of the variance below. It is not local
            ' to this procedure, so it keeps that value after the click.
            compte = shpgrillegeo2.NumShapes

            Dim val As Double
            Dim somme2 As Double
            'somme 2 pour la variance
            somme2 = 0.0#
            ' This needs a second pass over the cells because the mean must be known before the
            ' squared deviations can be summed; they cannot be collected in the min/max loop.
            For i As Integer = 0 To shpgrillegeo2.NumShapes - 1
                'calcul de la variance
                val = shpgrillegeo2.CellValue(Numero, i)
                ' For values 2, 4 and 6 with mean 4, the squared deviations are 4, 0 and 4, so
                ' somme2 ends at 8.
                somme2 = somme2 + (val - moyenne) * (val - moyenne)
            Next
            Dim variance As Double 'variance
            ' Dividing by compte (N) rather than N-1 gives the population variance: 8 / 3 ≈ 2.667
            ' in the example. The same value is copied into o near the end of the handler.
            variance = somme2 / compte
            ' Et is the population standard deviation, √2.667 ≈ 1.633 in the example. It is the
            ' step used by modes 2 and 4. Half of it is the step in modes 3 and 5.
            Et = Math.Sqrt(variance)
            '-----------fin calculs variance et ecart type-----------
            '-----------desaturation de la couleur attribuee au polygone--------
            shpgrillegeo2.DefaultDrawingOptions.FillGradientType = tkGradientType.gtLinear

            '--------------------CM--------------------
            If ComboBox3.SelectedIndex = 0 Then
                '---------------------initialisation du message affiche a l'utilisateur
                Label9.Text = ""

                ' Mode 0 hands the classing to the MapWinGIS generator, with classification type
                ' code 3, nbclasse classes and column Numero. The generator writes both the
                ' categories and their expressions, so the block below only adjusts the class
                ' count and the labels.
                shpgrillegeo2.Categories.Generate(Numero, 3, nbclasse)
                'parametre de shapefilecategories
                '0=quantiles
                '1=sous-ensemble avec intervalle spécifié
                '2=sous-ensemble avec intervalle spécifié
                '3=intervalles égaux
                '4=écarts types
                If shpgrillegeo2.Categories.Count > nbclasse Then
                    ' When the generator returns more classes than requested, the last two are
                    ' merged. Each expression is expected to contain one " AND " between a lower
                    ' and an upper condition. If the second-to-last is "A AND B" and the last is
                    ' "C AND D", the merged expression is "A AND D". An expression without " AND "
                    ' would leave splitii with a single element, and splitii(1) would throw.
                    Dim nomCat As String = shpgrillegeo2.Categories.Item(shpgrillegeo2.Categories.Count - 2).Expression
                    Dim nomCat2 As String = shpgrillegeo2.Categories.Item(shpgrillegeo2.Categories.Count - 1).Expression
                    Dim spliti() As String = Split(nomCat, " AND ")
                    Dim splitii() As String = Split(nomCat2, " AND ")
                    Dim newval As String = spliti(0) & " AND " & splitii(1)
                    ' The merged text goes into both Expression and Name, but the Name is rebuilt
                    ' by the label loop below. Only one merge happens per click, so a result two
                    ' classes over nbclasse still ends with one class more than requested.
                    shpgrillegeo2.Categories.Item(shpgrillegeo2.Categories.Count - 2).Expression = newval
                    shpgrillegeo2.Categories.Item(shpgrillegeo2.Categories.Count - 2).Name = newval
                    'Maj de la base de données
                    shpgrillegeo2.Categories.Remove(shpgrillegeo2.Categories.Count - 1)
                End If

                ' Mode 0 applies its expressions right away. The ApplyExpressions that follows all
                ' the mode blocks runs again anyway, so shape assignment reflects the final
                ' expressions in every mode.
                shpgrillegeo2.Categories.ApplyExpressions()
                ' Tcol_alea is a 51-slot buffer for the numbers found in one expression. Only
                ' slots 0 and 1 go into a label, so each expression is expected to give its lower
                ' bound first and its upper bound second.
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                ' In this mode the slot counter valc is a Double used as an array index. VB
                ' converts it to an Integer at each use, which is exact for the small whole
                ' numbers 0, 1, 2 it holds.
                Dim valc As Double = 0.0#

                ' This label loop appears, with small differences, in every mode except the custom
                ' one. It reads a category's expression, strips it down to its bare numbers, and
                ' rewrites Name as an interval such as [0 ; 10[ for every class but the last and
                ' [90 ; 100] for the last.
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString

                    ' The replacements run in a fixed order. Brackets go first, so the bare field
                    ' name can then be removed. "<" goes before "<=", so "<=" is already reduced
                    ' to "=" and disappears at the "=" step. With a field POP, "[POP]>=10 AND
                    ' [POP]<20" is reduced to the numbers 10 and 20 separated by spaces.
                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")
                    ' The decimal point becomes a comma, so the tokens read as numbers under a
                    ' culture that uses the comma as its decimal separator. IsNumeric and CDbl
                    ' both follow the current culture, so this step depends on it.
                    exprs = Replace(exprs, ".", ",")

                    ' Name holds the stripped text only so the next line can split it. It is
                    ' overwritten with the interval label at the end of the same iteration.
                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    ' Splitting on single spaces leaves many empty tokens where operators and the
                    ' field name were removed. IsNumeric rejects those, so only the numbers are
                    ' kept, in the order they appear.
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0.0#
                    ' k walks over every token while valc counts only the numeric ones. The first
                    ' number therefore lands in slot 0 and the second in slot 1, however many
                    ' empty tokens lie between them.
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            ' Mode 0 stores each token without rounding, converting it from text
                            ' to Double implicitly, so its labels keep every digit the generator
                            ' wrote. The other modes round to two decimals.
                            Tcol_alea(valc) = (bornes(k))
                            valc = valc + 1
                        End If
                    Next
                    ' Every class but the last gets a half-open label [a ; b[, matching its "<"
                    ' upper test. The last class gets a closed label [a ; b], matching its "<="
                    ' upper test, so the labels show which class holds the maximum.
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If
                Next

                ' vardiscret2 is called only after the classes and their final labels are in
                ' place. Every mode except the custom-interval one does the same at the end of its
                ' block.
                vardiscret2()
            End If
            '--------------------EI CONSTANTE--------------------
            If ComboBox3.SelectedIndex = 1 Then

                Label9.Text = ""

                ' Mode 1 asks the generator for nbclasse classes with type code 2. Unlike mode 0,
                ' there is no merging of surplus classes and no ApplyExpressions inside the block;
                ' shapes are assigned by the call that follows all the modes.
                shpgrillegeo2.Categories.Generate(Numero, 2, nbclasse)
                'parametre de shapefilecategories
                '0=quantiles
                '1=sous-ensemble avec intervalle spécifié
                '2=sous-ensemble avec intervalle spécifié
                '3=intervalles égaux
                '4=écarts types
                Dim Tcol_alea(50) As Double
                Dim compt As Integer = 0
                Dim nbc As Int64 = shpgrillegeo2.Categories.Count
                Dim exprs As String
                Dim bornes As String()

                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString
                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")

                    exprs = Replace(exprs, ".", ",")
                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    ' compt does the job valc does in the other modes. It restarts at 0 for each
                    ' category, so that category's lower bound lands in slot 0 and its upper bound
                    ' in slot 1.
                    compt = 0

                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            ' Each bound is rounded to two decimals for display only. The token
                            ' "12,3456" becomes 12.35 and is written back using the current
                            ' culture's formatting. The category's expression keeps the
                            ' generator's full value.
                            Tcol_alea(compt) = Math.Round(CDbl(bornes(k)), 2)
                            compt = compt + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next

                vardiscret2()
            End If

            '---------------------("Rupture naturelle")
            If ComboBox3.SelectedIndex = 2 Then
                '--------------------Initialisation du message affiché à l'utilisateur
                Label9.Text = ""
                ' Mode 2 applies the colour scheme while the category collection is still empty.
                ' The colours that reach the map come from the ApplyColorScheme call after all the
                ' modes, once the classes exist.
                shpgrillegeo2.Categories.ApplyColorScheme(1, scheme)

                ' The class count is clamped to 3..8 because the blocks below only cover three to
                ' eight classes: 9 to 12 become 8, and 1 or 2 become 3. Writing SelectedItem also
                ' changes the combo box display. A count outside 1 to 12 matches no block, so no
                ' category is added.
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If
                'inf. à 3 ecart-types
                If ComboBox4.SelectedItem = "3" Then
                    'calculs des bornes
                    Dim bonss1 As Double = moyenne - 0.5 * Et
                    ' Three classes put two breaks half a standard deviation either side of the
                    ' mean, so the middle class is one Et wide. A mean of 50 with Et 10 gives
                    ' breaks 45 and 55.
                    Dim bonss2 As Double = moyenne + 0.5 * Et
                    'arrondis des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    ' Rounding to seven decimals trims floating-point noise from the breaks, for
                    ' example 0.30000000000000004 becomes 0.3, which keeps the expression text
                    ' short and the labels clean.
                    bonss2 = Math.Round(bonss2, 7)
                    'test si inférieur à la valeur minimum du fichier
                    If bonss1 < min Then
                        ' A break below the data minimum is raised to min and reported in Label9.
                        ' The first class then becomes [min, min), which no shape can satisfy.
                        ' Mean 5, Et 20 and min 2 give bonss1 = -5, replaced by 2.
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    'test si supérieur à la valeur maximum du fichier
                    If bonss2 > max Then
                        ' A break above the data maximum is pushed to max + 1 and reported in
                        ' Label10. The class that starts there can hold no shape. The +1 keeps the
                        ' break strictly above max, so a shape equal to max stays in the class
                        ' before, whose upper test is "<".
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-Concaténation de tous les éléments sous format texte-----
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    ' Neighbouring expressions share their break: one class ends with "<" at the
                    ' value where the next begins with ">=", so each value falls in exactly one
                    ' class. Only the last class uses "<=", so max itself is included. The outer
                    ' ends are the data min and max, not clamped breaks.
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    ' ToString("R") writes each Double in round-trip form, so the expression tests
                    ' against exactly the computed break rather than a shortened display of it.
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '---------------Insériion des valeurs dans le Shapefile
                    shpgrillegeo2.Categories.Add(b1)
                    ' Add appends to the collection. Because the collection was cleared before the
                    ' modes run, the category just added is at index 0, and the Item(0), Item(1)
                    ' and later writes depend on that order.
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    ' Expression is what decides class membership. The Name written alongside it
                    ' is replaced by the label loop that runs after the class blocks.
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If
                'inf. à 4 ecart-types
                If ComboBox4.SelectedItem = "4" Then
                    '------------------------calculs des bornes---------------------
                    Dim bonss1 As Double = moyenne - 1 * Et
                    ' Four classes use breaks at mean - Et, mean and mean + Et, so the two inner
                    ' classes are each one Et wide. A mean of 50 with Et 10 gives 40, 50 and 60.
                    Dim bonss2 As Double = moyenne
                    Dim bonss3 As Double = moyenne + 1 * Et
                    '--------------------arrondis des bornes-----------------------
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)

                    ' Every break is tested against min and, separately, against max. Clamping
                    ' keeps the breaks in non-decreasing order, so several can collapse onto min
                    ' (or onto max + 1) and leave empty classes side by side.
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    ' The max tests run after the min tests. While min ≤ max, no break can be both
                    ' below min and above max, so the two groups of tests never act on the same
                    ' break.
                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    ' b2 up to the next-to-last expression run from break to break. With breaks
                    ' 40, 50 and 60, the four expressions cover [min,40), [40,50), [50,60) and
                    ' [60,max].
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile---------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If
                'inf. à 5 ecart-types
                If ComboBox4.SelectedItem = "5" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 1.5 * Et
                    ' Five classes place breaks at ±0.5 Et and ±1.5 Et around the mean, giving a
                    ' central class one Et wide centred on the mean. A mean of 50 with Et 10 gives
                    ' 35, 45, 55 and 65.
                    Dim bonss2 As Double = moyenne - 0.5 * Et
                    Dim bonss3 As Double = moyenne + 0.5 * Et
                    Dim bonss4 As Double = moyenne + 1.5 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If

                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "6" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 2 * Et
                    ' Six classes use whole multiples of Et: mean - 2Et, mean - Et, mean, mean +
                    ' Et and mean + 2Et. A mean of 50 with Et 10 gives 30, 40, 50, 60 and 70.
                    Dim bonss2 As Double = moyenne - 1 * Et
                    Dim bonss3 As Double = moyenne
                    Dim bonss4 As Double = moyenne + 1 * Et
                    Dim bonss5 As Double = moyenne + 2 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    ' With a wide spread the outer breaks overshoot the data. Mean 50, Et 30 and
                    ' max 90 give mean + 2Et = 110, which is replaced by 91, so the last class
                    ' [91, 90] matches nothing and Label10 reports it.
                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    ' The sixth expression is the only one closed with "<=", so it alone can
                    ' include a value equal to max, unless its own lower break was pushed to max +
                    ' 1.
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "7" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 2.5 * Et
                    ' Seven classes use the odd half-multiples ±0.5, ±1.5 and ±2.5 Et, so, as with
                    ' three and five classes, the mean sits in the middle of the central class. A
                    ' mean of 50 with Et 10 gives 25, 35, 45, 55, 65 and 75.
                    Dim bonss2 As Double = moyenne - 1.5 * Et
                    Dim bonss3 As Double = moyenne - 0.5 * Et
                    Dim bonss4 As Double = moyenne + 0.5 * Et
                    Dim bonss5 As Double = moyenne + 1.5 * Et
                    Dim bonss6 As Double = moyenne + 2.5 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "8" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 3 * Et
                    ' Eight classes use whole multiples up to ±3 Et, with the mean as the middle
                    ' break. A mean of 50 with Et 10 gives 20, 30, 40, 50, 60, 70 and 80.
                    Dim bonss2 As Double = moyenne - 2 * Et
                    Dim bonss3 As Double = moyenne - 1 * Et
                    Dim bonss4 As Double = moyenne
                    Dim bonss5 As Double = moyenne + 1 * Et
                    Dim bonss6 As Double = moyenne + 2 * Et
                    Dim bonss7 As Double = moyenne + 3 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    bonss7 = Math.Round(bonss7, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss7 < min Then
                        bonss7 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    ' The clamps act on each break separately. With mean 50, Et 30, min 0 and max
                    ' 90, the breaks -40 and -10 become 0, while 110 and 140 become 91. That
                    ' leaves classes 1, 2, 7 and 8 as ranges no shape can fall into, with both
                    ' labels set.
                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss7 > max Then
                        bonss7 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss7.ToString("R")
                    Dim b8 As String = "[" & NomCol & "]" & ">=" & bonss7.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7

                    shpgrillegeo2.Categories.Add(b8)
                    shpgrillegeo2.Categories.Item(7).Name = b8
                    shpgrillegeo2.Categories.Item(7).Expression = b8
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                ' After the class block, the shared label loop runs over whatever categories were
                ' added. If ComboBox4 held a count with no block, Count is 0, the loop does
                ' nothing, and vardiscret2 still runs.
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                Dim valc As Integer = 0
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString

                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")
                    exprs = Replace(exprs, ".", ",")

                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            ' Bounds are rounded to two decimals for the label, while the
                            ' expression keeps the seven-decimal break. For example, 45.123456 is
                            ' shown as 45.12 written with the current culture's separator.
                            Tcol_alea(valc) = Math.Round(CDbl(bornes(k)), 2)
                            valc = valc + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next

                vardiscret2()
            End If

            '--------------------Mode médian--------------------
            If ComboBox3.SelectedIndex = 3 Then

                Label9.Text = ""

                '--------------------Initialisation du message affiché à l'utilisateur
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ' This is the same clamping as in mode 2: the blocks below only exist for
                    ' three to eight classes, so other counts are pulled into that range first.
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If

                ' varian is half the standard deviation, not a variance. With Et 10 it is 5, so
                ' each break in this mode sits twice as close to the mean as the matching break in
                ' mode 2.
                varian = Et / (2) 'Car distance avec valeurs des echantillons

                If ComboBox4.SelectedItem = "3" Then
                    'calculs des bornes
                    Dim bonss1 As Double = moyenne - 0.5 * (varian)
                    ' Three classes here give breaks at mean ± 0.25 Et. A mean of 50 with Et 10
                    ' gives 47.5 and 52.5, so the central class is 5 wide.
                    Dim bonss2 As Double = moyenne + 0.5 * (varian)
                    'arrondis des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    'test si inférieur à la valeur minimum du fichier
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    'test si supérieur à la valeur maximum du fichier
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-Concaténation de tous les éléments sous format texte-----
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '---------------Insériion des valeurs dans le Shapefile
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If
                If ComboBox4.SelectedItem = "4" Then
                    '------------------------calculs des bornes---------------------
                    Dim bonss1 As Double = moyenne - 1 * (varian)
                    ' Four classes use mean - Et/2, mean and mean + Et/2. A mean of 50 with Et 10
                    ' gives 45, 50 and 55.
                    Dim bonss2 As Double = moyenne
                    Dim bonss3 As Double = moyenne + 1 * (varian)
                    '--------------------arrondis des bornes-----------------------
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)

                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile---------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "5" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 1.5 * (varian)
                    ' Five classes use ±0.25 Et and ±0.75 Et around the mean. A mean of 50 with Et
                    ' 10 gives 42.5, 47.5, 52.5 and 57.5.
                    Dim bonss2 As Double = moyenne - 0.5 * (varian)
                    Dim bonss3 As Double = moyenne + 0.5 * (varian)
                    Dim bonss4 As Double = moyenne + 1.5 * (varian)
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If

                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "6" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 2 * (varian)
                    ' Six classes use the mean, ±Et/2 and ±Et. A mean of 50 with Et 10 gives 40,
                    ' 45, 50, 55 and 60.
                    Dim bonss2 As Double = moyenne - 1 * (varian)
                    Dim bonss3 As Double = moyenne
                    Dim bonss4 As Double = moyenne + 1 * (varian)
                    Dim bonss5 As Double = moyenne + 2 * (varian)
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "7" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 2.5 * (varian)
                    ' Seven classes use ±0.25, ±0.75 and ±1.25 Et. A mean of 50 with Et 10 gives
                    ' 37.5 to 62.5 in steps of 5.
                    Dim bonss2 As Double = moyenne - 1.5 * (varian)
                    Dim bonss3 As Double = moyenne - 0.5 * (varian)
                    Dim bonss4 As Double = moyenne + 0.5 * (varian)
                    Dim bonss5 As Double = moyenne + 1.5 * (varian)
                    Dim bonss6 As Double = moyenne + 2.5 * (varian)
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "8" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = moyenne - 3 * (varian)
                    ' Eight classes use the mean and ±0.5, ±1 and ±1.5 Et. A mean of 50 with Et 10
                    ' gives 35 to 65 in steps of 5. Because these breaks are narrower, they reach
                    ' min or max less often than in mode 2.
                    Dim bonss2 As Double = moyenne - 2 * (varian)
                    Dim bonss3 As Double = moyenne - 1 * (varian)
                    Dim bonss4 As Double = moyenne
                    Dim bonss5 As Double = moyenne + 1 * (varian)
                    Dim bonss6 As Double = moyenne + 2 * (varian)
                    Dim bonss7 As Double = moyenne + 3 * (varian)
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    bonss7 = Math.Round(bonss7, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss7 < min Then
                        bonss7 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss7 > max Then
                        bonss7 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss7.ToString("R")
                    Dim b8 As String = "[" & NomCol & "]" & ">=" & bonss7.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7

                    shpgrillegeo2.Categories.Add(b8)
                    shpgrillegeo2.Categories.Item(7).Name = b8
                    shpgrillegeo2.Categories.Item(7).Expression = b8
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                ' This is the same label loop as in the modes above, run over the classes this
                ' mode added. It produces [a ; b[ for inner classes and [a ; b] for the last one.
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                Dim valc As Integer = 0
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString

                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")
                    exprs = Replace(exprs, ".", ",")

                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            Tcol_alea(valc) = Math.Round(CDbl(bornes(k)), 2)
                            valc = valc + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next

                vardiscret2()
            End If

            '---------------------Valeurs a mêmes intervalles (proportions égales)
            If ComboBox3.SelectedIndex = 4 Then
                Label9.Text = ""
                ' Mode 4 centres its breaks on 0 instead of the mean, with a step of one Et. As in
                ' mode 2, this colour scheme call happens while the collection is still empty.
                shpgrillegeo2.Categories.ApplyColorScheme(1, scheme)
                '--------------------Initialisation du message affiché à l'utilisateur
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ' The class count is clamped to 3..8 before the blocks below, exactly as in
                    ' the mean-centred modes.
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If

                If ComboBox4.SelectedItem = "3" Then
                    'calculs des bornes
                    Dim bonss1 As Double = 0 - 0.5 * Et
                    ' Three classes use ±0.5 Et around zero. For a field with only positive
                    ' values, say min 3 and Et 10, the lower break -5 is raised to 3, so the first
                    ' class [3,3) is empty and Label9 reports it.
                    Dim bonss2 As Double = 0 + 0.5 * Et
                    'arrondis des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    'test si inférieur à la valeur minimum du fichier
                    If bonss1 < min Then
                        ' In the zero-centred modes the min test matters most. When every value is
                        ' positive, every negative break collapses onto min, and the classes
                        ' between those breaks are empty.
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    'test si supérieur à la valeur maximum du fichier
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-Concaténation de tous les éléments sous format texte-----
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '---------------Insériion des valeurs dans le Shapefile
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If
                If ComboBox4.SelectedItem = "4" Then
                    '------------------------calculs des bornes---------------------
                    Dim bonss1 As Double = 0 - 1 * Et
                    ' Four classes use -Et, 0 and +Et. bonss2 is exactly 0, so when min is above 0
                    ' it is raised along with bonss1. Min 3 and Et 10 give breaks 3, 3 and 10, and
                    ' classes [3,3), [3,3), [3,10) and [10,max].
                    Dim bonss2 As Double = 0
                    Dim bonss3 As Double = 0 + 1 * Et
                    '--------------------arrondis des bornes-----------------------
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)

                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile---------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "5" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 1.5 * Et
                    ' Five classes use ±0.5 Et and ±1.5 Et around zero. With Et 10 that gives -15,
                    ' -5, 5 and 15, and any of them below min or above max is clamped as before.
                    Dim bonss2 As Double = 0 - 0.5 * Et
                    Dim bonss3 As Double = 0 + 0.5 * Et
                    Dim bonss4 As Double = 0 + 1.5 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If

                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "6" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 2 * Et
                    ' Six classes use 0, ±Et and ±2Et. With Et 10 that gives -20, -10, 0, 10 and
                    ' 20.
                    Dim bonss2 As Double = 0 - 1 * Et
                    Dim bonss3 As Double = 0
                    Dim bonss4 As Double = 0 + 1 * Et
                    Dim bonss5 As Double = 0 + 2 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "7" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 2.5 * Et
                    ' Seven classes use ±0.5, ±1.5 and ±2.5 Et around zero. With Et 10 that gives
                    ' -25 to 25 in steps of 10.
                    Dim bonss2 As Double = 0 - 1.5 * Et
                    Dim bonss3 As Double = 0 - 0.5 * Et
                    Dim bonss4 As Double = 0 + 0.5 * Et
                    Dim bonss5 As Double = 0 + 1.5 * Et
                    Dim bonss6 As Double = 0 + 2.5 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "8" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 3 * Et
                    ' Eight classes use 0 and ±1, ±2 and ±3 Et. With Et 10 that gives -30 to 30 in
                    ' steps of 10.
                    Dim bonss2 As Double = 0 - 2 * Et
                    Dim bonss3 As Double = 0 - 1 * Et
                    Dim bonss4 As Double = 0
                    Dim bonss5 As Double = 0 + 1 * Et
                    Dim bonss6 As Double = 0 + 2 * Et
                    Dim bonss7 As Double = 0 + 3 * Et
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    bonss7 = Math.Round(bonss7, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss7 < min Then
                        bonss7 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss7 > max Then
                        bonss7 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss7.ToString("R")
                    Dim b8 As String = "[" & NomCol & "]" & ">=" & bonss7.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7

                    shpgrillegeo2.Categories.Add(b8)
                    shpgrillegeo2.Categories.Item(7).Name = b8
                    shpgrillegeo2.Categories.Item(7).Expression = b8
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                ' This label loop reads whatever expressions the block above produced, including
                ' those whose breaks were clamped. Collapsed classes therefore show labels such as
                ' [3 ; 3[.
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                Dim valc As Integer = 0
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString

                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")
                    exprs = Replace(exprs, ".", ",")

                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            Tcol_alea(valc) = Math.Round(CDbl(bornes(k)), 2)
                            valc = valc + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next

                vardiscret2()
            End If

            '-------------------------Quantiles (proportions différentes)---
            If ComboBox3.SelectedIndex = 5 Then
                Label9.Text = ""

                '--------------------Initialisation du message affiché à l'utilisateur
                If ComboBox4.SelectedItem = "9" Or ComboBox4.SelectedItem = "10" Or ComboBox4.SelectedItem = "11" Or ComboBox4.SelectedItem = "12" Then
                    ComboBox4.SelectedItem = "8"
                End If

                If ComboBox4.SelectedItem = "1" Or ComboBox4.SelectedItem = "2" Then
                    ComboBox4.SelectedItem = "3"
                End If
                Dim varian2 As Double
                ' Mode 5 combines the zero centre of mode 4 with the half-Et step of mode 3.
                ' varian2 is Et / 2, so with Et 10 the step is 5.
                varian2 = Et / (2) 'Car distance avec valeurs des echantillons

                If ComboBox4.SelectedItem = "3" Then
                    'calculs des bornes
                    Dim bonss1 As Double = 0 - 0.5 * varian2
                    ' Three classes use ±0.25 Et around zero, which is -2.5 and 2.5 when Et is 10.
                    Dim bonss2 As Double = 0 + 0.5 * varian2
                    'arrondis des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    'test si inférieur à la valeur minimum du fichier
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    'test si supérieur à la valeur maximum du fichier
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-Concaténation de tous les éléments sous format texte-----
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '---------------Insériion des valeurs dans le Shapefile
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If
                If ComboBox4.SelectedItem = "4" Then
                    '------------------------calculs des bornes---------------------
                    Dim bonss1 As Double = 0 - 1 * varian2
                    ' Four classes use -Et/2, 0 and +Et/2, which is -5, 0 and 5 when Et is 10.
                    Dim bonss2 As Double = 0
                    Dim bonss3 As Double = 0 + 1 * varian2
                    '--------------------arrondis des bornes-----------------------
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)

                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile---------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "5" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 1.5 * varian2
                    ' Five classes use ±0.25 and ±0.75 Et around zero, which is -7.5, -2.5, 2.5
                    ' and 7.5 when Et is 10.
                    Dim bonss2 As Double = 0 - 0.5 * varian2
                    Dim bonss3 As Double = 0 + 0.5 * varian2
                    Dim bonss4 As Double = 0 + 1.5 * varian2
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If

                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "6" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 2 * varian2
                    ' Six classes use 0, ±Et/2 and ±Et, which is -10, -5, 0, 5 and 10 when Et is
                    ' 10.
                    Dim bonss2 As Double = 0 - 1 * varian2
                    Dim bonss3 As Double = 0
                    Dim bonss4 As Double = 0 + 1 * varian2
                    Dim bonss5 As Double = 0 + 2 * varian2
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If


                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "7" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 2.5 * varian2
                    ' Seven classes use ±0.25, ±0.75 and ±1.25 Et, which is -12.5 to 12.5 in steps
                    ' of 5 when Et is 10.
                    Dim bonss2 As Double = 0 - 1.5 * varian2
                    Dim bonss3 As Double = 0 - 0.5 * varian2
                    Dim bonss4 As Double = 0 + 0.5 * varian2
                    Dim bonss5 As Double = 0 + 1.5 * varian2
                    Dim bonss6 As Double = 0 + 2.5 * varian2
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                If ComboBox4.SelectedItem = "8" Then
                    'calculs des bornes-----------
                    Dim bonss1 As Double = 0 - 3 * varian2
                    ' Eight classes use 0 and ±0.5, ±1 and ±1.5 Et, which is -15 to 15 in steps of
                    ' 5 when Et is 10.
                    Dim bonss2 As Double = 0 - 2 * varian2
                    Dim bonss3 As Double = 0 - 1 * varian2
                    Dim bonss4 As Double = 0
                    Dim bonss5 As Double = 0 + 1 * varian2
                    Dim bonss6 As Double = 0 + 2 * varian2
                    Dim bonss7 As Double = 0 + 3 * varian2
                    'arrondi des bornes
                    bonss1 = Math.Round(bonss1, 7)
                    bonss2 = Math.Round(bonss2, 7)
                    bonss3 = Math.Round(bonss3, 7)
                    bonss4 = Math.Round(bonss4, 7)
                    bonss5 = Math.Round(bonss5, 7)
                    bonss6 = Math.Round(bonss6, 7)
                    bonss7 = Math.Round(bonss7, 7)
                    'test si hors bornes************************************************************
                    If bonss1 < min Then
                        bonss1 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss2 < min Then
                        bonss2 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss3 < min Then
                        bonss3 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss4 < min Then
                        bonss4 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss5 < min Then
                        bonss5 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss6 < min Then
                        bonss6 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If
                    If bonss7 < min Then
                        bonss7 = min
                        Label9.Text = "Valeur minimum dépassée"
                    End If

                    If bonss1 > max Then
                        bonss1 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss2 > max Then
                        bonss2 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss3 > max Then
                        bonss3 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss4 > max Then
                        bonss4 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss5 > max Then
                        bonss5 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss6 > max Then
                        bonss6 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    If bonss7 > max Then
                        bonss7 = max + 1
                        Label10.Text = "Valeur maximum dépassée"
                    End If
                    '-----------------Concaténation de tous les éléments sous format texte-----------------------
                    Dim b1 As String = "[" & NomCol & "]" & ">=" & min.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss1.ToString("R")
                    Dim b2 As String = "[" & NomCol & "]" & ">=" & bonss1.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss2.ToString("R")
                    Dim b3 As String = "[" & NomCol & "]" & ">=" & bonss2.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss3.ToString("R")
                    Dim b4 As String = "[" & NomCol & "]" & ">=" & bonss3.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss4.ToString("R")
                    Dim b5 As String = "[" & NomCol & "]" & ">=" & bonss4.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss5.ToString("R")
                    Dim b6 As String = "[" & NomCol & "]" & ">=" & bonss5.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss6.ToString("R")
                    Dim b7 As String = "[" & NomCol & "]" & ">=" & bonss6.ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonss7.ToString("R")
                    Dim b8 As String = "[" & NomCol & "]" & ">=" & bonss7.ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & max.ToString("R")
                    '--------------------Insério des valeurs dans le Shapefile--------------------------
                    shpgrillegeo2.Categories.Add(b1)
                    shpgrillegeo2.Categories.Item(0).Name = b1
                    shpgrillegeo2.Categories.Item(0).Expression = b1

                    shpgrillegeo2.Categories.Add(b2)
                    shpgrillegeo2.Categories.Item(1).Name = b2
                    shpgrillegeo2.Categories.Item(1).Expression = b2

                    shpgrillegeo2.Categories.Add(b3)
                    shpgrillegeo2.Categories.Item(2).Name = b3
                    shpgrillegeo2.Categories.Item(2).Expression = b3

                    shpgrillegeo2.Categories.Add(b4)
                    shpgrillegeo2.Categories.Item(3).Name = b4
                    shpgrillegeo2.Categories.Item(3).Expression = b4

                    shpgrillegeo2.Categories.Add(b5)
                    shpgrillegeo2.Categories.Item(4).Name = b5
                    shpgrillegeo2.Categories.Item(4).Expression = b5

                    shpgrillegeo2.Categories.Add(b6)
                    shpgrillegeo2.Categories.Item(5).Name = b6
                    shpgrillegeo2.Categories.Item(5).Expression = b6

                    shpgrillegeo2.Categories.Add(b7)
                    shpgrillegeo2.Categories.Item(6).Name = b7
                    shpgrillegeo2.Categories.Item(6).Expression = b7

                    shpgrillegeo2.Categories.Add(b8)
                    shpgrillegeo2.Categories.Item(7).Name = b8
                    shpgrillegeo2.Categories.Item(7).Expression = b8
                    shpgrillegeo2.Categories.ApplyExpressions()
                End If

                ' This is the shared label loop again, followed by vardiscret2, the same ending as
                ' the other statistics-based modes.
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                Dim valc As Integer = 0
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString

                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")
                    exprs = Replace(exprs, ".", ",")

                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            Tcol_alea(valc) = Math.Round(CDbl(bornes(k)), 2)
                            valc = valc + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next

                vardiscret2()

            End If

            '--------------------Ajusté (Jenks)
            If ComboBox3.SelectedIndex = 6 Then
                Label9.Text = ""

                ' Mode 6 asks the generator for nbclasse classes with type code 0 and then only
                ' rewrites the labels. There is no merging of surplus classes and no clamping of
                ' the class count here.
                shpgrillegeo2.Categories.Generate(Numero, 0, nbclasse)
                'parametre de shapefilecategories
                '0=quantiles
                '1=sous-ensemble avec intervalle spécifié
                '2=sous-ensemble avec intervalle spécifié
                '3=intervalles égaux
                '4=écarts types
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                Dim valc As Integer = 0
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString
                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")

                    exprs = Replace(exprs, ".", ",")
                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            Tcol_alea(valc) = Math.Round(CDbl(bornes(k)), 2)
                            valc = valc + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next
                vardiscret2()
            End If
            '--------------------Intervalles équidistants
            If ComboBox3.SelectedIndex = 7 Then
                Label9.Text = ""

                '---Recherche du min et max
                min = 1.0E+18
                ' Mode 7 recomputes min and max from the cells, starting from the same 1E18 values
                ' as the first pass, so it stores the same extremes in the values shared with the
                ' rest of the form.
                max = -1.0E+18

                For ii As Integer = 0 To shpgrillegeo2.NumShapes - 1
                    If shpgrillegeo2.CellValue(Numero, ii) < min Then
                        min = CDbl(shpgrillegeo2.CellValue(Numero, ii))
                    End If
                    If shpgrillegeo2.CellValue(Numero, ii) > max Then
                        max = CDbl(shpgrillegeo2.CellValue(Numero, ii))
                    End If
                Next

                ' étendue_equi is the data range, max - min, local to this mode. It is the total
                ' width that the classes below share out.
                Dim étendue_equi As Double = max - min

                ' The count is parsed directly from the combo box text with Integer.Parse, so this
                ' mode is not clamped to 3..8. Text that is not a whole number throws a
                ' FormatException. The bonsl array below has 16 slots, which limits the usable
                ' count to 15.
                Dim intervalle As Integer = Integer.Parse(ComboBox4.SelectedItem) 'On accepte d'écrire le nombre de classe désiré 
                Dim som As Integer = 0
                ' som is the triangular number 1 + 2 + ... + n = n(n+1)/2. For 4 classes it is 10.
                For ND As Integer = 1 To intervalle
                    som = som + ND
                Next
                ' tamp is the width unit. The k-th class is k units wide, so the n widths add up
                ' to som units, which is the whole range. A range of 30 with 4 classes gives tamp
                ' = 3.
                Dim tamp As Double = étendue_equi / som

                Dim bonsl(15) As Double
                bonsl(0) = min
                ' Each break adds vt units to the previous one. Starting from min 0 with tamp 3,
                ' the breaks are 3, 9 and 18, giving widths of 3, 6 and 9.
                For vt As Integer = 1 To intervalle - 1
                    bonsl(vt) = bonsl(vt - 1) + (vt) * tamp
                Next
                ' The top break is set to max directly rather than computed, so rounding error in
                ' tamp cannot leave the highest values outside every class. In exact arithmetic
                ' the last class is n units wide: 18 to 30, 12 units, in the example.
                bonsl(intervalle) = max

                Dim bornes1 As String

                ' Each pass writes one expression per class. The tv test gives "<" for every class
                ' but the last and "<=" for the last, so max falls in the final class. With n = 1
                ' the break loop is skipped and the single class is [min, max].
                For tv As Integer = 0 To intervalle - 1
                    If tv < intervalle - 1 Then
                        bornes1 = "[" & NomCol & "]" & ">=" & bonsl(tv).ToString("R") & " AND " & "[" & NomCol & "]" & "<" & bonsl(tv + 1).ToString("R")

                        shpgrillegeo2.Categories.Add(bornes1)
                        shpgrillegeo2.Categories.Item(tv).Name = bornes1
                        shpgrillegeo2.Categories.Item(tv).Expression = bornes1
                    Else
                        bornes1 = "[" & NomCol & "]" & ">=" & bonsl(tv).ToString("R") & " AND " & "[" & NomCol & "]" & "<=" & bonsl(tv + 1).ToString("R")
                        shpgrillegeo2.Categories.Add(bornes1)
                        shpgrillegeo2.Categories.Item(tv).Name = bornes1
                        shpgrillegeo2.Categories.Item(tv).Expression = bornes1
                    End If
                Next

                ' Expressions are applied here, so shapes are assigned before the labels and the
                ' grid are built. The general ApplyExpressions after the modes runs once more.
                shpgrillegeo2.Categories.ApplyExpressions()
                Dim Tcol_alea(50) As Double
                Dim exprs As String
                Dim bornes As String()
                Dim valc As Integer = 0
                ' The label loop turns the equal-step expressions into labels. Example: breaks 0,
                ' 3, 9, 18 and 30 give [0 ; 3[, [3 ; 9[, [9 ; 18[ and [18 ; 30].
                For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                    exprs = shpgrillegeo2.Categories.Item(i).Expression.ToString

                    exprs = Replace(exprs, "[", "")
                    exprs = Replace(exprs, "]", "")
                    exprs = Replace(exprs, ">=", "")
                    exprs = Replace(exprs, "<", "")
                    exprs = Replace(exprs, NomCol, "")
                    exprs = Replace(exprs, "<=", "")
                    exprs = Replace(exprs, "AND", "")
                    exprs = Replace(exprs, "=", "")
                    exprs = Replace(exprs, ".", ",")

                    shpgrillegeo2.Categories.Item(i).Name = exprs
                    bornes = Split(shpgrillegeo2.Categories.Item(i).Name.ToString, " ")
                    valc = 0
                    For k As Integer = 0 To bornes.Length - 1
                        Dim temp As String = bornes(k)
                        If (IsNumeric(bornes(k))) Then
                            Tcol_alea(valc) = Math.Round(CDbl(bornes(k)), 2)
                            valc = valc + 1
                        End If
                    Next
                    If i < shpgrillegeo2.Categories.Count - 1 Then
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "["
                    Else
                        shpgrillegeo2.Categories.Item(i).Name = "[" & Tcol_alea(0).ToString & " ; " & Tcol_alea(1) & "]"
                    End If

                Next
                '---------fin équidistants---------
                vardiscret2()
            End If

            '--------------Intervalles personalisés
            If ComboBox3.SelectedIndex = 8 Then
                ' Mode 8 creates nbclasse classes whose expressions hold a prompt text instead of
                ' a condition, for the user to replace through DataGridView2. No statistics-based
                ' break is used here, and vardiscret2 is not called.
                Label9.Text = ""
                Dim exp As String
                For vtt As Integer = 0 To nbclasse - 1

                    ' The prompt is assigned only while vtt < nbclasse - 1. The last class reuses
                    ' the text left by the previous pass, and with a single class exp is never
                    ' assigned and stays Nothing.
                    If vtt < nbclasse - 1 Then
                        exp = " [Saisir les deux bornes séparées par un ';']"
                    End If

                    shpgrillegeo2.Categories.Add(exp)
                    ' The names are set to empty strings, so the label column of the grid stays
                    ' blank for these classes until the user edits them.
                    shpgrillegeo2.Categories.Item(vtt).Name = ""
                    shpgrillegeo2.Categories.Item(vtt).Expression = exp
                Next
            End If

            ' Shapes are assigned to categories after whichever mode ran, so the shape counts
            ' computed below match the current expressions. In the custom mode the prompt
            ' expressions are applied as they stand.
            shpgrillegeo2.Categories.ApplyExpressions()
            ' cola and colb both at 0 means no ramp colours have been stored yet. A default ramp
            ' is built and stored here, so later clicks take the other branch.
            If cola = 0 And colb = 0 Then
                scheme.Clear()
                Dim c_Lat1 As Integer = 255
                Dim c_Long1 As Integer = 255
                Dim c_Alt1 As Integer = 255
                ' RGB packs red + green×256 + blue×65536, so RGB(255, 255, 255) is 16777215
                ' (white). That value is the start colour of the default ramp.
                cola = Convert.ToUInt32(RGB(c_Lat1, c_Long1, c_Alt1))

                Dim c_Lat2 As Integer = 5
                Dim c_Long2 As Integer = 5
                Dim c_Alt2 As Integer = 5
                ' RGB(5, 5, 5) is 5 + 1280 + 327680 = 328965, a near-black end colour. Because it
                ' and white are both non-zero, the cola/colb test fails on later clicks.
                colb = Convert.ToUInt32(RGB(c_Lat2, c_Long2, c_Alt2))

                ' Break positions 0 and 1 are the two ends of the ramp. The first category takes
                ' cola, the last takes colb, and the categories in between take colours along the
                ' ramp.
                scheme.AddBreak(0, cola)
                scheme.AddBreak(1, colb)
                ' memodegrad is set to 2. The other branch adds a middle colour only when
                ' memodegrad is 9 to 12, so the default ramp has two colours.
                memodegrad = 2
                shpgrillegeo2.Categories.ApplyColorScheme(1, scheme)
                Principal.AxMap3.Redraw()
                Contrôle.Legend3.Refresh()
            Else
                ' Otherwise the ramp is rebuilt from the stored colours on every click: cola at
                ' position 0, colc at 0.5 when memodegrad is 9, 10, 11 or 12, and colb at 1, added
                ' in increasing position.
                scheme.Clear()
                scheme.AddBreak(0, cola)
                If memodegrad = 9 Or memodegrad = 10 Or memodegrad = 11 Or memodegrad = 12 Then
                    scheme.AddBreak(0.5, colc)
                End If
                scheme.AddBreak(1, colb)

                ' This call is what colours the categories just built. It has to come after the
                ' mode blocks, because classes added after it would get no ramp colour.
                shpgrillegeo2.Categories.ApplyColorScheme(1, scheme)
                Principal.AxMap3.Redraw()
                Contrôle.Legend3.Refresh()
            End If

            ' nbvalcat has 1001 slots indexed by category number. The loop below fills one slot
            ' per category, so class counts above 1001 would not fit.
            Dim nbvalcat(1000) As Integer
            Dim nbo As Integer = 0
            ' Counting is nested: every shape is checked for each category, so 8 categories over
            ' 10,000 shapes take 80,000 ShapeCategory reads. A shape whose category index matches
            ' none of the c values is counted nowhere, so the column can total less than
            ' NumShapes.
            For c As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                For j As Integer = 0 To shpgrillegeo2.NumShapes - 1
                    If shpgrillegeo2.ShapeCategory(j) = c Then
                        nbo += 1
                    End If
                Next
                ' nbo is reset after each store, so every slot holds only its own category's
                ' count.
                nbvalcat(c) = nbo
                nbo = 0
            Next

            ' Row i is filled with category i: colour swatch, interval label, raw expression and
            ' shape count. DataGridView2 was cleared at the start, so Rows(i) is the row just
            ' added.
            For i As Integer = 0 To shpgrillegeo2.Categories.Count - 1
                Dim Nomcat As String = shpgrillegeo2.Categories.Item(i).Name()
                Dim Exprcat As String = shpgrillegeo2.Categories.Item(i).Expression.ToString
                ' FillColor is a Win32 colour value. ColorTranslator.FromWin32 converts it, so the
                ' cell background matches the polygon fill on the map.
                Dim col2 As Color = ColorTranslator.FromWin32(shpgrillegeo2.Categories.Item(i).DrawingOptions.FillColor)
                DataGridView2.Rows.Add()
                DataGridView2.Rows(i).Cells(0).Style.BackColor = col2
                DataGridView2.Rows(i).Cells(1).Value = Nomcat
                DataGridView2.Rows(i).Cells(2).Value = Exprcat
                DataGridView2.Rows(i).Cells(3).Value = nbvalcat(i)
            Next
            ' In the custom mode the first expression cell is selected so the user can start
            ' typing bounds there. The selection clearing at the end of the handler skips this
            ' mode, so the selection survives.
            If ComboBox3.SelectedIndex = 8 Then
                DataGridView2.Rows(0).Cells(2).Selected = True
            End If

            ' o keeps the population variance after the click. It is a different o from the
            ' loop-local layer handle declared below.
            o = variance
            Principal.AxMap3.Redraw()
            Contrôle.Legend3.Refresh()
            'Possiblité d'affecter le polygone (shpgrillegeo2) comme couche supérieure
            If CheckBox1.Checked = True Then
                ' The grid layer's visibility in Legend3 follows CheckBox1. The loop walks layer
                ' positions from 0 to Legend3.Layers.Count, turns each position into a layer
                ' handle, and compares that layer's file name with the grid shapefile path.
                For iii As Integer = 0 To Contrôle.Legend3.Layers.Count
                    Dim lay As Integer = Principal.AxMap3.get_LayerPosition(iii)
                    Dim o As Integer = Principal.AxMap3.get_LayerHandle(lay)
                    ' The path is the project folder, then "\Grilles\" when LN is "FR" or
                    ' "\Grids\" otherwise, then Grillegeo_G.shp. The comparison is a plain string
                    ' equality, so only an identical path matches.
                    If Principal.AxMap3.get_LayerFilename(o) = Module2.PathPROJET & If(LN = "FR", "\Grilles\", "\Grids\") & "Grillegeo_G.shp" Then
                        ' Legend3.Layers is indexed here by the handle o rather than by the loop
                        ' position iii.
                        Contrôle.Legend3.Layers(o).Visible = True
                    End If
                Next
            Else
                ' This is the same search, with visibility set to False when CheckBox1 is
                ' unchecked.
                For iii As Integer = 0 To Contrôle.Legend3.Layers.Count
                    Dim lay As Integer = Principal.AxMap3.get_LayerPosition(iii)
                    Dim o As Integer = Principal.AxMap3.get_LayerHandle(lay)
                    If Principal.AxMap3.get_LayerFilename(o) = Module2.PathPROJET & If(LN = "FR", "\Grilles\", "\Grids\") & "Grillegeo_G.shp" Then
                        Contrôle.Legend3.Layers(o).Visible = False
                    End If
                Next
            End If

            ' The legend and map are refreshed after the visibility change so the layer's new
            ' state shows at once.
            Contrôle.Legend3.Refresh()
            Principal.AxMap3.Redraw()
        Else : MsgBox("Sélectionnez un champ, un mode de discrétisation et le nombre de classes")
        End If
        '-----------------Lien carte 3 avec 2 et 1----------
        Principal.AxMap3.Redraw()
        ' This runs whether or not the selection check passed: all three maps and their legends
        ' are redrawn, AxMap1 and AxMap2 included, so the other views stay in step with the grid
        ' map.
        Contrôle.Legend3.Refresh()
        Principal.AxMap2.Redraw()
        Contrôle.Legend2.Refresh()
        Principal.AxMap1.Redraw()
        Contrôle.Legend1.Refresh()
        ' The grid selection is cleared for every mode except the custom one (index 8), whose
        ' first expression cell was selected for editing.
        If ComboBox3.SelectedIndex <> 8 Then 'vide la sélection du DataGridView2 sauf si Intervalles personalisés
            DataGridView2.ClearSelection()
        End If

    End Sub
End Class
