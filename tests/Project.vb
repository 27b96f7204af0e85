Imports System.IO
Imports System.Reflection
Imports MapMorphy.My

''' <summary>
''' Makes a project as a user does: Démarrage (language, type, name, folder), then Chargement
''' (image points, external reference points and their code field, illustrations) and OK.
''' </summary>
Public Module Project
    Public Sub Commit(cb As ComboBox, item As Object)
        cb.SelectedItem = item
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cb, {EventArgs.Empty})
    End Sub

    Private initial As Dictionary(Of FieldInfo, Object)

    ''' <summary>The modules' fields as the program starts: values, and a new object where one is made.</summary>
    Private Sub Remember()
        initial = New Dictionary(Of FieldInfo, Object)
        For Each t As Type In GetType(MapMorphy.Démarrage).Assembly.GetTypes()
            If t.GetCustomAttributes(GetType(Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute), False).Length = 0 Then Continue For
            For Each f As FieldInfo In t.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If f.IsLiteral OrElse f.IsInitOnly Then Continue For
                Dim v As Object = f.GetValue(Nothing)
                initial(f) = If(v Is Nothing OrElse f.FieldType.IsValueType OrElse TypeOf v Is String, v, If(TypeOf v Is Array, CType(v, Array).Clone(), v.GetType()))
            Next
        Next
    End Sub

    ''' <summary>Closes the windows of the previous project and gives the modules back their first state, as a relaunch of the program does.</summary>
    Public Sub Reset()
        If initial Is Nothing Then Remember()
        MyProject.Application.ApplicationContext.MainForm = MyProject.Forms.Démarrage
        For Each p As PropertyInfo In GetType(MyProject.MyForms).GetProperties()
            If p.Name <> "Démarrage" AndAlso GetType(Form).IsAssignableFrom(p.PropertyType) Then
                Dim f As FieldInfo = GetType(MyProject.MyForms).GetField("m_" & p.Name, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                If f IsNot Nothing AndAlso f.GetValue(MyProject.Forms) IsNot Nothing Then p.SetValue(MyProject.Forms, Nothing)
            End If
        Next
        For Each kv As KeyValuePair(Of FieldInfo, Object) In initial
            If If(kv.Value Is Nothing, kv.Key.FieldType Is GetType(String) OrElse kv.Key.FieldType.IsArray, kv.Value.GetType().IsValueType OrElse TypeOf kv.Value Is String OrElse TypeOf kv.Value Is Array) Then kv.Key.SetValue(Nothing, If(TypeOf kv.Value Is Array, CType(kv.Value, Array).Clone(), kv.Value))
            If TypeOf kv.Value Is Type AndAlso GetType(MapWinGIS.Shapefile).IsAssignableFrom(CType(kv.Value, Type)) Then kv.Key.SetValue(Nothing, Activator.CreateInstance(CType(kv.Value, Type)))
        Next
        MyProject.Forms.Démarrage.ComboBox1.SelectedItem = MapMorphy.ModuleACP.LN
    End Sub

    ''' <summary>Démarrage → Chargement; returns the data set's folder.</summary>
    Public Function Start(type As Integer, Optional ln As String = "FR") As String
        Dim data As String = MapMorphy.Tests.Data.Write()
        TakeMessages()
        Replies.Clear()
        Run(Sub()
                Reset()
                Dim d = MyProject.Forms.Démarrage
                d.ComboBox1.SelectedItem = ln
                d.RadioButton1.Checked = type = 1
                d.RadioButton2.Checked = type = 2
                d.RadioButton3.Checked = type = 3
                d.TextBox1.Text = "essai"
                d.TextBox2.Text = data
                Click(d.Button2)
            End Sub)
        Return data
    End Function

    ''' <summary>Brings the tab page that holds a control to the front, as a user does before using it.</summary>
    Public Sub Reveal(c As Control)
        Dim p As Control = c.Parent
        While p IsNot Nothing
            If TypeOf p Is TabPage Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
            p = p.Parent
        End While
    End Sub

    ''' <summary>Raises a control's or item's event through its On method, as the control does.</summary>
    Public Sub Raise(target As Object, what As String, e As EventArgs)
        target.GetType().GetMethod("On" & what, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(target, {e})
    End Sub

    ''' <summary>Clicks a button, on its tab page.</summary>
    Public Sub Click(b As Button)
        Reveal(b)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
    End Sub

    ''' <summary>Chooses a layer in Chargement through its button and the file dialog.</summary>
    Public Sub Choose(button As Func(Of Button), file As String)
        Run(Sub()
                MyProject.Forms.Chargement.OpenFileDialog1.FileName = file
                Click(button())
            End Sub)
    End Sub

    ''' <summary>Grilles, then the ACP with k-means (ComboBox6 index 2), as a user goes on after Ajustement; run on the program's thread.</summary>
    Public Sub Pca()
        Click(MyProject.Forms.Grilles.Button1)
        Acp()
    End Sub

    ''' <summary>The ACP with k-means (ComboBox6 index 2), after Grilles; run on the program's thread.</summary>
    Public Sub Acp()
        MyProject.Forms.Principal.ACPToolStripMenuItem.PerformClick()
        MyProject.Forms.ACP.CheckBox3.Checked = True
        MyProject.Forms.ACP.ComboBox6.SelectedIndex = 2
        Click(MyProject.Forms.ACP.Button1)
    End Sub

    ''' <summary>A whole new project of the given type, loaded (Chargement → OK) with the external reference, or the consensus if asked, centred and reduced unless asked not to; type 3 with locations (Code_img) and zones.shp.</summary>
    Public Function Load(type As Integer, Optional ln As String = "FR", Optional consensus As Boolean = False, Optional centre As Boolean = True) As String
        Dim data As String = Start(type, ln)
        Choose(Function() MyProject.Forms.Chargement.ButtonPOINT, Path.Combine(data, "points.shp"))
        If Not consensus Then
            Run(Sub() MyProject.Forms.Chargement.RadioButton1.Checked = True)
            Choose(Function() MyProject.Forms.Chargement.ButtonPOINTb, Path.Combine(data, "reference.shp"))
            Run(Sub() Commit(MyProject.Forms.Chargement.ComboBox1b, "Code_pt"))
        End If
        If Not centre Then Run(Sub() MyProject.Forms.Chargement.CheckBox2.Checked = False)
        If type = 1 Then Choose(Function() MyProject.Forms.Chargement.ButtonC, Path.Combine(data, "contour.shp"))
        If type = 3 Then
            Choose(Function() MyProject.Forms.Chargement.Button5, Path.Combine(data, "locations.shp"))
            Run(Sub() Commit(MyProject.Forms.Chargement.ComboBox2, "Code_img"))
            Choose(Function() MyProject.Forms.Chargement.Button2, Path.Combine(data, "zones.shp"))
            'Sans illustration, seule la grille sera déformée : Oui
            Replies.Enqueue(DialogResult.Yes)
        End If
        Run(Sub() Click(MyProject.Forms.Chargement.Button3))
        Return data
    End Function
End Module
