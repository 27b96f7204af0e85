Partial Public Class SymSURFACE
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents ListView1 As ListView
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents TrackBar1 As TrackBar
    Friend WithEvents Label5 As Label
    Friend WithEvents Button7 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents CheckBox3 As CheckBox
    Friend WithEvents Button8 As Button

    Private Sub SymSURFACE_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Disables the main control panel as soon as this dialog loads, so the user cannot act on
        ' it while editing area symbology.
        Contrôle.Enabled = False

        ' Only the exact value "FR" selects French; any other language value gets the English
        ' labels.
        If LN = "FR" Then

            ' Both branches set the same controls, so a control given a caption in one branch also
            ' needs one in the other, or it keeps its designer text in that language.
            Me.Text = "Symbologie"
            Me.TabPage1.Text = "Remplissage"
            Me.TabPage2.Text = "Contour"
            Me.Label4.Text = "Couleur unique"
            Me.GroupBox1.Text = "Graduations"
            Me.Label1.Text = "Champ"
            Me.Label2.Text = "Méthode de discrétisation"
            Me.Label3.Text = "Classes"
            Me.Button1.Text = "Dégradés"
            Me.Button2.Text = "Stat."
            Me.Button3.Text = "Générer"
            Me.CheckBox2.Text = "Afficher le remplissage"
            Me.CheckBox3.Text = "Afficher le contour"
            Me.Button5.Text = "Fermer"
            GroupBox2.Text = "Parmètres"
            Label5.Text = "Largeur"
            Label6.Text = "Couleur"
            Button7.Text = "Appliquer"
            Button8.Text = "Fermer"
        Else
            Me.Text = "Symbology"
            Me.TabPage1.Text = "Fill"
            Me.TabPage2.Text = "Stroke"
            Me.Label4.Text = "Single Color"
            Me.GroupBox1.Text = "Graduations"
            Me.Label1.Text = "Field"
            Me.Label2.Text = "Discretization Method"
            Me.Label3.Text = "Classes"
            Me.Button1.Text = "Gradients"
            Me.Button2.Text = "Stat."
            Me.Button3.Text = "Generate"
            Me.CheckBox2.Text = "Show Fill"
            Me.CheckBox3.Text = "Show stroke"
            Me.Button5.Text = "Close"
            GroupBox2.Text = "Settings"
            Label5.Text = "Width"
            Label6.Text = "Color"
            Button7.Text = "Apply"
            Button8.Text = "Close"
        End If
    End Sub

    ''' <summary>
    ''' Closing from either tab raises FormClosed, which re-enables Contrôle, pairing with the
    ''' disable in Load.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Close()
    End Sub

    ''' <summary>
    ''' Show does not block, so this dialog stays usable while the gradient picker is open.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        couleurs_classées.Show()
    End Sub

    Private Sub SymSURFACE_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The list is cleared first so that showing the form again does not add the field names
        ' twice. Only fields of type 1 or 2 are listed, and the chosen field becomes the [field]
        ' term in the range expressions built by CellValidated.
        ComboBox1.Items.Clear()
        For i As Integer = 0 To activshapefile.NumFields - 1
            If activshapefile.Field(i).Type = 1 Or activshapefile.Field(i).Type = 2 Then ComboBox1.Items.Add(activshapefile.Field(i).Name)
        Next
        ' The layer stores colours as unsigned Win32 colour values, so FromWin32 is needed to
        ' convert them into a Color for the button's background.
        Button4.BackColor = ColorTranslator.FromWin32(CInt(activshapefile.DefaultDrawingOptions.FillColor))
        Button6.BackColor = ColorTranslator.FromWin32(CInt(activshapefile.DefaultDrawingOptions.LineColor))
        ' The width is clamped to 1..10, the same range TextBox1_TextChanged enforces, so a stored
        ' width of 0 shows as 1 and a width of 14 shows as 10.
        TrackBar1.Value = Math.Max(1, Math.Min(10, CInt(activshapefile.DefaultDrawingOptions.LineWidth)))
        ' TrackBar1.Scroll fires only on user moves, so the text box must be set by hand here.
        ' Setting it raises TextChanged, which sets the track bar back to the same value.
        TextBox1.Text = TrackBar1.Value
        ' If the stored value differs from the box's current state, setting Checked raises
        ' CheckedChanged. That handler copies this visibility to every category and redraws.
        CheckBox2.Checked = activshapefile.DefaultDrawingOptions.FillVisible
        CheckBox3.Checked = activshapefile.DefaultDrawingOptions.LineVisible
    End Sub

    Private Sub SymSURFACE_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Contrôle.Enabled = True
    End Sub

    ''' <summary>
    ''' tabact runs before tabactif is read. The values 0, 1 and 2 each pick one map and legend
    ''' pair, and any other value redraws nothing.
    ''' </summary>
    Private Sub Redessiner()
        tabact()
        ' In a single-line If, every statement after Then that is joined by a colon belongs to the
        ' condition, so the legend refreshes only with its own map.
        If tabactif = 0 Then Principal.AxMap1.Redraw() : Contrôle.Legend1.Refresh()
        If tabactif = 1 Then Principal.AxMap2.Redraw() : Contrôle.Legend2.Refresh()
        If tabactif = 2 Then Principal.AxMap3.Redraw() : Contrôle.Legend3.Refresh()
    End Sub

    ''' <summary>
    ''' The default drawing options and those of every category, which draw the classified shapes.
    ''' </summary>
    Private Function Dessins() As List(Of MapWinGIS.ShapeDrawingOptions)
        ' Assigning to the function name sets the return value. The default options come first,
        ' followed by the categories in index order.
        Dessins = New List(Of MapWinGIS.ShapeDrawingOptions) From {activshapefile.DefaultDrawingOptions}
        For i As Integer = 0 To activshapefile.Categories.Count - 1
            Dessins.Add(activshapefile.Categories(i).DrawingOptions)
        Next
    End Function

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Principal.ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Choosing a single colour removes every category and grid row, which turns a
            ' classified layer back into one fill colour. Cancelling the dialog leaves everything
            ' as it was.
            activshapefile.Categories.Clear()
            DataGridView1.Rows.Clear()
            activshapefile.DefaultDrawingOptions.FillColor = CUInt(ColorTranslator.ToWin32(Principal.ColorDialog1.Color))
            Button4.BackColor = Principal.ColorDialog1.Color
            Redessiner()
        End If
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        ' Visibility is written to the default options and to each category, so it holds whether
        ' or not the layer is classified.
        For Each d In Dessins() : d.FillVisible = CheckBox2.Checked : Next
        Redessiner()
    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        For Each d In Dessins() : d.LineVisible = CheckBox3.Checked : Next
        Redessiner()
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        ' Column 0 holds the class colour, and a row index of -1 is the header. AndAlso stops the
        ' colour dialog from opening for any other cell. Grid row i is taken to be category i.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 AndAlso Principal.ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            activshapefile.Categories(e.RowIndex).DrawingOptions.FillColor = CUInt(ColorTranslator.ToWin32(Principal.ColorDialog1.Color))
            DataGridView1.Rows(e.RowIndex).Cells(0).Style.BackColor = Principal.ColorDialog1.Color
            ' Clearing the selection lets the new cell colour show instead of the selection
            ' highlight.
            DataGridView1.ClearSelection()
            Redessiner()
        End If
    End Sub

    ''' <summary>
    ''' Column 1 renames the class. Column 2 takes the two bounds (a full expression or "a b"),
    ''' clamped to the field's min and max, rebuilds [f]>=a AND [f]<b (<= on the last class),
    ''' recounts the class and refreshes the statistics.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        ' Only rows that have a matching category, and only columns 1 and 2, are handled. Other
        ' edits still skip the redraw.
        If e.RowIndex < 0 OrElse e.RowIndex >= activshapefile.Categories.Count OrElse e.ColumnIndex < 1 OrElse e.ColumnIndex > 2 Then Exit Sub
        Dim ligne As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If e.ColumnIndex = 1 Then activshapefile.Categories(e.RowIndex).Name = CStr(ligne.Cells(1).Value)
        If e.ColumnIndex = 2 Then
            Dim champ As String = ComboBox1.SelectedItem
            Dim texte As String = CStr(ligne.Cells(2).Value)
            ' The bracketed field name is removed first, so digits in the name are not read as
            ' bounds. For example, "[POP]>=10 AND [POP]<25" becomes a run of spaces with only 10
            ' and 25 left.
            For Each s As String In {"[" & champ & "]", ">=", "<=", "<", "=", "AND", "/", "\", "*", "_", ";"}
                texte = Replace(texte, s, " ")
            Next
            Dim bornes(1) As Double
            Dim n As Integer = 0
            For Each v As String In Split(texte, " ")
                ' Only the first two numeric tokens are used, and empty tokens fail IsNumeric.
                ' With min 0 and max 100, the input "-5 120" gives the bounds 0 and 100. If only
                ' one number is found, the second bound stays 0 and is not clamped.
                If n < 2 AndAlso IsNumeric(v) Then bornes(n) = Math.Min(Math.Max(CDbl(v), min), max) : n += 1
            Next
            ' The last class uses <= so that a shape holding exactly the field maximum still falls
            ' in a class.
            Dim dernière As Boolean = e.RowIndex = activshapefile.Categories.Count - 1
            Dim expression As String = "[" & champ & "]>=" & bornes(0) & " AND [" & champ & "]" & If(dernière, "<=", "<") & bornes(1)
            activshapefile.Categories(e.RowIndex).Expression = expression
            ' The expressions are reapplied so that shapes are reassigned to categories before
            ' ShapeCategory is counted below.
            activshapefile.Categories.ApplyExpressions()
            ' The generated name replaces any name typed in column 1. Bounds 10 and 25 give "[10 ;
            ' 25[", or "[10 ; 25]" on the last class.
            activshapefile.Categories(e.RowIndex).Name = "[" & bornes(0) & " ; " & bornes(1) & If(dernière, "]", "[")
            ' The fill colour is taken back from the colour cell, so the class keeps the colour
            ' shown in the grid.
            activshapefile.Categories(e.RowIndex).DrawingOptions.FillColor = CUInt(ColorTranslator.ToWin32(ligne.Cells(0).Style.BackColor))
            n = 0
            ' The count walks every shape once and counts those whose category index equals this
            ' row.
            For i As Integer = 0 To activshapefile.NumShapes - 1
                If activshapefile.ShapeCategory(i) = e.RowIndex Then n += 1
            Next
            ligne.Cells(1).Value = activshapefile.Categories(e.RowIndex).Name
            ligne.Cells(2).Value = expression
            ligne.Cells(3).Value = n
            ' vardiscret runs after the counts are updated. The statistics window is reopened only
            ' if it is already showing.
            vardiscret()
            If Statdiscret.Visible Then Button2_Click(sender, e)
        End If
        Redessiner()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The window's position is saved in xs and ys before Close. Then Close followed by Show
        ' reopens the window so that it reflects the current classes.
        xs = Statdiscret.Location.X
        ys = Statdiscret.Location.Y
        Statdiscret.Close()
        Statdiscret.Show()
    End Sub

    ''' <summary>
    ''' Applies the width (TrackBar1), colour (Button6) and selected line style (ListView1, in the
    ''' order solid, dot, dash-dot-dot, dash-dot, dash) to the layer and its classes.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' The selected item's index in ListView1 indexes this array, so the list must keep these
        ' five items in this order.
        Dim styles() As MapWinGIS.tkDashStyle = {MapWinGIS.tkDashStyle.dsSolid, MapWinGIS.tkDashStyle.dsDot, MapWinGIS.tkDashStyle.dsDashDotDot, MapWinGIS.tkDashStyle.dsDashDot, MapWinGIS.tkDashStyle.dsDash}
        For Each d In Dessins()
            ' The width comes from the track bar, not the text box. Text typed in the box reaches
            ' the layer only after TextBox1_TextChanged has moved the track bar and Apply has run.
            d.LineWidth = TrackBar1.Value
            d.LineColor = CUInt(ColorTranslator.ToWin32(Button6.BackColor))
            ' With nothing selected, each line's existing style is left unchanged.
            If ListView1.SelectedItems.Count > 0 Then d.LineStipple = styles(ListView1.SelectedItems(0).Index)
        Next
        Redessiner()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The dialog opens on the current line colour. Confirming it applies the colour at once.
        Principal.ColorDialog1.Color = Button6.BackColor
        If Principal.ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Button6.BackColor = Principal.ColorDialog1.Color
            ' Applying here also reapplies the current width and the selected style, not just the
            ' colour.
            Button7_Click(sender, e)
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        ' Changing the selection also raises this event with no item selected. The guard skips
        ' that case.
        If ListView1.SelectedItems.Count > 0 Then Button7_Click(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Text that is not a number is ignored. The value is clamped and then rounded: "12" gives
        ' 10, "0.4" gives 1, and "2.5" gives 2, because CInt rounds halves to even.
        If IsNumeric(TextBox1.Text) Then TrackBar1.Value = CInt(Math.Max(1, Math.Min(10, CDbl(TextBox1.Text))))
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        ' Setting the text raises TextChanged, which writes the same value back to the track bar.
        TextBox1.Text = TrackBar1.Value
    End Sub

    ''' <summary>
    ''' The close button on the Stroke tab, behaving like Button5 on the Fill tab.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Close()
    End Sub

End Class
