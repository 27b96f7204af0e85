<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SymbologiePOINT
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.ListView4 = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TrackBar2 = New System.Windows.Forms.TrackBar()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TrackBar3 = New System.Windows.Forms.TrackBar()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1 et les quatre listes de symboles (14 symboles, indices 0 à 13)
        '
        Dim symboles() As String = {"Carré", "Cercle", "Losange", "Triangle haut", "Triangle bas", "Triangle gauche", "Triangle droit", "Croix", "Croix X", "Etoile", "Croix fine", "Croix X fine", "Astérisque", "Astérisque fin"}
        For i As Integer = 0 To 13
            Me.ImageList1.Images.Add(New System.Drawing.Bitmap(16, 16))
            Me.ListView1.Items.Add(symboles(i), i)
            Me.ListView2.Items.Add(symboles(i), i)
            Me.ListView3.Items.Add(symboles(i), i)
            Me.ListView4.Items.Add(symboles(i), i)
        Next
        For Each lv As System.Windows.Forms.ListView In {Me.ListView1, Me.ListView2, Me.ListView3, Me.ListView4}
            lv.LargeImageList = Me.ImageList1
            lv.HideSelection = False
            lv.MultiSelect = False
            lv.UseCompatibleStateImageBehavior = False
        Next
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(664, 484)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1 : symbole unique
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListView1, Me.Label1, Me.TextBox1, Me.TrackBar1, Me.Label2, Me.TextBox2, Me.TrackBar2, Me.CheckBox1, Me.CheckBox3, Me.CheckBox2, Me.Button7, Me.Button9, Me.Button11})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "Symbole unique"
        Me.TabPage1.UseVisualStyleBackColor = True
        Me.ListView1.Location = New System.Drawing.Point(10, 10)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(400, 150)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 183)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Taille"
        Me.TextBox1.Location = New System.Drawing.Point(140, 180)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(50, 20)
        Me.TextBox1.Text = "8"
        Me.TrackBar1.Location = New System.Drawing.Point(200, 172)
        Me.TrackBar1.Maximum = 100
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(210, 45)
        Me.TrackBar1.TickFrequency = 10
        Me.TrackBar1.Value = 8
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 233)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Epaisseur du contour"
        Me.TextBox2.Location = New System.Drawing.Point(140, 230)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(50, 20)
        Me.TextBox2.Text = "1"
        Me.TrackBar2.Location = New System.Drawing.Point(200, 222)
        Me.TrackBar2.Maximum = 10
        Me.TrackBar2.Minimum = 1
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.Size = New System.Drawing.Size(210, 45)
        Me.TrackBar2.Value = 1
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.Location = New System.Drawing.Point(10, 275)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Text = "Afficher le remplissage"
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.Location = New System.Drawing.Point(10, 300)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Text = "Afficher le contour"
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.Location = New System.Drawing.Point(10, 325)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Text = "Autoriser la superposition"
        Me.Button7.Location = New System.Drawing.Point(10, 360)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 23)
        Me.Button7.Text = "Contour..."
        Me.Button9.Location = New System.Drawing.Point(480, 425)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(80, 23)
        Me.Button9.Text = "Appliquer"
        Me.Button11.Location = New System.Drawing.Point(566, 425)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(80, 23)
        Me.Button11.Text = "Fermer"
        '
        'TabPage2 : catégories (valeurs uniques)
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.ComboBox1, Me.Button4, Me.ListView2, Me.Label4, Me.NumericUpDown1, Me.CheckBox5, Me.CheckBox7, Me.CheckBox4, Me.CheckBox6, Me.DataGridView1, Me.Button15})
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "Catégories"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Champ"
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(80, 10)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(200, 21)
        Me.Button4.Location = New System.Drawing.Point(290, 9)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 23)
        Me.Button4.Text = "Générer"
        Me.ListView2.Location = New System.Drawing.Point(10, 40)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(400, 110)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(420, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Taille"
        Me.NumericUpDown1.DecimalPlaces = 1
        Me.NumericUpDown1.Location = New System.Drawing.Point(480, 40)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(60, 20)
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(420, 70)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Text = "Afficher le remplissage"
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(420, 93)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Text = "Afficher le contour"
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(420, 116)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Text = "Autoriser la superposition"
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(420, 139)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Text = "Tout afficher"
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Location = New System.Drawing.Point(10, 160)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(636, 255)
        Me.Button15.Location = New System.Drawing.Point(566, 425)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(80, 23)
        Me.Button15.Text = "Fermer"
        '
        'TabPage3 : classes graduées
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.ComboBox2, Me.Label6, Me.ComboBox3, Me.Label7, Me.ComboBox4, Me.Label8, Me.NumericUpDown2, Me.ListView3, Me.CheckBox8, Me.CheckBox9, Me.Button3, Me.Button6, Me.Button8, Me.Button14, Me.Label9, Me.Label10, Me.DataGridView2, Me.Button16})
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "Classes graduées"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Champ"
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(100, 10)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(170, 21)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Text = "Méthode"
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.Items.AddRange(New Object() {"Valeurs uniques", "Seuils naturels-Jenks", "Moyenne- 1 Ecart type", "Moyenne - 1/2 Ecart type", "0 - 1 Ecart type", "0 - 1/2 Ecart type", "Egale amplitude", "Progression arithmétique", "Manuelle"})
        Me.ComboBox3.Location = New System.Drawing.Point(100, 37)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(170, 21)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Text = "Classes"
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.Items.AddRange(New Object() {"2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.ComboBox4.Location = New System.Drawing.Point(100, 64)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(60, 21)
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Text = "Taille"
        Me.NumericUpDown2.Location = New System.Drawing.Point(100, 91)
        Me.NumericUpDown2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown2.Value = New Decimal(New Integer() {8, 0, 0, 0})
        Me.ListView3.Location = New System.Drawing.Point(280, 10)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(366, 105)
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(10, 122)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Text = "Afficher le contour"
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(180, 122)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Text = "Autoriser la superposition"
        Me.Button3.Location = New System.Drawing.Point(10, 148)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 23)
        Me.Button3.Text = "Dégradés"
        Me.Button6.Location = New System.Drawing.Point(95, 148)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(80, 23)
        Me.Button6.Text = "Générer"
        Me.Button8.Location = New System.Drawing.Point(180, 148)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(80, 23)
        Me.Button8.Text = "Contour..."
        Me.Button14.Location = New System.Drawing.Point(265, 148)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(80, 23)
        Me.Button14.Text = "Stat."
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Red
        Me.Label9.Location = New System.Drawing.Point(360, 145)
        Me.Label9.Name = "Label9"
        Me.Label10.AutoSize = True
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(360, 162)
        Me.Label10.Name = "Label10"
        Me.Column1.HeaderText = "Vis."
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 40
        Me.Column2.HeaderText = "Symb."
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 60
        Me.Column3.HeaderText = "Coul."
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 40
        Me.Column4.HeaderText = "Libellé"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 150
        Me.Column5.HeaderText = "Expression"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 240
        Me.Column6.HeaderText = "Compt."
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 60
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6})
        Me.DataGridView2.Location = New System.Drawing.Point(10, 180)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.RowTemplate.Height = 25
        Me.DataGridView2.Size = New System.Drawing.Size(636, 235)
        Me.Button16.Location = New System.Drawing.Point(566, 425)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(80, 23)
        Me.Button16.Text = "Fermer"
        '
        'TabPage4 : symboles proportionnels
        '
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label11, Me.ComboBox5, Me.Label13, Me.Label12, Me.Label14, Me.TextBox5, Me.TrackBar3, Me.ListView4, Me.Label15, Me.Button12, Me.Label16, Me.Button13, Me.Label17, Me.NumericUpDown3, Me.CheckBox10, Me.TextBox7, Me.CheckBox12, Me.CheckBox11, Me.CheckBox13, Me.NumericUpDown4, Me.CheckBox14, Me.Button10, Me.Button17})
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Text = "Symboles proportionnels"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 13)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Champ"
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.Location = New System.Drawing.Point(110, 10)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(160, 21)
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(290, 13)
        Me.Label13.Name = "Label13"
        Me.Label13.Text = "Valeur maximum :"
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(400, 13)
        Me.Label12.Name = "Label12"
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Taille maximum"
        Me.TextBox5.Location = New System.Drawing.Point(110, 45)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(50, 20)
        Me.TrackBar3.Location = New System.Drawing.Point(170, 38)
        Me.TrackBar3.Maximum = 100
        Me.TrackBar3.Name = "TrackBar3"
        Me.TrackBar3.Size = New System.Drawing.Size(240, 45)
        Me.TrackBar3.TickFrequency = 10
        Me.ListView4.Location = New System.Drawing.Point(10, 90)
        Me.ListView4.Name = "ListView4"
        Me.ListView4.Size = New System.Drawing.Size(400, 110)
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(425, 95)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "Remplissage"
        Me.Button12.Location = New System.Drawing.Point(530, 90)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(40, 23)
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(425, 125)
        Me.Label16.Name = "Label16"
        Me.Label16.Text = "Contour"
        Me.Button13.Location = New System.Drawing.Point(530, 120)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(40, 23)
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(425, 155)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "Epaisseur"
        Me.NumericUpDown3.DecimalPlaces = 1
        Me.NumericUpDown3.Location = New System.Drawing.Point(530, 152)
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(60, 20)
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(10, 215)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Text = "Remplir jusqu'à la valeur"
        Me.TextBox7.Location = New System.Drawing.Point(240, 213)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(90, 20)
        Me.TextBox7.Text = "0"
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Location = New System.Drawing.Point(10, 240)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Text = "Afficher le contour"
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Location = New System.Drawing.Point(10, 265)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Text = "Autoriser la superposition"
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Location = New System.Drawing.Point(10, 290)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Text = "Epaissir le contour au-delà de la valeur (x)"
        Me.NumericUpDown4.Location = New System.Drawing.Point(270, 288)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown4.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDown4.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Enabled = False
        Me.CheckBox14.Location = New System.Drawing.Point(30, 315)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Text = "Contour de la couleur du remplissage"
        Me.Button10.Location = New System.Drawing.Point(480, 425)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(80, 23)
        Me.Button10.Text = "Appliquer"
        Me.Button17.Location = New System.Drawing.Point(566, 425)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(80, 23)
        Me.Button17.Text = "Fermer"
        '
        'SymbologiePOINT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 500)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "SymbologiePOINT"
        Me.Text = "Symbologie"
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
