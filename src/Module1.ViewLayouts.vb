' Switches the main window between three panel layouts and two reduced interface modes, maps the
' control panel's selected tab to tab indices, and clears or spreads feature selections across
' linked shapefiles. The layout subs move the three tab controls between split-container panels,
' toggle toolbar groups and record the layout in princ. interface1 and interface2 build on
' formprinc, dispose controls for good and set Interfacex, which formprinc, tab and tabact read
' later. annulselect resets grids, shape selections and layer captions, and erases the shapes
' arrays that intersel_sel and intersel_selb loop over, so those two need shapes refilled before
' they run.
Imports Accord.Statistics.Analysis
Imports Accord.Math
Imports System.Drawing.Text
Imports Accord.MachineLearning
Imports System.Math
Imports MapWinGIS
Imports System.Security.Cryptography
Imports MapWinGeoProc
Imports System.Reflection
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.OleDb
Imports Accord.Statistics

Partial Module Module1

    ''' <summary>
    ''' Applies the "geo" layout: TabControl3 takes SplitContainer1.Panel1, TabControl1 and
    ''' TabControl2 share SplitContainer2, and only the toolbar group for this layout (buttons
    ''' 34–37, TextBox6, DropDownButton10, Button57, ComboBox3) stays visible.
    ''' </summary>
    Public Sub geoprinc()

        ' The drop-down caption shows the current isonav mode; any value other than "iso" shows
        ' "NAV".
        If isonav = "iso" Then
            Principal.ToolStripDropDownButton10.Text = "EXT"
        Else
            Principal.ToolStripDropDownButton10.Text = "NAV"
        End If


        ' Adding a control that already has a parent to another Controls collection moves it, so
        ' these three Adds swap where the existing tab controls sit rather than creating new ones.
        Dim a As New TabControl
        a = Principal.TabControl1
        Principal.SplitContainer2.Panel2.Controls.Add(a)

        Dim b As New TabControl
        b = Principal.TabControl3
        Principal.SplitContainer1.Panel1.Controls.Add(b)

        Dim c As New TabControl
        c = Principal.TabControl2
        Principal.SplitContainer2.Panel1.Controls.Add(c)
        princ = "geo"

        ' Visibility is set explicitly for all three toolbar groups because the previous layout
        ' may have left a different group showing.
        Principal.ToolStripButton26.Visible = False
        Principal.ToolStripButton27.Visible = False
        Principal.ToolStripButton28.Visible = False
        Principal.ToolStripButton29.Visible = False
        Principal.ToolStripTextBox4.Visible = False

        Principal.ToolStripButton30.Visible = False
        Principal.ToolStripButton31.Visible = False
        Principal.ToolStripButton32.Visible = False
        Principal.ToolStripButton33.Visible = False
        Principal.ToolStripTextBox5.Visible = False

        Principal.ToolStripButton34.Visible = True
        Principal.ToolStripButton35.Visible = True
        Principal.ToolStripButton36.Visible = True
        Principal.ToolStripButton37.Visible = True
        Principal.ToolStripTextBox6.Visible = True

        Principal.ToolStripDropDownButton8.Visible = False
        Principal.ToolStripButton54.Visible = False

        Principal.ToolStripDropDownButton9.Visible = False
        Principal.ToolStripButton56.Visible = False

        Principal.ToolStripDropDownButton10.Visible = True
        Principal.ToolStripButton57.Visible = True

        Principal.ToolStripComboBox1.Visible = False
        Principal.ToolStripComboBox2.Visible = False
        Principal.ToolStripComboBox3.Visible = True

        ' BringToFront keeps the moved tab controls above other controls now sharing the same
        ' panels.
        Principal.TabControl1.BringToFront()
        Principal.TabControl2.BringToFront()
        Principal.TabControl3.BringToFront()

    End Sub

    ''' <summary>
    ''' Applies the "form" layout: TabControl1 takes SplitContainer1.Panel1, with buttons 26–29,
    ''' TextBox4, DropDownButton8, Button54 and ComboBox1 visible. It also reapplies the
    ''' disabled-control set of the current interface mode, since layout switching would otherwise
    ''' leave those controls usable.
    ''' </summary>
    Public Sub formprinc()

        If isonav = "iso" Then
            Principal.ToolStripDropDownButton8.Text = "EXT"
        Else
            Principal.ToolStripDropDownButton8.Text = "NAV"
        End If


        Dim a As New TabControl
        a = Principal.TabControl1
        Principal.SplitContainer1.Panel1.Controls.Add(a)

        Dim b As New TabControl
        b = Principal.TabControl3
        Principal.SplitContainer2.Panel2.Controls.Add(b)

        Dim c As New TabControl
        c = Principal.TabControl2
        Principal.SplitContainer2.Panel1.Controls.Add(c)
        princ = "form"

        Principal.ToolStripButton26.Visible = True
        Principal.ToolStripButton27.Visible = True
        Principal.ToolStripButton28.Visible = True
        Principal.ToolStripButton29.Visible = True
        Principal.ToolStripTextBox4.Visible = True

        Principal.ToolStripButton30.Visible = False
        Principal.ToolStripButton31.Visible = False
        Principal.ToolStripButton32.Visible = False
        Principal.ToolStripButton33.Visible = False
        Principal.ToolStripTextBox5.Visible = False

        Principal.ToolStripButton34.Visible = False
        Principal.ToolStripButton35.Visible = False
        Principal.ToolStripButton36.Visible = False
        Principal.ToolStripButton37.Visible = False
        Principal.ToolStripTextBox6.Visible = False

        Principal.ToolStripDropDownButton8.Visible = True
        Principal.ToolStripButton54.Visible = True

        Principal.ToolStripDropDownButton9.Visible = False
        Principal.ToolStripButton56.Visible = False

        Principal.ToolStripDropDownButton10.Visible = False
        Principal.ToolStripButton57.Visible = False

        Principal.ToolStripComboBox1.Visible = True
        Principal.ToolStripComboBox2.Visible = False
        Principal.ToolStripComboBox3.Visible = False

        Principal.TabControl1.BringToFront()
        Principal.TabControl2.BringToFront()
        Principal.TabControl3.BringToFront()

        ' Interfacex is read before interface1 or interface2 assign it, so on their first call it
        ' holds the earlier value and these blocks only take effect on later layout switches.
        If Interfacex = 2 Then

            Principal.ToolStripButton2.Enabled = False
            Principal.ToolStripButton20.Enabled = False
            Principal.ToolStripButton21.Enabled = False
            Principal.ToolStripButton22.Enabled = False
            Principal.ToolStripButton23.Enabled = False
            Principal.ToolStripButton48.Enabled = False
            Principal.ToolStripButton25.Enabled = False
            Principal.ToolStripButton55.Enabled = False
            Principal.ToolStripButton50.Enabled = False
            Principal.ToolStripButton53.Enabled = False
            Principal.ToolStripDropDownButton3.Enabled = False
            Principal.ToolStripButton3.Enabled = False
            Principal.ToolStripButton4.Enabled = False
            Principal.ToolStripButton7.Enabled = False
            Principal.ToolStripButton10.Enabled = False
            Principal.ToolStripButton11.Enabled = False
            Principal.ToolStripButton26.Enabled = False
            Principal.ToolStripButton27.Enabled = False
            Principal.ToolStripButton28.Enabled = False
            Principal.ToolStripButton29.Enabled = False
            Principal.ToolStripButton54.Enabled = False
            Principal.ToolStripButton1.Enabled = False
            Principal.ToolStripButton5.Enabled = False
            Principal.ToolStripButton6.Enabled = False
            Principal.ToolStripButton12.Enabled = False
            Principal.ToolStripButton13.Enabled = False
            Principal.ToolStripButton14.Enabled = False
            Principal.ToolStripButton15.Enabled = False
            Principal.ToolStripButton32.Enabled = False
            Principal.ToolStripButton33.Enabled = False
            Principal.ToolStripButton56.Enabled = False
            Principal.ToolStripButton41.Enabled = False
            Principal.ToolStripButton24.Enabled = False
            Principal.ToolStripComboBox1.Enabled = False
            Principal.ToolStripComboBox2.Enabled = False
            Principal.ToolStripTextBox4.Enabled = False
            Principal.ToolStripTextBox5.Enabled = False
            Principal.ToolStripDropDownButton8.Enabled = False
            Principal.ToolStripDropDownButton9.Enabled = False
        End If

        ' Mode 1 disables a smaller set than mode 2; controls that interface1 has already disposed
        ' are not listed here.
        If Interfacex = 1 Then
            Principal.ToolStripButton2.Enabled = False
            Principal.ToolStripButton20.Enabled = False
            Principal.ToolStripButton21.Enabled = False
            Principal.ToolStripButton22.Enabled = False
            Principal.ToolStripButton23.Enabled = False
            Principal.ToolStripButton48.Enabled = False
            Principal.ToolStripButton25.Enabled = False
            Principal.ToolStripButton55.Enabled = False
            Principal.ToolStripButton50.Enabled = False
            Principal.ToolStripButton53.Enabled = False
            Principal.ToolStripDropDownButton3.Enabled = False
            Principal.ToolStripButton4.Enabled = False
            Principal.ToolStripButton7.Enabled = False
            Principal.ToolStripButton11.Enabled = False
            Principal.ToolStripButton1.Enabled = False
            ' Disposing removes the button from the toolbar for good, so this cannot be undone by
            ' switching layouts again.
            Principal.ToolStripButton55.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Applies the "acp" layout: TabControl2 takes SplitContainer1.Panel1, with buttons 30–33,
    ''' TextBox5, DropDownButton9, Button56 and ComboBox2 visible.
    ''' </summary>
    Public Sub acpprinc()

        If isonav = "iso" Then
            Principal.ToolStripDropDownButton9.Text = "EXT"
        Else
            Principal.ToolStripDropDownButton9.Text = "NAV"
        End If
        Dim a As New TabControl
        a = Principal.TabControl1
        Principal.SplitContainer2.Panel1.Controls.Add(a)

        Dim b As New TabControl
        b = Principal.TabControl3
        Principal.SplitContainer2.Panel2.Controls.Add(b)

        Dim c As New TabControl
        c = Principal.TabControl2
        Principal.SplitContainer1.Panel1.Controls.Add(c)
        princ = "acp"

        Principal.ToolStripButton26.Visible = False
        Principal.ToolStripButton27.Visible = False
        Principal.ToolStripButton28.Visible = False
        Principal.ToolStripButton29.Visible = False
        Principal.ToolStripTextBox4.Visible = False

        Principal.ToolStripButton30.Visible = True
        Principal.ToolStripButton31.Visible = True
        Principal.ToolStripButton32.Visible = True
        Principal.ToolStripButton33.Visible = True
        Principal.ToolStripTextBox5.Visible = True

        Principal.ToolStripButton34.Visible = False
        Principal.ToolStripButton35.Visible = False
        Principal.ToolStripButton36.Visible = False
        Principal.ToolStripButton37.Visible = False
        Principal.ToolStripTextBox6.Visible = False

        Principal.ToolStripDropDownButton8.Visible = False
        Principal.ToolStripButton54.Visible = False

        Principal.ToolStripDropDownButton9.Visible = True
        Principal.ToolStripButton56.Visible = True

        Principal.ToolStripDropDownButton10.Visible = False
        Principal.ToolStripButton57.Visible = False

        Principal.ToolStripComboBox1.Visible = False
        Principal.ToolStripComboBox2.Visible = True
        Principal.ToolStripComboBox3.Visible = False

        Principal.TabControl1.BringToFront()
        Principal.TabControl2.BringToFront()
        Principal.TabControl3.BringToFront()
    End Sub

    ''' <summary>
    ''' Builds the reduced mode 1 on top of the form layout. It hides the right half of
    ''' SplitContainer1, disposes the form toolbar group and two control-panel tab pages, leaving
    ''' only the first tab, which is why tab and tabact accept only index 0 for mode 1 in tab().
    ''' </summary>
    Public Sub interface1()

        ' formprinc must run first so the form layout is in place before its toolbar items are
        ' disposed.
        formprinc()
        Principal.SplitContainer1.Panel2Collapsed = True
        Principal.ToolStripDropDownButton8.Dispose()
        Principal.ToolStripButton54.Dispose()
        Principal.ToolStripButton26.Dispose()
        Principal.ToolStripButton27.Dispose()
        Principal.ToolStripButton28.Dispose()
        Principal.ToolStripButton29.Dispose()
        Principal.ToolStripTextBox4.Dispose()
        Principal.ToolStripComboBox1.Dispose()
        Principal.ToolStripButton10.Dispose()
        Principal.ToolStripButton3.Dispose()
        Contrôle.TabPage2.Dispose()
        Contrôle.TabPage3.Dispose()
        ' Set last; formprinc reads this value on later calls to disable the mode 1 control set.
        Interfacex = 1

    End Sub

    ''' <summary>
    ''' Builds mode 2 on the form layout. It removes ToolStrip5, splits SplitContainer1 in half,
    ''' gives SplitContainer1.Panel2 ToolStrip4, collapses SplitContainer2's lower panel and drops
    ''' the third control-panel tab.
    ''' </summary>
    Public Sub interface2()

        formprinc()

        Principal.ToolStrip5.Dispose()

        ' Width / 2 gives a Double that is converted to Integer by rounding to even, so a width of
        ' 1001 gives 500.5 and a distance of 500.
        Principal.SplitContainer1.SplitterDistance = Principal.Width / 2
        ' Asking for the full form height pushes the splitter as far down as the container allows,
        ' and Panel2 is then collapsed below.
        Principal.SplitContainer2.SplitterDistance = Principal.Height

        ' Moves the existing ToolStrip4 into the right panel of SplitContainer1, as with the tab
        ' controls in the layout subs.
        Dim c As New ToolStrip
        c = Principal.ToolStrip4
        Principal.SplitContainer1.Panel2.Controls.Add(c)

        Principal.ToolStripButton3.Dispose()
        Principal.ToolStripButton5.Dispose()
        Principal.ToolStripButton6.Dispose()
        Principal.ToolStripDropDownButton9.Dispose()
        Principal.ToolStripButton56.Dispose()
        Principal.SplitContainer2.Panel2Collapsed = True
        Principal.SplitContainer1.BringToFront()
        Contrôle.TabPage3.Dispose()

        ' The first tab is selected after the mode is set, so code that reacts to the tab change
        ' sees Interfacex = 2.
        Interfacex = 2
        Contrôle.TabControl1.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' Classifies the geometry of activshapefile, after layactif, into "Point", "Line" or
    ''' "Polygon".
    ''' </summary>
    Function [myClass]() As String
        layactif()
        Dim shpType As String
        shpType = activshapefile.ShapefileType
        With activshapefile
            ' All point and multipoint variants (plain, M, Z) count as "Point".
            If (.ShapefileType = ShpfileType.SHP_MULTIPOINT) Or (.ShapefileType = ShpfileType.SHP_MULTIPOINTM) Or
                (.ShapefileType = ShpfileType.SHP_MULTIPOINTZ) Or (.ShapefileType = ShpfileType.SHP_POINT) Or
                (.ShapefileType = ShpfileType.SHP_POINTM) Or (.ShapefileType = ShpfileType.SHP_POINTZ) Then
                [myClass] = "Point"
            ElseIf (.ShapefileType = ShpfileType.SHP_POLYLINE Or
                .ShapefileType = ShpfileType.SHP_POLYLINEM Or
                .ShapefileType = ShpfileType.SHP_POLYLINEZ) Then
                [myClass] = "Line"
            Else
                ' Any type that is neither point nor polyline falls here, so every remaining
                ' ShpfileType value is reported as "Polygon".
                [myClass] = "Polygon"
            End If
        End With
    End Function

    ''' <summary>
    ''' Maps the control panel's selected tab to tabselect, accepting index 1 only in modes 2 and 3
    ''' and index 2 only in mode 3.
    ''' </summary>
    Public Sub tab()

        ' When no condition matches, for example mode 2 with index 2, tabselect keeps its previous
        ' value.
        If (Interfacex = 1 Or Interfacex = 2 Or Interfacex = 3) AndAlso Contrôle.TabControl1.SelectedIndex = 0 Then
            tabselect = 0
        End If

        If ((Interfacex = 2 Or Interfacex = 3) AndAlso Contrôle.TabControl1.SelectedIndex = 1) Then
            tabselect = 1
        End If

        If (Interfacex = 3 AndAlso Contrôle.TabControl1.SelectedIndex = 2) Then
            tabselect = 2
        End If
    End Sub

    ''' <summary>
    ''' Cancels the current selection: clears the drawing layer, resets every attribute table,
    ''' deselects shapes and refreshes the layer caption of the active map.
    ''' </summary>
    Public Sub annulselect()
        Principal.AxMap1.ClearDrawing(loc3_hndl)
        Principal.AxMap2.ClearDrawing(loc3_hndl)

        ' With an empty selshapefile only the drawing layers are cleared; grids, captions and the
        ' shapes arrays stay as they were.
        If selshapefile.NumShapes > 0 Then


            ' tables is indexed from 1 to Count, as a Visual Basic Collection is.
            For a = 1 To tables.Count

                Dim tab As Table

                tab = tables.Item(a)

                tab.DataGridView1.DefaultCellStyle.SelectionBackColor = Color.Blue
                tab.DataGridView1.DefaultCellStyle.SelectionForeColor = Color.White
                tab.DataGridView1.DefaultCellStyle.BackColor = Color.White
                tab.DataGridView1.DefaultCellStyle.ForeColor = Color.Black
                tab.DataGridView1.ClearSelection()

                If LN = "FR" Then
                    tab.ToolStripStatusLabel1.Text = "0 sélectionné "
                Else
                    tab.ToolStripStatusLabel1.Text = "0 selected "
                End If

                ' When tables show only selected rows, the grid gets an empty DataTable with the
                ' same column names. Columns added by name alone are String typed, so the original
                ' column types are not kept.
                If table_vuesel = True Then


                    Dim dt As New DataTable
                    Dim dtf As New DataTable

                    dt = tab.DataGridView1.DataSource

                    Dim c As String

                    ' Columns are read from the DataSource by grid position, which assumes the
                    ' grid columns follow the DataTable's column order.
                    For col = 0 To tab.DataGridView1.ColumnCount - 1

                        c = dt.Columns(col).ColumnName.ToString
                        dtf.Columns.Add(c)

                    Next
                    tab.DataGridView1.DataSource = dtf

                End If

                tab.DataGridView1.Update()
            Next

            ' Every shape is cleared, not just the selected ones, so NumSelected is 0 afterwards.
            For h = 0 To selshapefile.NumShapes - 1
                selshapefile.ShapeSelected(h) = False
            Next

            effacerform()

            ' The linked layers selshapefile2 and selshapefile3 are cleared only in modes 2 and 3
            ' when linked selection (intersel) is on.
            If intersel = True And (Interfacex = 3 Or Interfacex = 2) Then

                For u = 0 To selshapefile2.NumShapes - 1
                    selshapefile2.ShapeSelected(u) = False
                Next

                For p = 0 To selshapefile3.NumShapes - 1
                    selshapefile3.ShapeSelected(p) = False
                Next

                effacerform()

            End If


            Principal.AxMap1.Redraw()
            Principal.AxMap2.Redraw()


            ' The caption shows "name (selected/total)"; after the reset a layer of 120 shapes
            ' reads "selnom (0/120)". tabselect picks AxMap1/Legend1 or AxMap2/Legend2.
            If tabselect = 0 Then
                Dim nomf1 As String
                nomf1 = selnom & " (" & selshapefile.NumSelected.ToString() & "/" & selshapefile.NumShapes.ToString() & ")"
                Principal.AxMap1.set_LayerName(sellay, nomf1)
                Contrôle.Legend1.Refresh()
            End If

            If tabselect = 1 Then
                Dim nomf2 As String
                nomf2 = selnom & " (" & selshapefile.NumSelected.ToString() & "/" & selshapefile.NumShapes.ToString() & ")"
                Principal.AxMap2.set_LayerName(sellay, nomf2)
                Contrôle.Legend2.Refresh()
            End If

            If tabselect = 2 Then
                Dim nomf3 As String
                nomf3 = selnom & " (" & selshapefile.NumSelected.ToString() & "/" & selshapefile.NumShapes.ToString() & ")"
            End If

            layactif()
            ' Erase sets the dynamic arrays to Nothing, so shapes.Length in intersel_sel and
            ' intersel_selb needs the array reassigned first.
            Erase shapes
            Erase shapes2
            Erase shapes3

        End If

    End Sub

    ''' <summary>
    ''' Spreads the selection from selshapefile to selshapefile2 by key. For each selected shape
    ''' index in shapes, it reads the key from field index_sel3 and selects every selshapefile2
    ''' shape whose field index_sel2 holds the same value.
    ''' </summary>
    Public Sub intersel_sel()

        If shapes.Length > 0 Then

            For y = 0 To shapes.Length - 1

                Dim f_chld, f_unik As Integer
                f_chld = shapes(y)
                ' shapes holds shape indices into selshapefile, and the key cell is converted with
                ' CInt before comparison.
                f_unik = CInt(selshapefile.CellValue(index_sel3, f_chld))

                For p = 0 To selshapefile2.NumShapes - 1
                    ' Every shape in selshapefile2 is scanned for each selected shape, and matches
                    ' are only added, so earlier selections in selshapefile2 remain. For example,
                    ' key 17 selects every selshapefile2 shape with 17 in its index_sel2 field.
                    If selshapefile2.CellValue(index_sel2, p) = f_unik Then
                        selshapefile2.ShapeSelected(p) = True
                    End If
                Next

            Next

            ' Only AxMap3 is redrawn to show the new selection in selshapefile2.
            Principal.AxMap3.Redraw()

        End If
    End Sub

    ''' <summary>
    ''' Same key matching as intersel_sel in the other direction: the key comes from field
    ''' index_sel2 of selshapefile and is matched against field index_sel3 of selshapefile3.
    ''' </summary>
    Public Sub intersel_selb()
        If shapes.Length > 0 Then

            For y = 0 To shapes.Length - 1

                Dim f_chld, f_unik As Integer
                f_chld = shapes(y)
                f_unik = CInt(selshapefile.CellValue(index_sel2, f_chld))

                For p = 0 To selshapefile3.NumShapes - 1
                    If selshapefile3.CellValue(index_sel3, p) = f_unik Then
                        selshapefile3.ShapeSelected(p) = True
                    End If
                Next

            Next

            ' AxMap2 is the map redrawn after selshapefile3 changes.
            Principal.AxMap2.Redraw()

        End If
    End Sub


    ''' <summary>
    ''' Maps the selected control-panel tab to tabactif. Unlike tab, index 0 is accepted in any mode
    ''' and index 1 also in mode 4; unmatched cases leave tabactif unchanged.
    ''' </summary>
    Public Sub tabact()


        If Contrôle.TabControl1.SelectedIndex = 0 Then
            tabactif = 0
        End If

        If (Interfacex = 2 Or Interfacex = 3 Or Interfacex = 4) AndAlso Contrôle.TabControl1.SelectedIndex = 1 Then
            tabactif = 1
        End If

        If Interfacex = 3 AndAlso Contrôle.TabControl1.SelectedIndex = 2 Then
            tabactif = 2
        End If


    End Sub

End Module
