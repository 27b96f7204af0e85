Imports System.IO
Public Class Démarrage

    Private Sub Démarrage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Selecting LN here raises SelectedIndexChanged, which sets the captions. A value that is
        ' not among the items leaves the captions unchanged.
        ComboBox1.SelectedItem = LN
    End Sub

    ''' <summary>
    ''' Légendes en français, en anglais quand LN n'est pas "FR".
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The other windows read LN when they load, so this choice decides their language too.
        ' Only "FR" gives French.
        LN = ComboBox1.SelectedItem
        If LN = "FR" Then
            TabPage1.Text = "Nouveau projet"
            TabPage2.Text = "Ouvrir un projet"
            GroupBox1.Text = "Type de projet"
            RadioButton1.Text = "Type 1 : comparer une image à une référence"
            RadioButton2.Text = "Type 2 : comparer plusieurs images à une référence"
            RadioButton3.Text = "Type 3 : comparer plusieurs images localisées"
            Label2.Text = "Nom du projet"
            Label3.Text = "Dossier"
            Label4.Text = "Fichier du projet"
            Button4.Text = "Ouvrir"
        Else
            TabPage1.Text = "New project"
            TabPage2.Text = "Open a project"
            GroupBox1.Text = "Project type"
            RadioButton1.Text = "Type 1: compare an image to a reference"
            RadioButton2.Text = "Type 2: compare several images to a reference"
            RadioButton3.Text = "Type 3: compare several localized images"
            Label2.Text = "Project name"
            Label3.Text = "Folder"
            Label4.Text = "Project file"
            Button4.Text = "Open"
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then TextBox2.Text = FolderBrowserDialog1.SelectedPath
    End Sub

    ''' <summary>
    ''' Nouveau projet : dossier PathPROJET = dossier\nom, fichier du projet nom.mmp, disposition de Principal selon le type, puis Chargement.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' A name or folder made only of spaces counts as empty. The name is trimmed below, but the
        ' folder path is used as typed.
        If Trim(TextBox1.Text) = "" Or Trim(TextBox2.Text) = "" Then
            If LN = "FR" Then MsgBox("Indiquez le nom et le dossier du projet.") Else MsgBox("Enter the project's name and folder.")
            Exit Sub
        End If
        nomproj = Trim(TextBox1.Text)
        ' Example: folder D:\work and name Site give the folder D:\work\Site and the project file
        ' D:\work\Site\Site.mmp. CreateDirectory makes the folder if it is missing and reuses an
        ' existing one.
        PathPROJET = Path.Combine(TextBox2.Text, nomproj)
        Directory.CreateDirectory(PathPROJET)
        cheminprojet = Path.Combine(PathPROJET, nomproj & ".mmp")
        If RadioButton1.Checked Then
            interface1()
        ElseIf RadioButton2.Checked Then
            interface2()
        Else
            ' Type 3 is the fallback when neither of the first two buttons is checked. Only this
            ' branch sets Interfacex here.
            formprinc()
            Interfacex = 3
        End If
        ' The startup form is hidden, not closed, and Principal becomes the application's main
        ' form. Under the application framework, closing Principal, not this form, then ends the
        ' program.
        Hide()
        My.Application.ApplicationContext.MainForm = Principal
        Chargement.Show()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        OpenFileDialog1.Filter = "MapMorphy (*.mmp)|*.mmp"
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then TextBox3.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If Not File.Exists(TextBox3.Text) Then
            If LN = "FR" Then MsgBox("Fichier introuvable.") Else MsgBox("File not found.")
            Exit Sub
        End If
        Hide()
        My.Application.ApplicationContext.MainForm = Principal
        ' If ouvrirprojet returns False, the startup form is shown again so another file can be
        ' chosen. The main form stays Principal.
        If Not ouvrirprojet(TextBox3.Text) Then Show()
    End Sub

End Class
