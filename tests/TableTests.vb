Imports System.IO
Imports System.Drawing
Imports System.Reflection
Imports MapMorphy.My

''' <summary>
''' xUnit creates a new instance for each test and calls Dispose after it, so each test starts with
''' its own Open() and leaves no Table form behind. The helpers below drive the forms by calling
''' their protected event methods through reflection, with no real mouse or keyboard.
''' </summary>
Public Class TableTests
    Implements IDisposable

    ''' <summary>Closes the tables, as a user does before the next project.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                ' ToArray copies the open tables before any of them closes. Closing a form removes
                ' it from Application.OpenForms, and enumerating that live collection while it
                ' changes would throw.
                For Each f In Application.OpenForms.OfType(Of MapMorphy.Table)().ToArray()
                    f.Close()
                Next
            End Sub)
    End Sub

    ''' <summary>Makes the layer named so active in Contrôle's legend (tab Formes) by a click on its row.</summary>
    Private Shared Sub Activate(name As String)
        Dim c = MyProject.Forms.Contrôle
        ' The legend sits on the first tab, so that tab is brought forward before the synthetic
        ' click on the legend.
        c.TabControl1.SelectedIndex = 0
        Dim m = MyProject.Forms.Principal.AxMap1
        ' Every layer whose name starts with the given text gets a click, not just the first.
        ' StartsWith is used because a layer's name can carry a suffix, such as " (1/5)" once it
        ' has a selection.
        For i = 0 To m.NumLayers - 1
            Dim h = m.LayerHandle(i)
            If m.LayerName(h).StartsWith(name) Then
                ' The y value assumes the legend draws layers in reverse order in rows 20 pixels
                ' high, with +5 landing inside the row. With three layers, i = 0 gives
                ' (3-1-0)*20+5 = 45, the third row, and i = 2 gives 5, the top row.
                Dim e As New MouseEventArgs(MouseButtons.Left, 1, 60, (m.NumLayers - 1 - i) * 20 + 5, 0)
                ' OnMouseDown and OnMouseUp are protected, so reflection calls them directly. The
                ' down/up pair raises the same events a real click on Legend1 would.
                GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.Legend1, {e})
                GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.Legend1, {e})
            End If
        Next
    End Sub

    Private Shared Sub Press(item As ToolStripItem)
        ' Calls the protected OnClick through reflection, which raises the item's Click event
        ' without any mouse input.
        GetType(ToolStripItem).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, {EventArgs.Empty})
    End Sub

    ''' <summary>Loads a type-2 project and opens the reference points' table with Principal's table button.</summary>
    Private Shared Function Open() As MapMorphy.Table
        Project.Load(2)
        ' The return value is thrown away, which clears the messages the project load produced.
        ' Later TakeMessages checks then see only those caused by the test's own steps.
        TakeMessages()
        Return Run(Function()
                       Activate("Points_de_référence")
                       Press(MyProject.Forms.Principal.ToolStripButton53)
                       ' The table just opened is taken as the last Table in OpenForms.
                       Return Application.OpenForms.OfType(Of MapMorphy.Table)().Last()
                   End Function)
    End Function

    Private Shared Function Cells(t As MapMorphy.Table, col As String) As String
        ' Joins the column's values in the grid's current row order, which is why the sort test
        ' can read an ordering through it. CStr turns a Nothing cell into an empty string, so an
        ' empty cell shows as nothing between two commas.
        Return String.Join(",", t.DataGridView1.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(col).Value)))
    End Function

    ''' <summary>
    ''' A fresh Shapefile object is read from the file, so assertions see what was written to disk
    ''' rather than the in-memory active layer.
    ''' </summary>
    Private Shared Function Reopen(file As String) As MapWinGIS.Shapefile
        Dim sf As New MapWinGIS.Shapefile
        sf.Open(file)
        Return sf
    End Function

    ''' <summary>
    ''' Finds the column index by name and reads the cell for that shape. It returns Nothing when no
    ''' field has that name, and CInt(Nothing) then gives 0.
    ''' </summary>
    Private Shared Function Value(sf As MapWinGIS.Shapefile, field As String, shape As Integer) As Object
        For f = 0 To sf.NumFields - 1
            If sf.Field(f).Name = field Then Return sf.CellValue(f, shape)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub The_table_shows_the_layer_values_and_an_edit_saved_is_in_the_dbf()
        Dim t = Open()
        ' The five reference points carry Code_pt 1 to 5 in shape order.
        Assert.Equal("1,2,3,4,5", Run(Function() Cells(t, "Code_pt")))
        Dim file As String = Run(Function()
                                     ' ToolStripButton5 toggles edit mode: the first press enters
                                     ' it, and the second press, after the change, saves and
                                     ' leaves it.
                                     Press(t.ToolStripButton5)
                                     ' Row 2 is the third point, so its Code_pt goes from 3 to 33.
                                     ' Shape 2 in the reopened file must then hold 33.
                                     t.DataGridView1.Rows(2).Cells("Code_pt").Value = 33
                                     Press(t.ToolStripButton5)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Dim sf = Reopen(file)
        Assert.Equal(33, CInt(Value(sf, "Code_pt", 2)))
        Assert.False(Run(Function() t.ToolStripButton5.Checked))
    End Sub

    <Fact>
    Public Sub Cancel_edit_leaves_the_dbf_as_it_was()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     ' Edit mode is entered and row 1's value of 2 is changed.
                                     ' ToolStripButton7 then cancels instead of saving.
                                     Press(t.ToolStripButton5)
                                     t.DataGridView1.Rows(1).Cells("Code_pt").Value = 44
                                     Press(t.ToolStripButton7)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Dim sf = Reopen(file)
        ' Both the file and the grid still hold the original 2. Afterwards the edit button is
        ' enabled again and unchecked.
        Assert.Equal(2, CInt(Value(sf, "Code_pt", 1)))
        Assert.Equal("1,2,3,4,5", Run(Function() Cells(t, "Code_pt")))
        Assert.True(Run(Function() t.ToolStripButton5.Enabled AndAlso Not t.ToolStripButton5.Checked))
    End Sub

    <Fact>
    Public Sub Selection_by_expression_selects_the_matching_rows_and_shapes()
        Dim t = Open()
        Dim r = Run(Function()
                        Press(t.Expression_selToolStripMenuItem)
                        Dim q = MyProject.Forms.RequêteSQL
                        ' Code_pt 4 and 5 belong to shapes 3 and 4 (zero-based), so the expected
                        ' result is "3,4|4,5": shape indices on the left, row values on the right.
                        q.requête.Text = "[Code_pt] >= 4"
                        Project.Click(q.Button16)
                        Dim sf = MapMorphy.Module1.activshapefile
                        Dim shapes = String.Join(",", Enumerable.Range(0, sf.NumShapes).Where(Function(i) sf.ShapeSelected(i)))
                        ' SelectedRows follows the order of selection, not display, so values are
                        ' sorted before joining. The sort is a string sort, which is enough for
                        ' single digits.
                        Dim rows = String.Join(",", t.DataGridView1.SelectedRows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells("Code_pt").Value)).OrderBy(Function(x) x))
                        Return shapes & "|" & rows
                    End Function)
        Assert.Equal("3,4|4,5", r)
    End Sub

    <Fact>
    Public Sub A_wrong_expression_gets_its_message()
        Dim t = Open()
        Run(Sub()
                Press(t.Expression_selToolStripMenuItem)
                ' Malformed on purpose: the dialog must report it instead of selecting anything.
                MyProject.Forms.RequêteSQL.requête.Text = "[Code_pt] >>= "
                Project.Click(MyProject.Forms.RequêteSQL.Button16)
            End Sub)
        Assert.Contains("Requête non valide ou sans résultat", TakeMessages())
    End Sub

    Private Shared Function Columns(t As MapMorphy.Table) As String
        Return String.Join(",", t.DataGridView1.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name))
    End Function

    Private Shared Function Fields(file As String) As String
        Dim sf = Reopen(file)
        ' Each field reads as name:type number. Code_pt shows as 1 while its grid label reads
        ' INTEGER_FIELD, and a field converted to strings shows as 0.
        Return String.Join(",", Enumerable.Range(0, sf.NumFields).Select(Function(f) sf.Field(f).Name & ":" & CInt(sf.Field(f).Type)))
    End Function

    <Fact>
    Public Sub A_field_is_added_but_not_with_an_empty_or_existing_name()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.AjouterUnChampToolStripMenuItem)
                                     Dim d = MyProject.Forms.Ajouter_un_champ
                                     ' The first click has an empty name and gets the "Saisissez"
                                     ' message.
                                     Project.Click(d.Button1)
                                     ' "code_PT" differs from the existing Code_pt only in case
                                     ' and is still refused, so the dialog compares names without
                                     ' regard to case.
                                     d.TextBox1.Text = "code_PT"
                                     Project.Click(d.Button1)
                                     d.TextBox1.Text = "Surf"
                                     ' Type index 2 in the combo gives Surf:2 in the file.
                                     d.ComboBox1.SelectedIndex = 2
                                     Project.Click(d.Button1)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        ' Messages come back in the order they were raised: first the empty name, then the
        ' duplicate.
        Assert.Equal({"Saisissez le nom du champ", "Le champ code_PT existe déjà"}, TakeMessages())
        Assert.Equal("ID,Code_pt,Surf", Run(Function() Columns(t)))
        Assert.Equal("ID:1,Code_pt:1,Surf:2", Fields(file))
    End Sub

    <Fact>
    Public Sub A_field_is_deleted_but_not_with_none_ticked()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.SupprimerUnChampToolStripMenuItem)
                                     Dim d = MyProject.Forms.Supprimer_un_champ
                                     ' Nothing is ticked yet, so this click only raises the
                                     ' message.
                                     Project.Click(d.Button1)
                                     ' Item 1 is Code_pt, since afterwards only ID is left in both
                                     ' the grid and the file.
                                     d.CheckedListBox1.SetItemChecked(1, True)
                                     Project.Click(d.Button1)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"Cochez le ou les champs à supprimer"}, TakeMessages())
        Assert.Equal("ID", Run(Function() Columns(t)))
        Assert.Equal("ID:1", Fields(file))
    End Sub

    <Fact>
    Public Sub A_field_is_renamed_but_not_to_an_empty_or_existing_name()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.RenommerUnChampToolStripMenuItem)
                                     Dim d = MyProject.Forms.Modifiernomchamp
                                     ' Index 1 picks Code_pt: the renamed column Repere keeps
                                     ' exactly Code_pt's values.
                                     d.ComboBox1.SelectedIndex = 1
                                     Project.Click(d.Button1)
                                     ' "id" matches "ID" apart from case and is refused, like the
                                     ' duplicate name in the add-field dialog.
                                     d.TextBox1.Text = "id"
                                     Project.Click(d.Button1)
                                     d.TextBox1.Text = "Repere"
                                     Project.Click(d.Button1)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"Saisissez le nouveau nom du champ", "Le champ id existe déjà"}, TakeMessages())
        Assert.Equal("1,2,3,4,5", Run(Function() Cells(t, "Repere")))
        Assert.Equal("ID:1,Repere:1", Fields(file))
        ' Shape 3 still holds 4, so the rename keeps the stored values.
        Assert.Equal(4, CInt(Value(Reopen(file), "Repere", 3)))
    End Sub

    <Fact>
    Public Sub A_field_type_is_changed_with_its_values_but_not_to_the_same_type()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.ModifierLeTypeDunChampToolStripMenuItem)
                                     Dim d = MyProject.Forms.modifertypechamp
                                     ' Both combos at index 1 pick Code_pt and its current type,
                                     ' which produces "Le champ est déjà de ce type". Type index 0
                                     ' then converts the field.
                                     d.ComboBox1.SelectedIndex = 1
                                     d.ComboBox2.SelectedIndex = 1
                                     Project.Click(d.Button1)
                                     d.ComboBox2.SelectedIndex = 0
                                     Project.Click(d.Button1)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"Le champ est déjà de ce type"}, TakeMessages())
        Assert.Equal("ID:1,Code_pt:0", Fields(file))
        ' After conversion the dbf holds text, so shape 2's value compares equal to the string
        ' "3", not to the integer 3. The grid column's ValueType also becomes String.
        Assert.Equal("3", Value(Reopen(file), "Code_pt", 2))
        Assert.Equal(GetType(String), Run(Function() t.DataGridView1.Columns("Code_pt").ValueType))
    End Sub

    <Fact>
    Public Sub A_function_fills_a_field_but_wants_numeric_arguments()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.FonctionToolStripMenuItem)
                                     Dim d = MyProject.Forms.Fonctions
                                     ' With argument 2 the chosen function turns every value v
                                     ' into v squared (1→1, ..., 5→25). It is written back into
                                     ' Code_pt, picked by ComboBox1 index 1.
                                     d.ListBox1.SelectedIndex = 3
                                     d.ComboBox1.SelectedIndex = 1
                                     d.ComboBox2.SelectedIndex = 1
                                     ' A non-numeric argument must be refused before anything is
                                     ' written. That gives the single message for argument 1.
                                     d.TextBox1.Text = "deux"
                                     Project.Click(d.Button2)
                                     d.TextBox1.Text = "2"
                                     Project.Click(d.Button2)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"L'argument 1 doit être numérique"}, TakeMessages())
        Assert.Equal("1,4,9,16,25", Run(Function() Cells(t, "Code_pt")))
        Assert.Equal(25, CInt(Value(Reopen(file), "Code_pt", 4)))
    End Sub

    <Fact>
    Public Sub Geometry_writes_the_centroid_into_a_field_but_wants_a_field()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.AjouterUnChampToolStripMenuItem)
                                     ' Yc is added as a type-2 field, the same type Surf got in
                                     ' the add-field test.
                                     MyProject.Forms.Ajouter_un_champ.TextBox1.Text = "Yc"
                                     MyProject.Forms.Ajouter_un_champ.ComboBox1.SelectedIndex = 2
                                     Project.Click(MyProject.Forms.Ajouter_un_champ.Button1)
                                     Press(t.GéométrieToolStripMenuItem)
                                     Dim d = MyProject.Forms.Géométrie
                                     d.ComboBox1.SelectedIndex = 1
                                     ' No destination field is chosen yet, so this click only
                                     ' gives the "Choisissez la mesure" message. ComboBox2 index 2
                                     ' then picks Yc, the third field after ID and Code_pt.
                                     Project.Click(d.Button1)
                                     d.ComboBox2.SelectedIndex = 2
                                     Project.Click(d.Button1)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"Choisissez la mesure et le champ où l'écrire"}, TakeMessages())
        Dim sf = Reopen(file)
        ' For a point shape the centroid is the point itself, so the expected Yc values are the
        ' points' own y coordinates.
        Dim ys = Enumerable.Range(0, 5).Select(Function(i) sf.Shape(i).Point(0).y).ToArray()
        ' Tolerance accepts differences below 0.000001, since the value read back from the dbf
        ' need not match the double exactly.
        Assert.Equal(ys, Enumerable.Range(0, 5).Select(Function(i) CDbl(Value(sf, "Yc", i))).ToArray(), New Tolerance())
        ' The int overload of Assert.Equal compares to 6 decimal places.
        Assert.Equal(ys(4), Run(Function() CDbl(t.DataGridView1.Rows(4).Cells("Yc").Value)), 6)
    End Sub

    ''' <summary>Types a file name into the next file dialog the program opens (one it makes itself); Enter is pressed by Ui.</summary>
    Private Shared Sub NameNextFile(file As String)
        ' Polls every 50 ms, up to 100 times (about 5 seconds), for a visible form whose type name
        ' is DialogForm. It is started before the press that opens the dialog, so it is already
        ' watching when the dialog appears.
        Dim w As New Threading.Thread(Sub()
                                          For n = 1 To 100
                                              Threading.Thread.Sleep(50)
                                              Dim f As Form = Nothing
                                              Try
                                                  ' Reading OpenForms from this second thread can
                                                  ' throw while the UI thread is changing the
                                                  ' collection. The exception is swallowed and the
                                                  ' next round tries again.
                                                  f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm")
                                              Catch
                                              End Try
                                              If f Is Nothing Then Continue For
                                              ' The dialog form's private owner field leads to the
                                              ' FileDialog. That dialog's private fileNameComboBox
                                              ' is the box where the name is typed.
                                              Dim d As Object = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                              Dim cb = CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(d), ComboBox)
                                              ' The text is set through f.Invoke, so the change
                                              ' runs on the thread that owns the dialog's
                                              ' controls.
                                              f.Invoke(Sub() cb.Text = file)
                                              Return
                                          Next
                                      End Sub)
        ' As a background thread, a poller that never finds a dialog does not keep the test
        ' process alive.
        w.IsBackground = True
        w.Start()
    End Sub

    Private Shared Sub Query(t As MapMorphy.Table, expression As String)
        ' Same steps as the selection-by-expression test, bundled for tests that only need a
        ' selection.
        Press(t.Expression_selToolStripMenuItem)
        MyProject.Forms.RequêteSQL.requête.Text = expression
        Project.Click(MyProject.Forms.RequêteSQL.Button16)
    End Sub

    Private Shared Function Selected(t As MapMorphy.Table) As String
        Return String.Join(",", t.DataGridView1.SelectedRows.Cast(Of DataGridViewRow).Select(Function(x) CStr(x.Cells("Code_pt").Value)).OrderBy(Function(x) x))
    End Function

    Private Shared Function Chosen() As String
        Dim sf = MapMorphy.Module1.activshapefile
        ' Returns the indices of the selected shapes of the active layer as "3,4", in shape order.
        Return String.Join(",", Enumerable.Range(0, sf.NumShapes).Where(Function(i) sf.ShapeSelected(i)))
    End Function

    <Fact>
    Public Sub The_calculator_computes_a_field_and_refuses_a_wrong_expression()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.CalculerToolStripMenuItem)
                                     Dim d = MyProject.Forms.Calculatrice
                                     d.Calcul.Text = "[Code_pt] * 10 + [ID]"
                                     ' No destination field is chosen yet, which gives the first
                                     ' message. ComboBox1 index 0 then picks Code_pt.
                                     Project.Click(d.Button8)
                                     d.ComboBox1.SelectedIndex = 0
                                     ' A doubled operator must give "Calcul invalide" and leave
                                     ' the values alone.
                                     d.Calcul.Text = "[Code_pt] * * 10"
                                     Project.Click(d.Button8)
                                     d.Calcul.Text = "[Code_pt] * 10 + [ID]"
                                     Project.Click(d.Button8)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"Choisissez un champ de destination pour le calcul", "Calcul invalide"}, TakeMessages())
        ' ID runs 0 to 4, so Code_pt*10+ID gives 1*10+0 = 10, 2*10+1 = 21, up to 5*10+4 = 54.
        Assert.Equal("10,21,32,43,54", Run(Function() Cells(t, "Code_pt")))
        Assert.Equal(54, CInt(Value(Reopen(file), "Code_pt", 4)))
    End Sub

    <Fact>
    Public Sub Fields_are_reordered_but_ID_stays_first()
        Dim t = Open()
        Dim file As String = Run(Function()
                                     Press(t.AjouterUnChampToolStripMenuItem)
                                     MyProject.Forms.Ajouter_un_champ.TextBox1.Text = "Nom"
                                     ' Nom is added with the default type, which shows as 0 in
                                     ' Fields.
                                     Project.Click(MyProject.Forms.Ajouter_un_champ.Button1)
                                     Press(t.RéorganiserLesChampsToolStripMenuItem)
                                     Dim d = MyProject.Forms.Réorganiserchamps
                                     d.ListBox1.SelectedIndex = 0
                                     ' Index 0 is ID, and Button4 on it only gives the message
                                     ' that ID cannot move.
                                     Project.Click(d.Button4)
                                     d.ListBox1.SelectedIndex = 2
                                     ' Index 2 is Nom, and Button3 moves it up past Code_pt,
                                     ' giving ID,Nom,Code_pt. The values follow their field: shape
                                     ' 4 still holds 5.
                                     Project.Click(d.Button3)
                                     Return MapMorphy.Module1.activshapefile.Filename
                                 End Function)
        Assert.Equal({"Le champ ID ne peut être déplacé."}, TakeMessages())
        Assert.Equal("ID,Nom,Code_pt", Run(Function() Columns(t)))
        Assert.Equal("ID:1,Nom:0,Code_pt:1", Fields(file))
        Assert.Equal(5, CInt(Value(Reopen(file), "Code_pt", 4)))
    End Sub

    <Fact>
    Public Sub A_tab_separated_file_is_joined_on_a_key_into_a_new_shapefile()
        Dim t = Open()
        ' The text file and the joined output are written beside the active layer's own file.
        Dim dir As String = Path.GetDirectoryName(Run(Function() MapMorphy.Module1.activshapefile.Filename).Replace("\", "/"))
        Dim txt As String = Path.Combine(dir, "noms.txt"), output As String = Path.Combine(dir, "joint.shp")
        'La dernière ligne n'a pas de rang : les colonnes viennent de l'en-tête
        File.WriteAllText(txt, "Code" & vbTab & "Nom" & vbTab & "Rang" & vbLf & "2" & vbTab & "deux" & vbTab & "1" & vbLf & "4" & vbTab & "quatre" & vbLf)
        Run(Sub()
                Press(t.JoindreToolStripMenuItem)
                Dim d = MyProject.Forms.Jointure_attrib
                d.OpenFileDialog1.FileName = txt
                ' Button1 reads the text file named in OpenFileDialog1. ComboBox1 index 1
                ' (Code_pt) and ComboBox2 index 0 (Code) then form the join key, and Button3
                ' writes the result to SaveFileDialog1's name.
                Project.Click(d.Button1)
                d.ComboBox1.SelectedIndex = 1
                d.ComboBox2.SelectedIndex = 0
                d.SaveFileDialog1.FileName = output
                Project.Click(d.Button3)
            End Sub)
        Dim sf = Reopen(output)
        Assert.Equal(5, sf.NumShapes)
        ' The three text columns are appended after the layer's fields, each with type 0.
        Assert.Equal("ID:1,Code_pt:1,Code:0,Nom:0,Rang:0", Fields(output))
        ' Shape 1 has Code_pt 2 and matches the "2" line. Shape 3 has Code_pt 4 and gets "quatre"
        ' with an empty Rang. Shape 0 matches no line and gets empty values.
        Assert.Equal("deux", Value(sf, "Nom", 1))
        Assert.Equal("1", Value(sf, "Rang", 1))
        Assert.Equal("quatre", Value(sf, "Nom", 3))
        Assert.True(String.IsNullOrEmpty(CStr(Value(sf, "Rang", 3))))
        Assert.True(String.IsNullOrEmpty(CStr(Value(sf, "Nom", 0))))
    End Sub

    <Fact>
    Public Sub The_layer_and_then_its_selection_are_exported()
        Dim t = Open()
        Dim dir As String = Path.GetDirectoryName(Run(Function() MapMorphy.Module1.activshapefile.Filename).Replace("\", "/"))
        Dim all As String = Path.Combine(dir, "tout.shp"), part As String = Path.Combine(dir, "partie.shp")
        Run(Sub()
                ' Nothing is selected at the first export, so the whole layer goes to tout.shp.
                ' The second export, after the query, writes only shapes 3 and 4 to partie.shp.
                NameNextFile(all)
                Press(t.ExporterToolStripMenuItem)
                Query(t, "[Code_pt] >= 4")
                NameNextFile(part)
                Press(t.ExporterToolStripMenuItem)
            End Sub)
        Assert.Equal({1, 2, 3, 4, 5}, Enumerable.Range(0, 5).Select(Function(i) CInt(Value(Reopen(all), "Code_pt", i))))
        Dim sf = Reopen(part)
        Assert.Equal(2, sf.NumShapes)
        Assert.Equal({4, 5}, Enumerable.Range(0, 2).Select(Function(i) CInt(Value(sf, "Code_pt", i))))
        ' The second exported shape must be the same point as shape 4 of the full export, so
        ' geometry travels with the attributes.
        Assert.Equal(Reopen(all).Shape(4).Point(0).y, sf.Shape(1).Point(0).y)
    End Sub

    <Fact>
    Public Sub The_menu_and_the_buttons_sort_the_reference_field_descending_then_ascending()
        Dim t = Open()
        Dim r = Run(Function()
                        ' Index 1 makes Code_pt, the grid's second column, the reference field
                        ' used by the sort menu items and by ToolStripButton12 and 13.
                        t.ToolStripComboBox1.SelectedIndex = 1
                        Press(t.TriDescendantDuChampToolStripMenuItem)
                        Dim down = Cells(t, "Code_pt")
                        Press(t.TriAscendantDuChampToolStripMenuItem)
                        Dim up = Cells(t, "Code_pt")
                        Press(t.ToolStripButton12)
                        Dim down2 = Cells(t, "Code_pt")
                        Press(t.ToolStripButton13)
                        Return down & "|" & up & "|" & down2 & "|" & Cells(t, "Code_pt")
                    End Function)
        Assert.Equal("5,4,3,2,1|1,2,3,4,5|5,4,3,2,1|1,2,3,4,5", r)
    End Sub

    <Fact>
    Public Sub A_row_header_click_selects_the_shape_and_a_map_click_selects_the_row()
        Dim t = Open()
        Dim r = Run(Function()
                        Dim g = t.DataGridView1
                        ' Column -1 is the row header, so the click falls in the middle of row 1's
                        ' header. That selects shape 1, and the layer name then reads
                        ' "Points_de_référence (1/5)".
                        Dim c = g.GetCellDisplayRectangle(-1, 1, False)
                        Dim e As New MouseEventArgs(MouseButtons.Left, 1, c.X + c.Width \ 2, c.Y + c.Height \ 2, 0)
                        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {e})
                        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {e})
                        Dim fromGrid = Chosen() & " " & MyProject.Forms.Principal.AxMap1.get_LayerName(MapMorphy.Module1.lay)
                        Dim p = MyProject.Forms.Principal
                        Press(p.ToolStripButton10)
                        Press(p.ToolStripButton23)
                        'Vue sur les points de référence (centrés réduits, petits à côté des points images)
                        p.AxMap1.ZoomToLayer(MapMorphy.Module1.lay)
                        ' Shape 3's map coordinates are turned into map pixels, so the synthetic
                        ' click lands on that point.
                        Dim s = MapMorphy.Module1.activshapefile.Shape(3).Point(0)
                        Dim a, b As Double
                        p.AxMap1.ProjToPixel(s.x, s.y, a, b)
                        Dim m As New MouseEventArgs(MouseButtons.Left, 1, CInt(a), CInt(b), 0)
                        ' The lookup passes the parameter type, so the overload taking
                        ' MouseEventArgs is chosen among the map control's members.
                        p.AxMap1.GetType().GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(p.AxMap1, {m})
                        p.AxMap1.GetType().GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(MouseEventArgs)}, Nothing).Invoke(p.AxMap1, {m})
                        Return fromGrid & "|" & Chosen() & " " & Selected(t)
                    End Function)
        ' "3 4" after the bar: the map click selected shape 3, and the grid's selected row is the
        ' one with Code_pt 4.
        Assert.Equal("1 Points_de_référence (1/5)|3 4", r)
    End Sub

    <Fact>
    Public Sub Zoom_to_the_selection_and_limit_the_grid_to_it()
        Dim t = Open()
        Dim r = Run(Function()
                        ' This first press has an empty selection and gives the message.
                        Press(t.ToolStripButton1)
                        Query(t, "[Code_pt] <= 2")
                        Dim m = MyProject.Forms.Principal.AxMap1
                        Press(t.ToolStripButton1)
                        Dim ex As MapWinGIS.Extents = m.Extents
                        Dim sf = MapMorphy.Module1.activshapefile
                        ' Only y is checked. Shapes 0 and 1 (Code_pt 1 and 2) must fall inside the
                        ' zoomed extents, and the other three outside.
                        Dim inside = Enumerable.Range(0, 5).Select(Function(i) sf.Shape(i).Point(0)).Select(Function(q) q.y >= ex.yMin AndAlso q.y <= ex.yMax)
                        ' ToolStripButton2 limits the grid to the selected rows, and
                        ' ToolStripButton3 shows all rows again. The selection of 1,2 survives
                        ' both.
                        Press(t.ToolStripButton2)
                        Dim limited = Cells(t, "Code_pt")
                        Press(t.ToolStripButton3)
                        Return String.Join(",", inside) & "|" & limited & "|" & Cells(t, "Code_pt") & " " & Selected(t)
                    End Function)
        Assert.Equal({"La sélection est vide dans la couche active !"}, TakeMessages())
        Assert.Equal("True,True,False,False,False|1,2|1,2,3,4,5 1,2", r)
    End Sub

    <Fact>
    Public Sub Contrôle_s_layer_menu_opens_the_table_and_closing_it_gives_the_openers_back()
        Project.Load(2)
        Dim r = Run(Function()
                        Activate("Points_de_référence")
                        Dim c = MyProject.Forms.Contrôle, p = MyProject.Forms.Principal
                        Press(c.menu_table)
                        ' Single fails if the menu opened no table or more than one.
                        Dim t = Application.OpenForms.OfType(Of MapMorphy.Table)().Single()
                        ' While the table is open, both ways of opening it are disabled. After
                        ' Close both are enabled again.
                        Dim opened = t.Text & " " & t.DataGridView1.RowCount & " " & c.menu_table.Enabled & " " & p.ToolStripButton53.Enabled
                        t.Close()
                        Return opened & "|" & c.menu_table.Enabled & " " & p.ToolStripButton53.Enabled
                    End Function)
        Assert.Equal("Points_de_référence 5 False False|True True", r)
    End Sub

    <Fact>
    Public Sub A_wrong_value_typed_in_edit_mode_gets_its_message_and_blocks_the_save_until_mended()
        Dim t = Open()
        Dim r = Run(Function()
                        Press(t.ToolStripButton5)
                        Dim g = t.DataGridView1
                        g.CurrentCell = g.Rows(0).Cells("Code_pt")
                        g.BeginEdit(True)
                        ' Text typed in an integer column is rejected when the edit ends. That
                        ' raises "erreur de saisie" and disables both save and cancel.
                        g.EditingControl.Text = "abc"
                        g.EndEdit()
                        Dim blocked = t.ToolStripButton5.Enabled & " " & t.ToolStripButton7.Enabled
                        ' The editing control is used again, because the edit stays open after the
                        ' rejected value. A valid 7 enables saving again.
                        g.EditingControl.Text = "7"
                        g.EndEdit()
                        Return blocked & "|" & t.ToolStripButton5.Enabled & " " & CStr(g.Rows(0).Cells("Code_pt").Value)
                    End Function)
        Assert.Equal({"erreur de saisie"}, TakeMessages())
        Assert.Equal("False False|True 7", r)
    End Sub

    Private Shared Sub Mouse(c As Control, x As Integer, y As Integer, name As String)
        ' Raises a left-button event with one click at (x, y) through the protected handler named
        ' in name.
        GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>Mouse down (and up unless told not to) on a cell of the grid.</summary>
    Private Shared Sub ClickCell(g As DataGridView, col As Integer, row As Integer, Optional up As Boolean = True)
        ' The target is the centre of the cell's displayed rectangle. With up False the button
        ' stays down, which the locate mode needs to keep its mark on screen.
        Dim c = g.GetCellDisplayRectangle(col, row, False)
        Mouse(g, c.X + c.Width \ 2, c.Y + c.Height \ 2, "OnMouseDown")
        If up Then Mouse(g, c.X + c.Width \ 2, c.Y + c.Height \ 2, "OnMouseUp")
    End Sub

    ''' <summary>The pixel of shape k of the active layer (or of the layer given) on the map's picture (dx to its right; atTop: on the top edge above it).</summary>
    Private Shared Function Pixel(k As Integer, Optional dx As Integer = 0, Optional atTop As Boolean = False, Optional layer As MapWinGIS.Shapefile = Nothing) As Color
        Dim m = MyProject.Forms.Principal.AxMap1
        ' If keeps the given layer when one is passed and falls back on the active layer
        ' otherwise.
        Dim p = If(layer, MapMorphy.Module1.activshapefile).Shape(k).Point(0)
        Dim a, b As Double
        m.ProjToPixel(p.x, p.y, a, b)
        ' The map is rendered into a bitmap of its own size with DrawToBitmap, and the pixel is
        ' read there. Using releases the bitmap once the colour has been read.
        Using bmp As New Bitmap(m.Width, m.Height)
            m.DrawToBitmap(bmp, New Rectangle(0, 0, m.Width, m.Height))
            ' With atTop the pixel is read at row 2, near the top edge straight above the shape.
            ' Otherwise it is read at the shape's own row.
            Return bmp.GetPixel(CInt(a) + dx, If(atTop, 2, CInt(b)))
        End Using
    End Function

    Private Shared Function View() As String
        Dim ex As MapWinGIS.Extents = MyProject.Forms.Principal.AxMap1.Extents
        ' Gives centre x;centre y;width, each rounded to 6 decimals. Extents from 0 to 10 in x and
        ' 2 to 6 in y give "5;4;10". Values built the same way in at() then compare as strings.
        Return Math.Round((ex.xMin + ex.xMax) / 2, 6) & ";" & Math.Round((ex.yMin + ex.yMax) / 2, 6) & ";" & Math.Round(ex.xMax - ex.xMin, 6)
    End Function

    <Fact>
    Public Sub A_cell_click_on_a_selected_row_zooms_to_moves_to_or_locates_its_shape()
        Dim t = Open()
        Dim r = Run(Function()
                        Dim g = t.DataGridView1, sf = MapMorphy.Module1.activshapefile
                        ' at(k, w) is the View string expected for a view centred on shape k with
                        ' width w.
                        Dim at = Function(k As Integer, w As String) Math.Round(sf.Shape(k).Point(0).x, 6) & ";" & Math.Round(sf.Shape(k).Point(0).y, 6) & ";" & w
                        Press(t.Tout_selToolStripMenuItem)
                        ' The width is taken after selecting all rows. Zoom and move must keep it
                        ' and only shift the centre.
                        Dim width = View().Split(";"c)(2)
                        Press(t.ZoomerToolStripMenuItem1)
                        ' In zoom mode, a click on row 2 centres the view on shape 2.
                        ClickCell(g, 1, 2)
                        Dim zoom = View() = at(2, width)
                        Dim item = t.ToolStripSplitButton2.DropDownItems(0)
                        ' The drop-down's first item switches the cell-click mode to "Se
                        ' déplacer". A click on row 0 then centres on shape 0.
                        item.Select()
                        item.PerformClick()
                        ClickCell(g, 1, 0)
                        Dim move = View() = at(0, width) AndAlso t.ToolStripSplitButton2.Text = "Se déplacer"
                        Press(t.SituerToolStripMenuItem)
                        ' In locate mode the button is held on row 3. While it is down, a red mark
                        ' crosses the top edge exactly above shape 3 but not 3 pixels to its
                        ' right.
                        ClickCell(g, 1, 3, False)
                        Dim red = Function(c As Color) c.R > 200 AndAlso c.G < 200 AndAlso c.B < 200
                        Dim cross = red(Pixel(3, 0, True)) AndAlso Not red(Pixel(3, 3, True))
                        ' Releasing the mouse must erase the mark and leave the view on shape 0,
                        ' which gives the last two "True False".
                        Mouse(g, 0, 0, "OnMouseUp")
                        Return zoom & " " & move & " " & (View() = at(0, width)) & " " & cross & " " & red(Pixel(3, 0, True))
                    End Function)
        Assert.Equal("True True True True False", r)
    End Sub

    <Fact>
    Public Sub The_view_freezes_columns_goes_to_the_bottom_and_top_and_to_the_reference_field()
        Dim t = Open()
        Dim r = Run(Function()
                        Dim g = t.DataGridView1
                        ' The small size leaves rows and columns out of view, so scrolling has an
                        ' effect. Going to the bottom shows row 4 first, and going to the top
                        ' shows row 0.
                        t.Size = New Size(200, 190)
                        Press(t.AllerEnBasToolStripMenuItem)
                        Dim rows = g.FirstDisplayedScrollingRowIndex.ToString
                        Press(t.AllerEnHautToolStripMenuItem)
                        rows &= " " & g.FirstDisplayedScrollingRowIndex
                        t.ToolStripComboBox1.SelectedIndex = 1
                        g.FirstDisplayedScrollingColumnIndex = 0
                        ' With Code_pt as the reference field, ToolStripButton8 scrolls to column
                        ' 1. The label then shows the field type, INTEGER_FIELD.
                        Press(t.ToolStripButton8)
                        Dim field = g.FirstDisplayedScrollingColumnIndex & "," & t.ToolStripLabel3.Text
                        ' Freezing to the left freezes up to the reference column and colours both
                        ' headers Orchid. Libérer unfreezes every column.
                        Press(t.FigerÀGaucheToolStripMenuItem)
                        Dim frozen = String.Join(",", g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderCell.Style.BackColor.Name)) & "," & g.Columns(1).Frozen
                        Press(t.LibérerToolStripMenuItem)
                        Return rows & " " & field & " " & frozen & " " & String.Join(",", g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Frozen))
                    End Function)
        Assert.Equal("4 0 1,INTEGER_FIELD Orchid,Orchid,True False,False", r)
    End Sub

    <Fact>
    Public Sub Copy_puts_the_selected_rows_with_their_headers_on_the_clipboard()
        Dim t = Open()
        Dim r = Run(Function()
                        ' "avant" is preset so that a copy with no selection can be seen to leave
                        ' the clipboard unchanged.
                        Clipboard.SetText("avant")
                        Press(t.CopierToolStripMenuItem)
                        Dim before = Clipboard.GetText()
                        Query(t, "[Code_pt] >= 4")
                        Press(t.CopierToolStripMenuItem)
                        ' Line breaks become "/" and tabs become spaces. The header line starts
                        ' with an empty cell, and each row gives ID then Code_pt: Code_pt 4 and 5
                        ' carry ID 3 and 4.
                        Return before & "|" & Clipboard.GetText().Replace(vbCr, "").Replace(vbLf, "/").Replace(vbTab, " ")
                    End Function)
        Assert.Equal("avant| ID Code_pt/ 3 4/ 4 5", r)
    End Sub

    <Fact>
    Public Sub The_image_button_shows_only_the_clicked_row_s_category_in_red()
        Dim t = Open()
        Dim r = Run(Function()
                        ' Clicks the Code_pt cell of row 3, then ToolStripButton11 redraws the
                        ' image points by category.
                        ClickCell(t.DataGridView1, 1, 3)
                        Press(t.ToolStripButton11)
                        'Le bouton agit sur la première couche, les points images : seul leur Code_pt 3 reste, en rouge
                        Dim images = MyProject.Forms.Principal.AxMap1.get_Shapefile(0)
                        ' And &HFFFFFF drops the alpha byte, so only the colour channels are
                        ' compared. The expected list has one entry per image point, and the
                        ' entries at indices 2 and 7 differ from the other eight.
                        Return String.Join(",", Enumerable.Range(0, 10).Select(Function(k) Pixel(k, layer:=images).ToArgb() And &HFFFFFF))
                    End Function)
        Assert.Equal("16711422,16711422,10223616,16711422,16711422,16711422,16711422,10223616,16711422,16711422", r)
    End Sub

    Private Class Tolerance
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(x As Double, y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            ' Two doubles count as equal when they differ by less than 0.000001.
            Return Math.Abs(x - y) < 0.000001
        End Function
        Public Overloads Function GetHashCode(obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            ' A constant hash puts every value in the same bucket, so values that Equals accepts
            ' are never kept apart by their hash.
            Return 0
        End Function
    End Class
End Class
