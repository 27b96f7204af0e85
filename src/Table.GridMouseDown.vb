' Handles a mouse press on this table's grid and keeps the three map controls, their legends and
' the other open tables in step with it. It first clears the drawings on all three maps and
' records this form's title and its first visible column in shared fields. It then hit-tests the
' press. A press outside any data column, such as on the row header, allows multi-row header
' selection and may reset every map selection and layer label. A press on a cell restyles the grid
' and switches it to full-row selection.
Imports MapWinGIS

Partial Public Class Table
    Inherits System.Windows.Forms.Form

    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown

        Principal.AxMap1.ClearDrawing(loc3_hndl)
        Principal.AxMap2.ClearDrawing(loc3_hndl)
        Principal.AxMap3.ClearDrawing(loc3_hndl)

        nomtable = Me.Text

        ' colsel2 is updated for every table. The "=" comparisons below are case-sensitive, so
        ' only "images_EG" with a lowercase i updates colsel4.
        colsel2 = Me.DataGridView1.FirstDisplayedScrollingColumnIndex

        If nomtable = "Images_EM" Or nomtable = "Images_MS" Then
            colsel3 = Me.DataGridView1.FirstDisplayedScrollingColumnIndex
        End If

        If nomtable = "images_EG" Then
            colsel4 = Me.DataGridView1.FirstDisplayedScrollingColumnIndex
        End If

        Dim hitTestInfo As DataGridView.HitTestInfo
        hitTestInfo = Me.DataGridView1.HitTest(e.X, e.Y)

        Me.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect

        ' HitTest reports column -1 for the row header and for areas outside the cells.
        If hitTestInfo.ColumnIndex = -1 Then

            If table_vuesel = False Then
                rowsel = Me.DataGridView1.FirstDisplayedScrollingRowIndex
            End If

            Me.DataGridView1.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            Me.DataGridView1.MultiSelect = True

            nouvellesel = True

            ' The selection is reset in two cases: no view selection is active and toolbar button
            ' 5 is unchecked, or a view selection is active but the grid has no rows. With a view
            ' selection and rows present, the current map selection is kept.
            If (table_vuesel = False And ToolStripButton5.Checked = False) Or (table_vuesel = True And Me.DataGridView1.RowCount = 0) Then

                selshapefile.SelectNone()
                selshapefile2.SelectNone()
                selshapefile3.SelectNone()

                Principal.AxMap1.Redraw()
                Principal.AxMap2.Redraw()
                Principal.AxMap3.Redraw()

                effacerform()

                Dim nomtablesel As String = Me.Text

                ' tables is read from index 1 up to tables.Count. The form whose title matches
                ' this one is skipped, so only the other tables lose their selection.
                For J As Integer = 1 To tables.Count
                    Dim tablat As Table = CType(tables(J), Table)
                    If tablat.Text = nomtablesel Then Continue For
                    tablat.DataGridView1.ClearSelection()
                    tablat.DataGridView1.Update()
                Next

                ' For image layers in interface 3, two layer labels are rewritten with
                ' selected/total counts, for example "images_EG (0/25)" after SelectNone.
                If (selnom = "images_EG" Or selnom = "Images_EM" Or selnom = "Images_MS") And Interfacex = 3 Then

                    Dim libe As String = "images_EG" & " (" & selshapefile2.NumSelected.ToString & "/" & selshapefile2.NumShapes.ToString & ")"
                    Principal.AxMap3.LayerName(sellayb) = libe
                    Contrôle.Legend3.Refresh()

                    ' When LN is "FR" the label reads Images_EM, otherwise Images_MS. Both labels
                    ' use the counts from selshapefile3 and the layer sellayc.
                    If LN = "FR" Then
                        libe = "Images_EM" & " (" & selshapefile3.NumSelected.ToString & "/" & selshapefile3.NumShapes.ToString & ")"
                        Principal.AxMap2.LayerName(sellayc) = libe
                        Contrôle.Legend2.Refresh()
                    Else
                        libe = "Images_MS" & " (" & selshapefile3.NumSelected.ToString & "/" & selshapefile3.NumShapes.ToString & ")"
                        Principal.AxMap2.LayerName(sellayc) = libe
                        Contrôle.Legend2.Refresh()
                    End If
                Else

                    ' tabselect 0, 1 or 2 picks map 1, 2 or 3 for the same label. In VB, comparing
                    ' an empty selnom with Nothing is equal, so an empty name also skips the
                    ' update.
                    If tabselect = 0 And selnom <> Nothing Then
                        Dim libtitre As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                        Principal.AxMap1.LayerName(sellay) = libtitre
                        Contrôle.Legend1.Refresh()
                    End If

                    If tabselect = 1 And selnom <> Nothing Then
                        Dim libtitre As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                        Principal.AxMap2.LayerName(sellay) = libtitre
                        Contrôle.Legend2.Refresh()
                    End If

                    If tabselect = 2 And selnom <> Nothing Then
                        Dim libtitre As String = selnom & " (" & selshapefile.NumSelected.ToString & "/" & selshapefile.NumShapes.ToString & ")"
                        Principal.AxMap3.LayerName(sellay) = libtitre
                        Contrôle.Legend3.Refresh()
                    End If
                End If
            End If

        Else

            ' With no view selection, the selection colours match the normal white/black, so
            ' selected cells look unselected. With a view selection, every cell, selected or not,
            ' is drawn blue with white text.
            If table_vuesel = False Then
                Me.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.White
                Me.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black

                Me.DataGridView1.DefaultCellStyle.BackColor = Color.White
                Me.DataGridView1.DefaultCellStyle.ForeColor = Color.Black

                rowsel = Me.DataGridView1.FirstDisplayedScrollingRowIndex


            Else
                Me.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                Me.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White

                Me.DataGridView1.DefaultCellStyle.BackColor = Color.Blue
                Me.DataGridView1.DefaultCellStyle.ForeColor = Color.White

            End If
            Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        End If

    End Sub

End Class
