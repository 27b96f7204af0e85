Imports System.IO
Imports MapWinGIS
''' <summary>
''' Langue, tableaux de l'ACP et enregistrement / ouverture du projet.
''' </summary>
Module ModuleACP

    ''' <summary>
    ''' Only "FR" selects French. Every LN test in the shown code sends any other value to the
    ''' English texts, and enreg saves it as the second line of the project file.
    ''' </summary>
    Public LN As String = "FR"
    ''' <summary>
    ''' Listed in variables, so enreg writes it with its dimensions and ouvrirprojet rebuilds an
    ''' array of the same shape.
    ''' </summary>
    Public tab10_acp(,) As String
    Public tab10_acp_ET0(,) As String
    Public tab1b_acp(,) As String
    ''' <summary>
    ''' Unlike tab1I2_acp, this is not in variables, so it is not written to the project file.
    ''' </summary>
    Public tab1I_acp() As String
    Public tab1I2_acp() As String
    Public moyajust(,) As String
    Public vecto(,) As Double
    Public cumulvalprop() As Double
    Public memocherch() As Integer
    Public FX, FY, dimcovar, dimtabtri, k2, Nfac2, HCappel, illliaisindex, insertSTART As Integer
    Public paramacp, scorexb, scoreyb As Double
    ''' <summary>
    ''' survolcarte writes projX1a/projY1a while the pointer is over AxMap1 and projX3/projY3 while
    ''' it is over AxMap3. modeltest also copies projX2/projY2 into projX3/projY3. None of these are
    ''' saved with the project.
    ''' </summary>
    Public projX1a, projY1a, projX2, projY2, projX3, projY3 As Double
    Public xmin_G_ACP, xmax_G_ACP, ymin_G_ACP, ymax_G_ACP As Double
    Public afflias, anim As Boolean
    Public nomimage As String
    ''' <summary>
    ''' Created here because valeur opens the saved path into the object already held by the field,
    ''' so the field needs an object.
    ''' </summary>
    Public sfscg As New MapWinGIS.Shapefile

    ''' <summary>
    ''' The order of these items sets the character positions of the "menus=" flags: the first
    ''' character is the adjustment menu and the fourth is cartography.
    ''' </summary>
    Private Function menus() As ToolStripItem()
        Return New ToolStripItem() {Principal.AjustementToolStripMenuItem1, Principal.InterpolationToolStripMenuItem1, Principal.ACPToolStripMenuItem, Principal.CartographieToolStripMenuItem}
    End Function

    ''' <summary>
    ''' Ce que lisent les étapes suivantes : couches et champs chargés, illustrations et liaisons, tableaux de l'ajustement, des grilles et de l'ACP.
    ''' </summary>
    Private ReadOnly variables() As String = {"sfp", "sfpb", "sfploc", "fieldpointID", "fieldpointID_I", "fieldpointIDb", "fieldpointID_loc", "nomimage", "chemimg", "chemloc", "PathNUM", "tablist1", "tablist3", "nbtablist3",
        "tab10_acp", "tab10_acp_ET0", "tab1b_acp", "tab1I2_acp", "cpiter", "sfag_P", "nbmaillepub", "paramacp", "xmin_G_ACP", "xmax_G_ACP", "ymin_G_ACP", "ymax_G_ACP",
        "vecto", "cumulvalprop", "memocherch", "moyajust", "FX", "FY", "k2", "quittb", "sfACP_P", "sfploc2", "sfscg", "selshapefile2", "selshapefile3"}
    ''' <summary>Celles de ces couches qui sont les couches mêmes des cartes.</summary>
    Private ReadOnly couches() As String = {"sfpb", "sfACP_P", "sfploc2", "selshapefile2", "selshapefile3"}
    ''' <summary>Mode de référence, options, illustrations et liaisons de Chargement.</summary>
    Private ReadOnly controles() As String = {"RadioButton1", "RadioButton3", "CheckBox2", "ListBox1", "ListBox3"}

    ''' <summary>
    ''' Returns the public field from the first of Module1, Module2 and ModuleACP that declares the
    ''' name. A name declared in two modules resolves to the earlier one, and the result is Nothing
    ''' when no module has it.
    ''' </summary>
    Private Function champ(nom As String) As Reflection.FieldInfo
        For Each m As Type In {GetType(Module1), GetType(Module2), GetType(ModuleACP)}
            If m.GetField(nom) IsNot Nothing Then Return m.GetField(nom)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Forme écrite d'une variable : chemin d'une couche, dimensions puis valeurs d'un tableau séparées par des tabulations.
    ''' </summary>
    Private Function texte(v As Object) As String
        ' A layer is stored as its file path, and valeur reopens it from that path.
        If TypeOf v Is MapWinGIS.Shapefile Then Return v.Filename
        ' The "R" format round-trips, so the Double read back equals the one written.
        If TypeOf v Is Double Then Return CDbl(v).ToString("R")
        If Not TypeOf v Is Array Then Return CStr(v)
        Dim a As Array = v
        ' Elements are enumerated in row-major order, each passed through texte again. Example:
        ' the 2×2 Double array {{1,2},{3,4}} gives "2,2" followed by 1, 2, 3 and 4, all
        ' tab-separated. An empty one-dimensional array gives "0" and a trailing tab, which valeur
        ' reads back as an empty array.
        Return a.GetLength(0) & If(a.Rank = 2, "," & a.GetLength(1), "") & vbTab & String.Join(vbTab, a.Cast(Of Object).Select(AddressOf texte))
    End Function

    ''' <summary>
    ''' Relit une variable écrite par texte ; une couche est rouverte, une valeur vide redevient Nothing.
    ''' </summary>
    Private Function valeur(f As Reflection.FieldInfo, s As String, Optional t As Type = Nothing) As Object
        If t Is Nothing Then t = f.FieldType
        If GetType(MapWinGIS.Shapefile).IsAssignableFrom(t) Then
            ' Opens the saved path into the Shapefile the field already holds instead of creating
            ' a new one, so the field must not be Nothing when this runs.
            f.GetValue(Nothing).Open(s)
            Return f.GetValue(Nothing)
        End If
        ' "" was written for Nothing, so it comes back as Nothing. For a String array this also
        ' applies to each empty cell.
        If s = "" Then Return Nothing
        If Not t.IsArray Then Return Convert.ChangeType(s, t)
        Dim p() As String = s.Split(vbTab)
        ' The first tab-separated item holds the dimensions: "5" for a vector, "5,3" for a table.
        Dim dims() As Integer = Array.ConvertAll(p(0).Split(","c), Function(d) CInt(d))
        Dim a As Array = Array.CreateInstance(t.GetElementType(), dims)
        For i As Integer = 0 To a.Length - 1
            ' The flat index i maps back to row i \ dims(1) and column i Mod dims(1), matching the
            ' row-major order texte wrote. With dims 2,3 the fifth value (i = 4) lands at (1, 1).
            If a.Rank = 1 Then a.SetValue(valeur(f, p(i + 1), t.GetElementType()), i) Else a.SetValue(valeur(f, p(i + 1), t.GetElementType()), i \ dims(1), i Mod dims(1))
        Next
        Return a
    End Function

    ''' <summary>
    ''' Enregistre le projet dans cheminprojet : réglages, couches des trois cartes, étape atteinte et ce que lisent les étapes suivantes.
    ''' </summary>
    Public Sub enreg()
        ' ouvrirprojet checks the first line, "MapMorphy", before reading anything else.
        Dim lignes As New List(Of String) From {"MapMorphy", "LN=" & LN, "Interfacex=" & Interfacex, "PathPROJET=" & PathPROJET, "nomproj=" & nomproj}
        Dim etapes As String = ""
        For Each m As ToolStripItem In menus()
            ' One character per item of menus(), "1" only when the item exists and is enabled.
            ' Example: the first three enabled and cartography disabled gives "1110".
            etapes &= If(Not m.IsDisposed AndAlso m.Enabled, "1", "0")
        Next
        lignes.Add("menus=" & etapes)
        For Each nom As String In variables
            ' ouvrirprojet splits each line at its first "=", so a value may itself contain "=".
            lignes.Add(nom & "=" & texte(champ(nom).GetValue(Nothing)))
        Next
        For Each nom As String In controles
            Dim c As Object = Chargement.Controls.Find(nom, True)(0)
            ' A list box is saved as its items joined by tabs; any other control is saved as its
            ' Checked state, True or False.
            lignes.Add("Chargement." & nom & "=" & If(TypeOf c Is ListBox, String.Join(vbTab, CType(c, ListBox).Items.Cast(Of Object)), CStr(c.Checked)))
        Next
        Dim cartes() As AxMapWinGIS.AxMap = {Principal.AxMap1, Principal.AxMap2, Principal.AxMap3}
        Dim legendes() = {Contrôle.Legend1, Contrôle.Legend2, Contrôle.Legend3}
        For c As Integer = 0 To 2
            For i As Integer = 0 To cartes(c).NumLayers - 1
                Dim h As Integer = cartes(c).get_LayerHandle(i)
                Dim f As String = cartes(c).get_LayerFilename(h)
                ' One line per layer that has a file: map index, visibility, layer name, path, and
                ' whether the legend had it selected, separated by "|". Layers without a filename
                ' are not saved.
                If f <> "" Then lignes.Add("layer=" & c & "|" & cartes(c).LayerVisible(h) & "|" & cartes(c).get_LayerName(h) & "|" & f & "|" & (h = legendes(c).SelectedLayer))
            Next
        Next
        File.WriteAllLines(cheminprojet, lignes)
    End Sub

    ''' <summary>
    ''' Ouvre un projet écrit par enreg : réglages, couches, ce que lisent les étapes suivantes, table d'ajustement et menus de l'étape atteinte.
    ''' </summary>
    Public Function ouvrirprojet(chemin As String) As Boolean
        Dim lignes() As String = File.ReadAllLines(chemin)
        ' A file without the marker on its first line, including an empty file, is refused with a
        ' message in the current language.
        If lignes.Length = 0 OrElse lignes(0) <> "MapMorphy" Then
            If LN = "FR" Then MsgBox("Ce fichier n'est pas un projet.") Else MsgBox("This file is not a project.")
            Return False
        End If
        Dim v As New Dictionary(Of String, String)
        For Each l As String In lignes
            Dim p As Integer = l.IndexOf("=")
            ' Each line is split at its first "=". Lines with none, such as the marker, are
            ' skipped. Layer lines are left for the later loop because there can be several of
            ' them, and a repeated key keeps its last value.
            If p > 0 AndAlso l.Substring(0, p) <> "layer" Then v(l.Substring(0, p)) = l.Substring(p + 1)
        Next
        cheminprojet = chemin
        LN = v("LN")
        PathPROJET = v("PathPROJET")
        nomproj = v("nomproj")
        ' The layout routine runs while Interfacex still holds its previous value; the saved value
        ' is assigned only afterwards.
        If v("Interfacex") = "1" Then interface1()
        If v("Interfacex") = "2" Then interface2()
        If v("Interfacex") = "3" Then formprinc()
        Interfacex = CInt(v("Interfacex"))
        For Each nom As String In variables
            ' Shapefile fields are reopened from their saved paths here. The five listed in
            ' couches are swapped below for the objects actually added to the maps.
            champ(nom).SetValue(Nothing, valeur(champ(nom), v(nom)))
        Next
        For Each nom As String In controles
            Dim c As Object = Chargement.Controls.Find(nom, True)(0)
            ' List items are added in their saved order with empty entries dropped; the other
            ' controls get their Checked state back.
            If TypeOf c Is ListBox Then c.Items.AddRange(v("Chargement." & nom).Split({vbTab}, StringSplitOptions.RemoveEmptyEntries)) Else c.Checked = CBool(v("Chargement." & nom))
        Next
        Principal.Show()
        Dim cartes() As AxMapWinGIS.AxMap = {Principal.AxMap1, Principal.AxMap2, Principal.AxMap3}
        Dim legendes() = {Contrôle.Legend1, Contrôle.Legend2, Contrôle.Legend3}
        For Each l As String In lignes
            If l.StartsWith("layer=") Then
                Dim c() As String = l.Substring(6).Split("|"c)
                Dim sf As New MapWinGIS.Shapefile
                ' A layer whose file no longer opens is skipped, and no field, legend selection or
                ' handle is set from it.
                If sf.Open(c(3)) Then
                    Dim h As Integer = cartes(CInt(c(0))).AddLayer(sf, CBool(c(1)))
                    cartes(CInt(c(0))).set_LayerName(h, c(2))
                    If CBool(c(4)) Then legendes(CInt(c(0))).SelectedLayer = h
                    For Each nom As String In couches
                        ' When a saved field path equals this layer's path, the field now points
                        ' at the map's own Shapefile object.
                        If v(nom) = c(3) Then champ(nom).SetValue(Nothing, sf)
                    Next
                    ' sellayb and sellayc receive the map handles of the layers saved as sfploc2
                    ' and sfACP_P.
                    If c(3) = v("sfploc2") Then sellayb = h
                    If c(3) = v("sfACP_P") Then sellayc = h
                End If
            End If
        Next
        For c As Integer = 0 To 2
            cartes(c).ZoomToMaxExtents()
            legendes(c).Refresh()
        Next
        Dim etapes As String = v("menus")
        Dim m() As ToolStripItem = menus()
        For i As Integer = 0 To m.Length - 1
            ' Character i of the saved flags sets item i of menus(), the same order enreg wrote
            ' them in.
            If Not m(i).IsDisposed Then m(i).Enabled = etapes(i) = "1"c
        Next
        Dim ajust As String = PathPROJET & If(LN = "FR", "\Ajustement.txt", "\Adjustment.txt")
        If File.Exists(ajust) Then
            ouverture = True
            Dim t() As String = File.ReadAllLines(ajust)
            Dim dgv As DataGridView = Principal.DataGridView1
            dgv.Columns.Clear()
            ' The first line gives the column titles, each used as both name and header. Every
            ' later line is one row of tab-separated cells.
            For Each titre As String In t(0).Split(vbTab)
                dgv.Columns.Add(titre, titre)
            Next
            For r As Integer = 1 To t.Length - 1
                dgv.Rows.Add(t(r).Split(vbTab))
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Redessine le modèle ACP de l'image ou du point ACP sélectionné dans TestEspaceTangent2.
    ''' </summary>
    Public Sub modeltest()
        ' Runs only in model mode. model is left False on exit, so a second call does nothing
        ' until model is set again.
        If model = False Then Exit Sub
        projX3 = projX2
        projY3 = projY2
        Dim sel As Boolean = selectok
        Dim choix() As Integer = shapes
        ' During the click of ToolStripButton55 the selection is forced to the single shape
        ' idcible. The previous selection flag and shapes are restored afterwards.
        selectok = True
        shapes = {idcible}
        model = False
        Principal.ToolStripButton55.PerformClick()
        selectok = sel
        shapes = choix
    End Sub

End Module
