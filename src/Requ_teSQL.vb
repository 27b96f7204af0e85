' Builds a text expression against the fields of the active shapefile layer and applies it to the
' map as a selection. On load it sets the button captions in French or English and lists the
' layer's fields. The operator buttons and a double-click on a field insert text at
' positionToSearch, a caret position that KeyUp and MouseUp keep in step with the user's typing
' and clicks. Button16 runs the expression through the MapWinGIS table query on the layer of the
' selected legend tab, selects the returned shapes, rewrites that layer's legend label with its
' counts and redraws the map. Contrôle.TabControl1 is disabled while the dialog is shown, so the
' tab used by the query stays fixed.
Imports MapWinGIS
Public Class RequêteSQL

    ''' <summary>
    ''' Re-enables Contrôle.TabControl1 when the dialog closes, unless identification is active; the selection made on the map stays in place.
    ''' </summary>
    Private Sub RequêteSQL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If ident = False Then Contrôle.TabControl1.Enabled = True
    End Sub

    Private Sub RequêteSQL_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any value of LN other than "FR" falls through to the English captions.
        If LN = "FR" Then
            Text = "Sélection par expression"
            Button16.Text = "Executer"
            Button1.Text = "Et"
            Button4.Text = "Ou"
            Button7.Text = "Non"
        Else
            Text = "Selection by expression"
            Button16.Text = "Execute"
            Button1.Text = "And"
            Button4.Text = "Or"
            Button7.Text = "Not"
        End If
        ' Principal owns the dialog, so the dialog stays above the main window.
        Owner = Principal
        layactif()
        ListBox1.Items.Clear()
        ' Label2 shows nom, the layer name, so the user can see which layer the field list belongs
        ' to.
        Label2.Text = nom
        ' The caret position restarts at 0 on each load, so the first inserted token goes at the
        ' start of the expression until the user clicks or types.
        positionToSearch = 0
        ' Fields are added in index order, so a ListBox1 index equals a field index in
        ' activshapefile; ListBox1_Click and ListBox1_DoubleClick rely on this when they read
        ' Field(SelectedIndex).
        For i = 0 To activshapefile.numfields - 1
            Dim D As String = activshapefile.field(i).Name
            ListBox1.Items.Add(D)


        Next
        affichtable()

    End Sub

    ''' <summary>
    ''' Runs the expression on the layer of the selected legend tab (Contrôle). Tab 0 exists when Interfacex is 1
    ''' to 3, tab 1 when it is 2 or 3, and tab 2 only when it is 3.
    ''' </summary>
    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim str As String
        Dim temp As Object
        Dim retour As String

        ' The current selection is cleared first, so a query that fails or finds nothing returns
        ' with no selection rather than the old one.
        annulselect()

        If ident Then
            maj_ident()
        End If

        layselect()

        tab()
        ' The key is the tab number and the layer number joined as text: tab 1 and layer 4 give
        ' "14".
        cletabsel = tabselect.ToString & sellay.ToString
        If Interfacex = 1 Or Interfacex = 2 Or Interfacex = 3 Then
            If Contrôle.TabControl1.SelectedIndex = 0 Then
                retour = "requête invalide"
                str = requête.Text
                ' Query fills temp with the indices of the matching shapes and retour with any
                ' error text. A bad expression or zero matches leave temp as Nothing, which the
                ' next test reports before any map state changes.
                selshapefile.Table.Query(str, temp, retour)
                ' The matching indices are kept in the shared shapes variable, as well as being
                ' applied to the layer here.
                shapes = temp
                If temp Is Nothing Then
                    MsgBox("Requête non valide ou sans résultat")
                    Return
                End If
                ' SelectNone runs before the loop, so only the shapes from this query end up
                ' selected.
                selshapefile.SelectNone()
                If shapes IsNot Nothing Then
                    Principal.ToolStripButton50.Enabled = True
                    For i = 0 To shapes.Length - 1
                        selshapefile.ShapeSelected(shapes(i)) = True
                    Next
                End If
                ' The label has six parts, indices 0 to 5. For example, a layer named roads with 3
                ' of 120 shapes selected reads "roads (3/120)".
                Dim mystring2(5) As String
                mystring2(0) = selnom
                mystring2(1) = " ("
                mystring2(2) = selshapefile.NumSelected.ToString
                mystring2(3) = "/"
                mystring2(4) = selshapefile.NumShapes.ToString
                mystring2(5) = ")"
                str = String.Concat(mystring2)
                ' The label is written to AxMap1 at index sellay and then the legend is refreshed,
                ' so the counts show up in Legend1.
                Principal.AxMap1.set_LayerName(sellay, str)
                Contrôle.Legend1.Refresh()

                Principal.AxMap1.Redraw()
                selectab()

            End If
        End If
        If Interfacex = 2 Or Interfacex = 3 Then
            ' Tab 1 is tied to AxMap2 and Legend2, and tab 2 to AxMap3 and Legend3. Each block
            ' writes its label and redraws only on its own map.
            If Contrôle.TabControl1.SelectedIndex = 1 Then
                retour = ""
                str = requête.Text
                selshapefile.Table.Query(str, temp, retour)
                shapes = temp
                If temp Is Nothing Then
                    MsgBox("Requête non valide ou sans résultat")
                    Return
                End If
                selshapefile.SelectNone()
                Principal.ToolStripButton50.Enabled = True
                For i = 0 To shapes.Length - 1
                    selshapefile.ShapeSelected(shapes(i)) = True
                Next

                ' With intersel set, the same shape indices are selected in selshapefile2 and
                ' AxMap3 is redrawn. This relies on the two layers sharing shape numbering, so
                ' that index i names the same item in both.
                If selnom = "images_EM" And intersel = True Then
                    For i = 0 To shapes.Length - 1
                        selshapefile2.ShapeSelected(shapes(i)) = True
                    Next
                    Principal.AxMap3.Redraw()

                End If
                If Interfacex = 3 Then
                    If nom = "images_EM" Then
                        ' The loop keeps the last selected index it finds. If shapes 2 and 7 are
                        ' selected, idcible ends as 7.
                        For i = 0 To selshapefile3.NumShapes - 1
                            If selshapefile3.ShapeSelected(i) Then
                                idcible = i
                            End If
                        Next
                    Else
                        For i = 0 To selshapefile2.NumShapes - 1
                            If selshapefile2.ShapeSelected(i) Then
                                idcible = i
                            End If
                        Next


                    End If

                Else
                    If Interfacex = 2 Then
                        ' Right(…, 13) takes the last 13 characters of the path, which is exactly
                        ' the length of "images_EM.shp", so only that file name matches, whatever
                        ' folder it is in.
                        If Strings.Right(selshapefile.Filename, 13) = "images_EM.shp" And selshapefile.NumSelected > 0 Then
                            For i = 0 To selshapefile.NumShapes - 1
                                If selshapefile.ShapeSelected(i) Then
                                    idcible = i
                                End If
                            Next
                        End If
                    End If
                End If
                Dim mystring2(5) As String
                mystring2(0) = selnom
                mystring2(1) = " ("
                mystring2(2) = selshapefile.NumSelected.ToString
                mystring2(3) = "/"
                mystring2(4) = selshapefile.NumShapes.ToString
                mystring2(5) = ")"
                str = String.Concat(mystring2)
                Principal.AxMap2.set_LayerName(sellay, str)
                Contrôle.Legend2.Refresh()
                Principal.AxMap2.Redraw()
                ' When the selection was mirrored, the linked layer's label on AxMap3 is rebuilt
                ' too, at index sellayb, so its counts match the new selection.
                If intersel And Interfacex = 3 Then
                    Dim mystring3(4) As String
                    mystring3(0) = "images_EG ("
                    mystring3(1) = selshapefile2.NumSelected.ToString
                    mystring3(2) = "/"
                    mystring3(3) = selshapefile2.NumShapes.ToString
                    mystring3(4) = ")"
                    str = String.Concat(mystring3)
                    Principal.AxMap3.set_LayerName(sellayb, str)
                    Contrôle.Legend3.Refresh()

                End If
                selectab()

            End If
        End If
        If Interfacex = 3 Then
            If Contrôle.TabControl1.SelectedIndex = 2 Then
                retour = ""
                str = requête.Text
                selshapefile.Table.Query(str, temp, retour)
                shapes = temp
                If temp Is Nothing Then
                    MsgBox("Requête non valide ou sans résultat")
                    Return
                End If
                selshapefile.SelectNone()
                Principal.ToolStripButton50.Enabled = True
                For i = 0 To shapes.Length - 1
                    selshapefile.ShapeSelected(shapes(i)) = True
                Next

                ' This mirrors the tab 1 case: an images_EG query with intersel set selects the
                ' same indices in selshapefile3 and refreshes AxMap2 and Legend2.
                If selnom = "images_EG" And intersel = True Then
                    For i = 0 To shapes.Length - 1
                        selshapefile3.ShapeSelected(shapes(i)) = True
                    Next
                    Principal.AxMap2.Redraw()
                    Contrôle.Legend2.Refresh()

                End If
                If Interfacex = 3 Then
                    If nom = "images_EM" Then
                        For i = 0 To selshapefile3.NumShapes - 1
                            If selshapefile3.ShapeSelected(i) Then
                                idcible = i
                            End If
                        Next
                    Else
                        For i = 0 To selshapefile2.NumShapes - 1
                            If selshapefile2.ShapeSelected(i) Then
                                idcible = i
                            End If
                        Next


                    End If

                Else
                    If Interfacex = 2 Then
                        If Strings.Right(selshapefile.Filename, 13) = "images_EM.shp" And selshapefile.NumSelected > 0 Then
                            For i = 0 To selshapefile.NumShapes - 1
                                If selshapefile.ShapeSelected(i) Then
                                    idcible = i
                                End If
                            Next
                        End If
                    End If
                End If
                ' This builds the same "name (selected/total)" label as the six-part arrays above,
                ' using & instead.
                Dim mystring As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"

                Principal.AxMap3.set_LayerName(sellay, mystring)
                Contrôle.Legend3.Refresh()


                Principal.AxMap3.Redraw()
                If intersel And Interfacex = 3 Then
                    ' The label of the linked layer on AxMap2 is rewritten at index sellayc from
                    ' selshapefile3's counts.
                    Dim mystring2 As String = "images_EM (" & selshapefile3.NumSelected.ToString & "/" & selshapefile3.NumShapes.ToString & ")"
                    Principal.AxMap2.set_LayerName(sellayc, mystring2)
                    Contrôle.Legend2.Refresh()
                End If
                selectab()

            End If

        End If


        ' maj_ident runs both before the query and after it whenever identification is on.
        If ident Then
            maj_ident()
        End If
        ' VB's And binds tighter than Or, so this reads as (images_EM file with a selection and
        ' Interfacex 2) Or selshapefile3 has a selection Or selshapefile2 has a selection. Since
        ' And and Or do not short-circuit, all three layers are read every time.
        If Strings.Right(selshapefile.Filename, 13) = "images_EM.shp" And selshapefile.NumSelected > 0 And Interfacex = 2 Or selshapefile3.NumSelected > 0 Or selshapefile2.NumSelected > 0 Then
            croixpremEMEG()

        End If

        If ident Then
            selectident()

        End If

    End Sub


    ''' <summary>
    ''' Every operator button follows the same pattern: with text selected, the token replaces the
    ''' selection. Otherwise it is inserted at positionToSearch and the caret and positionToSearch
    ''' both move past it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "AND"
        Else
            requête.SelectionStart = positionToSearch
            ' Assigning Text moves the caret, so SelectionStart is set again on the next line to
            ' place it after the inserted token.
            requête.Text = requête.Text.Insert(requête.SelectionStart, "AND")
            ' The advance equals the token length: three for "AND", so a caret at 10 moves to 13.
            requête.SelectionStart = positionToSearch + 3
            positionToSearch = positionToSearch + 3
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "OR"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "OR")
            requête.SelectionStart = positionToSearch + 2
            positionToSearch = positionToSearch + 2
        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "NOT"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "NOT")
            requête.SelectionStart = positionToSearch + 3
            positionToSearch = positionToSearch + 3
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            ' With text selected, positionToSearch is not advanced here; the next KeyUp or MouseUp
            ' sets it from the caret.
            requête.SelectedText = "LIKE"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "LIKE")
            requête.SelectionStart = positionToSearch + 4
            positionToSearch = positionToSearch + 4
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "="
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "=")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = ">"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, ">")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "<"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "<")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "<>"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "<>")
            requête.SelectionStart = positionToSearch + 2
            positionToSearch = positionToSearch + 2
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = ">="
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, ">=")
            requête.SelectionStart = positionToSearch + 2
            positionToSearch = positionToSearch + 2
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "<="
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "<=")
            requête.SelectionStart = positionToSearch + 2
            positionToSearch = positionToSearch + 2
        End If
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "+"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "+")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "-"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "-")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "/"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "/")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "*"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "*")
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click

        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = "()"
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, "()")
            ' The caret advances by only 1 of the 2 inserted characters, so it lands between the
            ' parentheses. At position 5 the text gets "()" at 5 and 6, and the caret ends at 6,
            ' ready for the enclosed expression.
            requête.SelectionStart = positionToSearch + 1
            positionToSearch = positionToSearch + 1
        End If
    End Sub

    Private Sub ListBox1_Click(sender As Object, e As EventArgs) Handles ListBox1.Click
        ' SelectedIndex is -1 when no item is selected, and that would not be a valid field index.
        If ListBox1.SelectedIndex < 0 Then
            Return
        End If
        ' The selected field's type is shown as text, which helps the user write a value of the
        ' right form in the expression.
        RichTextBox1.Text = activshapefile.Field(ListBox1.SelectedIndex).Type.ToString


    End Sub

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        Dim Code As Integer = ListBox1.SelectedIndex
        If Code < 0 Then
            Return
        End If
        ' layactif is called again before the field is read, so the name comes from the same
        ' active layer that Load listed.
        layactif()
        Dim text As String = activshapefile.Field(Code).Name
        ' Brackets around the name form the field reference. A field AREA becomes "[AREA]", six
        ' characters, so the caret moves forward by 6.
        text = String.Concat("[", text, "]")
        requête.Focus()
        If requête.SelectionLength > 0 Then
            requête.SelectedText = text
        Else
            requête.SelectionStart = positionToSearch
            requête.Text = requête.Text.Insert(requête.SelectionStart, text)
            requête.SelectionStart = positionToSearch + Len(text)
            positionToSearch = positionToSearch + Len(text)
        End If

    End Sub

    Private Sub requête_KeyUp(sender As Object, e As KeyEventArgs) Handles requête.KeyUp

        ' Each key release stores the caret position, so the next button insert goes where the
        ' user last typed or moved with the arrows.
        positionToSearch = requête.SelectionStart
    End Sub

    Private Sub requête_MouseDown(sender As Object, e As MouseEventArgs) Handles requête.MouseDown


    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        ' selcol runs while the dialog is still open, before Close triggers FormClosed and
        ' TabControl1 is re-enabled.
        selcol()
        Close()

    End Sub


    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged

    End Sub

    Private Sub requête_MouseUp(sender As Object, e As MouseEventArgs) Handles requête.MouseUp
        ' A mouse click in the box sets the insertion point for the next inserted token.
        positionToSearch = requête.SelectionStart

    End Sub

    Private Sub requête_TextChanged(sender As Object, e As EventArgs) Handles requête.TextChanged

    End Sub

    Private Sub RequêteSQL_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The legend tabs are locked while the dialog is open; FormClosed unlocks them again
        ' unless identification is active.
        Contrôle.TabControl1.Enabled = False
    End Sub

End Class
