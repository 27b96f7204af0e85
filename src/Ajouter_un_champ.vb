''' <summary>
''' Adds a field (name, type, width, precision) to the layer of the open attribute table.
''' Also holds the routines the other field dialogs share.
''' </summary>
Public Class Ajouter_un_champ

    ''' <summary>
    ''' Set once in Load by couchetable. Every later edit and the grid refresh use this layer.
    ''' </summary>
    Private sf As MapWinGIS.Shapefile
    ''' <summary>
    ''' Key of the table window in tables. majtable uses it to find the grid to rebuild.
    ''' </summary>
    Private cle As String

    ''' <summary>
    ''' The layer of the open table and the key of its window in tables, as the table forms find them.
    ''' </summary>
    Friend Shared Function couchetable(ByRef cle As String) As MapWinGIS.Shapefile
        ' In Interfacex 3, the two image tables are recognised by nomtable, and each returns its
        ' own layer and window key.
        If Interfacex = 3 And nomtable = "Images_EM" Then
            cle = cletabsel2
            Return selshapefile3
        End If
        If Interfacex = 3 And nomtable = "images_EG" Then
            cle = cletabsel3
            Return selshapefile2
        End If
        ' Otherwise the active layer and table are resolved, and the key joins their two numbers
        ' as text. Example: tabactif 2 and lay 5 give "25".
        layactif()
        tabact()
        cle = tabactif.ToString & lay.ToString
        Return activshapefile
    End Function

    ''' <summary>
    ''' The comparison ignores case, so "Area" and "AREA" count as the same field. A layer with no
    ''' fields gives False.
    ''' </summary>
    Friend Shared Function champexiste(sf As MapWinGIS.Shapefile, nomchamp As String) As Boolean
        For j As Integer = 0 To sf.NumFields - 1
            If String.Compare(sf.Field(j).Name, nomchamp, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Replaces field n by f and writes the values back, then saves the layer.
    ''' </summary>
    Friend Shared Sub remplacerchamp(sf As MapWinGIS.Shapefile, n As Integer, f As MapWinGIS.Field, valeurs() As Object)
        ' valeurs is indexed by shape row and must hold at least NumShapes entries. Inserting at n
        ' after deleting keeps every other field at its index.
        sf.StartEditingTable()
        sf.EditDeleteField(n)
        sf.EditInsertField(f, n)
        For r As Integer = 0 To sf.NumShapes - 1
            sf.EditCellValue(n, r, valeurs(r))
        Next
        sf.StopEditingTable()
        sf.Save()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid of the table window from the layer, as Réorganiserchamps does.
    ''' </summary>
    Friend Shared Sub majtable(sf As MapWinGIS.Shapefile, cle As String)
        ' No open window for this key means there is no grid to rebuild.
        If Not tables.Contains(cle) Then Exit Sub
        Dim t As Table = tables(cle)
        Dim dt As New DataTable
        Dim row As DataRow
        t.ToolStripComboBox1.Items.Clear()
        For j As Integer = 0 To sf.NumFields - 1
            ' Integer fields become Int64 columns and double fields become Double columns. Every
            ' other field type is shown as text.
            If sf.Field(j).Type = MapWinGIS.FieldType.INTEGER_FIELD Then
                dt.Columns.Add(sf.Field(j).Name, GetType(Int64))
            ElseIf sf.Field(j).Type = MapWinGIS.FieldType.DOUBLE_FIELD Then
                dt.Columns.Add(sf.Field(j).Name, GetType(Double))
            Else
                dt.Columns.Add(sf.Field(j).Name, GetType(String))
            End If
            t.ToolStripComboBox1.Items.Add(sf.Field(j).Name)
        Next
        For i As Integer = 0 To sf.NumShapes - 1
            row = dt.NewRow
            For j As Integer = 0 To sf.NumFields - 1
                Dim v As Object = sf.CellValue(j, i)
                ' A cell is left empty when its value is Nothing, or when it is not numeric in a
                ' numeric column. Example: "abc" in a Double column stays blank.
                If v IsNot Nothing AndAlso (dt.Columns(j).DataType Is GetType(String) OrElse IsNumeric(v)) Then row(j) = v
            Next
            dt.Rows.Add(row)
        Next
        t.DataGridView1.DataSource = dt
        ' Columns(0) exists only when the layer has fields, so the first-column styling waits for
        ' that.
        If sf.NumFields > 0 Then
            t.ToolStripComboBox1.SelectedIndex = 0
            t.DataGridView1.EnableHeadersVisualStyles = False
            t.DataGridView1.Columns(0).HeaderCell.Style.BackColor = Color.Orchid
            t.DataGridView1.Columns(0).Frozen = True
        End If
        ' With sorting off, grid row i stays shape i, which the selection loop below depends on.
        For Each c As DataGridViewColumn In t.DataGridView1.Columns
            c.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        t.DataGridView1.ClearSelection()
        ' Grid rows are selected to match the layer's shape selection.
        For i As Integer = 0 To sf.NumShapes - 1
            If sf.ShapeSelected(i) Then t.DataGridView1.Rows(i).Selected = True
        Next
    End Sub

    Private Sub Ajouter_un_champ_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Owner = Principal
        ' The layer and key must be resolved before Button1 can check or add fields.
        sf = couchetable(cle)
        If LN = "FR" Then
            Me.Text = "Ajouter un champ"
            Label1.Text = "Nom"
            Label2.Text = "Type"
            Label3.Text = "Largeur"
            Label4.Text = "Précision"
            Button1.Text = "Ajouter"
            Button2.Text = "Annuler"
            ComboBox1.Items.AddRange(New Object() {"Texte", "Entier", "Réel"})
        Else
            Me.Text = "Add a field"
            Label1.Text = "Name"
            Label2.Text = "Type"
            Label3.Text = "Width"
            Label4.Text = "Precision"
            Button1.Text = "Add"
            Button2.Text = "Cancel"
            ComboBox1.Items.AddRange(New Object() {"Text", "Integer", "Double"})
        End If
        ' Setting the index raises SelectedIndexChanged, which fills in the default width and
        ' precision for text.
        ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The list follows FieldType: 0 text, 1 integer, 2 double.
        Select Case ComboBox1.SelectedIndex
            Case 0
                NumericUpDown1.Value = 50
                NumericUpDown2.Value = 0
            Case 1
                NumericUpDown1.Value = 10
                NumericUpDown2.Value = 0
            Case 2
                NumericUpDown1.Value = 18
                NumericUpDown2.Value = 6
        End Select
        ' Precision can be edited only for doubles.
        NumericUpDown2.Enabled = (ComboBox1.SelectedIndex = 2)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Trimming means a name made only of spaces counts as empty.
        Dim nomchamp As String = Trim(TextBox1.Text)
        If nomchamp = "" Then
            MsgBox(If(LN = "FR", "Saisissez le nom du champ", "Enter the name of the field"))
            Exit Sub
        End If
        If champexiste(sf, nomchamp) Then
            MsgBox(If(LN = "FR", "Le champ " & nomchamp & " existe déjà", "The field " & nomchamp & " already exists"))
            Exit Sub
        End If
        sf.StartEditingTable()
        ' The precision from NumericUpDown2 is passed before the width from NumericUpDown1.
        sf.EditAddField(nomchamp, CType(ComboBox1.SelectedIndex, MapWinGIS.FieldType), CInt(NumericUpDown2.Value), CInt(NumericUpDown1.Value))
        sf.StopEditingTable()
        sf.Save()
        ' The grid is rebuilt from the layer so the new column appears.
        majtable(sf, cle)
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
