Partial Class Table
    Inherits System.Windows.Forms.Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée en utilisant le Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Table))
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.EditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjouterUnChampToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerUnChampToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenommerUnChampToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifierLeTypeDunChampToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RéorganiserLesChampsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VueToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RéorganisationDesChampsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FigerÀGaucheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LibérerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.LimiterÀLaSélectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToutVoirToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AllerEnHautToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllerEnBasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TriAscendantDuChampToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TriDescendantDuChampToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SélectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tout_selToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Inverser_selToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Annuler_selToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Expression_selToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopierToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PointageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SeDéplacerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SituerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutilsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalculerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FonctionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JoindreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GéométrieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSplitButton2 = New System.Windows.Forms.ToolStripSplitButton()
        Me.SeDéplacerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SituerToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.Location = New System.Drawing.Point(0, 55)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(532, 260)
        Me.DataGridView1.TabIndex = 2
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AutoSize = False
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditionToolStripMenuItem, Me.VueToolStripMenuItem, Me.SélectionToolStripMenuItem, Me.OutilsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(4, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(532, 28)
        Me.MenuStrip1.TabIndex = 3
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'EditionToolStripMenuItem
        '
        Me.EditionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AjouterUnChampToolStripMenuItem, Me.SupprimerUnChampToolStripMenuItem, Me.RenommerUnChampToolStripMenuItem, Me.ModifierLeTypeDunChampToolStripMenuItem, Me.RéorganiserLesChampsToolStripMenuItem})
        Me.EditionToolStripMenuItem.Name = "EditionToolStripMenuItem"
        Me.EditionToolStripMenuItem.Size = New System.Drawing.Size(56, 24)
        Me.EditionToolStripMenuItem.Text = "Edition"
        Me.EditionToolStripMenuItem.Visible = False
        '
        'AjouterUnChampToolStripMenuItem
        '
        Me.AjouterUnChampToolStripMenuItem.Name = "AjouterUnChampToolStripMenuItem"
        Me.AjouterUnChampToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.AjouterUnChampToolStripMenuItem.Text = "Ajouter un champ"
        '
        'SupprimerUnChampToolStripMenuItem
        '
        Me.SupprimerUnChampToolStripMenuItem.Name = "SupprimerUnChampToolStripMenuItem"
        Me.SupprimerUnChampToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.SupprimerUnChampToolStripMenuItem.Text = "Supprimer des champs"
        '
        'RenommerUnChampToolStripMenuItem
        '
        Me.RenommerUnChampToolStripMenuItem.Name = "RenommerUnChampToolStripMenuItem"
        Me.RenommerUnChampToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.RenommerUnChampToolStripMenuItem.Text = "Renommer un champ"
        '
        'ModifierLeTypeDunChampToolStripMenuItem
        '
        Me.ModifierLeTypeDunChampToolStripMenuItem.Name = "ModifierLeTypeDunChampToolStripMenuItem"
        Me.ModifierLeTypeDunChampToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.ModifierLeTypeDunChampToolStripMenuItem.Text = "Modifier le type d'un champ"
        '
        'RéorganiserLesChampsToolStripMenuItem
        '
        Me.RéorganiserLesChampsToolStripMenuItem.Name = "RéorganiserLesChampsToolStripMenuItem"
        Me.RéorganiserLesChampsToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.RéorganiserLesChampsToolStripMenuItem.Text = "Réorganiser les champs"
        '
        'VueToolStripMenuItem
        '
        Me.VueToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RéorganisationDesChampsToolStripMenuItem, Me.FigerÀGaucheToolStripMenuItem, Me.LibérerToolStripMenuItem, Me.ToolStripSeparator1, Me.LimiterÀLaSélectionToolStripMenuItem, Me.ToutVoirToolStripMenuItem, Me.ToolStripSeparator2, Me.AllerEnHautToolStripMenuItem, Me.AllerEnBasToolStripMenuItem, Me.ToolStripSeparator3, Me.TriAscendantDuChampToolStripMenuItem, Me.TriDescendantDuChampToolStripMenuItem})
        Me.VueToolStripMenuItem.Name = "VueToolStripMenuItem"
        Me.VueToolStripMenuItem.Size = New System.Drawing.Size(39, 24)
        Me.VueToolStripMenuItem.Text = "Vue"
        '
        'RéorganisationDesChampsToolStripMenuItem
        '
        Me.RéorganisationDesChampsToolStripMenuItem.Name = "RéorganisationDesChampsToolStripMenuItem"
        Me.RéorganisationDesChampsToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.RéorganisationDesChampsToolStripMenuItem.Text = "Réorganisation des champs"
        Me.RéorganisationDesChampsToolStripMenuItem.Visible = False
        '
        'FigerÀGaucheToolStripMenuItem
        '
        Me.FigerÀGaucheToolStripMenuItem.Name = "FigerÀGaucheToolStripMenuItem"
        Me.FigerÀGaucheToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.FigerÀGaucheToolStripMenuItem.Text = "Figer à gauche du champ"
        '
        'LibérerToolStripMenuItem
        '
        Me.LibérerToolStripMenuItem.Name = "LibérerToolStripMenuItem"
        Me.LibérerToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.LibérerToolStripMenuItem.Text = "Libérer"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'LimiterÀLaSélectionToolStripMenuItem
        '
        Me.LimiterÀLaSélectionToolStripMenuItem.Name = "LimiterÀLaSélectionToolStripMenuItem"
        Me.LimiterÀLaSélectionToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.LimiterÀLaSélectionToolStripMenuItem.Text = "Limiter à la sélection"
        '
        'ToutVoirToolStripMenuItem
        '
        Me.ToutVoirToolStripMenuItem.Name = "ToutVoirToolStripMenuItem"
        Me.ToutVoirToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ToutVoirToolStripMenuItem.Text = "Tout voir"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(216, 6)
        '
        'AllerEnHautToolStripMenuItem
        '
        Me.AllerEnHautToolStripMenuItem.Name = "AllerEnHautToolStripMenuItem"
        Me.AllerEnHautToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.AllerEnHautToolStripMenuItem.Text = "Aller en Haut"
        '
        'AllerEnBasToolStripMenuItem
        '
        Me.AllerEnBasToolStripMenuItem.Name = "AllerEnBasToolStripMenuItem"
        Me.AllerEnBasToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.AllerEnBasToolStripMenuItem.Text = "Aller en bas"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(216, 6)
        '
        'TriAscendantDuChampToolStripMenuItem
        '
        Me.TriAscendantDuChampToolStripMenuItem.Name = "TriAscendantDuChampToolStripMenuItem"
        Me.TriAscendantDuChampToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.TriAscendantDuChampToolStripMenuItem.Text = "Tri ascendant du champ"
        '
        'TriDescendantDuChampToolStripMenuItem
        '
        Me.TriDescendantDuChampToolStripMenuItem.Name = "TriDescendantDuChampToolStripMenuItem"
        Me.TriDescendantDuChampToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.TriDescendantDuChampToolStripMenuItem.Text = "Tri descendant du champ"
        '
        'SélectionToolStripMenuItem
        '
        Me.SélectionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tout_selToolStripMenuItem, Me.Inverser_selToolStripMenuItem, Me.Annuler_selToolStripMenuItem, Me.Expression_selToolStripMenuItem, Me.ExporterToolStripMenuItem, Me.CopierToolStripMenuItem, Me.ToolStripSeparator4, Me.PointageToolStripMenuItem})
        Me.SélectionToolStripMenuItem.Name = "SélectionToolStripMenuItem"
        Me.SélectionToolStripMenuItem.Size = New System.Drawing.Size(67, 24)
        Me.SélectionToolStripMenuItem.Text = "Sélection"
        '
        'Tout_selToolStripMenuItem
        '
        Me.Tout_selToolStripMenuItem.Name = "Tout_selToolStripMenuItem"
        Me.Tout_selToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.Tout_selToolStripMenuItem.Text = "Tout"
        '
        'Inverser_selToolStripMenuItem
        '
        Me.Inverser_selToolStripMenuItem.Name = "Inverser_selToolStripMenuItem"
        Me.Inverser_selToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.Inverser_selToolStripMenuItem.Text = "Inverser"
        '
        'Annuler_selToolStripMenuItem
        '
        Me.Annuler_selToolStripMenuItem.Name = "Annuler_selToolStripMenuItem"
        Me.Annuler_selToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.Annuler_selToolStripMenuItem.Text = "Annuler"
        '
        'Expression_selToolStripMenuItem
        '
        Me.Expression_selToolStripMenuItem.Name = "Expression_selToolStripMenuItem"
        Me.Expression_selToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.Expression_selToolStripMenuItem.Text = "Expression"
        '
        'ExporterToolStripMenuItem
        '
        Me.ExporterToolStripMenuItem.Name = "ExporterToolStripMenuItem"
        Me.ExporterToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.ExporterToolStripMenuItem.Text = "Exporter"
        '
        'CopierToolStripMenuItem
        '
        Me.CopierToolStripMenuItem.Name = "CopierToolStripMenuItem"
        Me.CopierToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.CopierToolStripMenuItem.Text = "Copier"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(127, 6)
        '
        'PointageToolStripMenuItem
        '
        Me.PointageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SeDéplacerToolStripMenuItem, Me.ZoomerToolStripMenuItem1, Me.SituerToolStripMenuItem})
        Me.PointageToolStripMenuItem.Name = "PointageToolStripMenuItem"
        Me.PointageToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.PointageToolStripMenuItem.Text = "Pointage"
        '
        'SeDéplacerToolStripMenuItem
        '
        Me.SeDéplacerToolStripMenuItem.Name = "SeDéplacerToolStripMenuItem"
        Me.SeDéplacerToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.SeDéplacerToolStripMenuItem.Text = "Se déplacer"
        '
        'ZoomerToolStripMenuItem1
        '
        Me.ZoomerToolStripMenuItem1.Name = "ZoomerToolStripMenuItem1"
        Me.ZoomerToolStripMenuItem1.Size = New System.Drawing.Size(134, 22)
        Me.ZoomerToolStripMenuItem1.Text = "Zoomer"
        '
        'SituerToolStripMenuItem
        '
        Me.SituerToolStripMenuItem.Name = "SituerToolStripMenuItem"
        Me.SituerToolStripMenuItem.Size = New System.Drawing.Size(134, 22)
        Me.SituerToolStripMenuItem.Text = "Situer"
        '
        'OutilsToolStripMenuItem
        '
        Me.OutilsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CalculerToolStripMenuItem, Me.FonctionToolStripMenuItem, Me.JoindreToolStripMenuItem, Me.GéométrieToolStripMenuItem})
        Me.OutilsToolStripMenuItem.Name = "OutilsToolStripMenuItem"
        Me.OutilsToolStripMenuItem.Size = New System.Drawing.Size(50, 24)
        Me.OutilsToolStripMenuItem.Text = "Outils"
        Me.OutilsToolStripMenuItem.Visible = False
        '
        'CalculerToolStripMenuItem
        '
        Me.CalculerToolStripMenuItem.Name = "CalculerToolStripMenuItem"
        Me.CalculerToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.CalculerToolStripMenuItem.Text = "Calculer"
        '
        'FonctionToolStripMenuItem
        '
        Me.FonctionToolStripMenuItem.Name = "FonctionToolStripMenuItem"
        Me.FonctionToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.FonctionToolStripMenuItem.Text = "Fonctions"
        '
        'JoindreToolStripMenuItem
        '
        Me.JoindreToolStripMenuItem.Name = "JoindreToolStripMenuItem"
        Me.JoindreToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.JoindreToolStripMenuItem.Text = "Joindre"
        '
        'GéométrieToolStripMenuItem
        '
        Me.GéométrieToolStripMenuItem.Name = "GéométrieToolStripMenuItem"
        Me.GéométrieToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.GéométrieToolStripMenuItem.Text = "Géométrie"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripComboBox1, Me.ToolStripLabel2, Me.ToolStripLabel3, Me.ToolStripButton8, Me.ToolStripButton13, Me.ToolStripButton12, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton9, Me.ToolStripButton7, Me.ToolStripButton5, Me.ToolStripButton10, Me.ToolStripButton6, Me.ToolStripButton11})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 28)
        Me.ToolStrip1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 8)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(532, 27)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(46, 24)
        Me.ToolStripLabel1.Text = "Champ"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoSize = False
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.Size = New System.Drawing.Size(128, 23)
        Me.ToolStripComboBox1.ToolTipText = "Champ de référence"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(31, 24)
        Me.ToolStripLabel2.Text = "Type"
        Me.ToolStripLabel2.ToolTipText = "Type de champ"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(0, 24)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton8.Text = "ToolStripButton8"
        Me.ToolStripButton8.ToolTipText = "Aller sur le champ de référence"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton13.Image = My.Resources.Resources._8726499_sort_amount_up_icon_1_
        Me.ToolStripButton13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton13.Text = "ToolStripButton13"
        Me.ToolStripButton13.ToolTipText = "Tri ascendant"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton12.Image = My.Resources.Resources._8726397_sort_amount_down_icon
        Me.ToolStripButton12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton12.Text = "ToolStripButton12"
        Me.ToolStripButton12.ToolTipText = "Tri descendant"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        Me.ToolStripButton1.ToolTipText = "Zoomer sur la sélection"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        Me.ToolStripButton2.ToolTipText = "Limiter à la sélection"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton3.Text = "ToolStripButton3"
        Me.ToolStripButton3.ToolTipText = "Tout  voir"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton4.Text = "ToolStripButton4"
        Me.ToolStripButton4.ToolTipText = "Calculer un champ"
        Me.ToolStripButton4.Visible = False
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton9.Image = CType(resources.GetObject("ToolStripButton9.Image"), System.Drawing.Image)
        Me.ToolStripButton9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton9.Text = "ToolStripButton9"
        Me.ToolStripButton9.ToolTipText = "Appliquer une fonction"
        Me.ToolStripButton9.Visible = False
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton7.Image = My.Resources.Resources.edit_gris_cercle
        Me.ToolStripButton7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton7.Text = "ToolStripButton7"
        Me.ToolStripButton7.ToolTipText = "Annuler l'édition"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = My.Resources.Resources.edit
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton5.Text = "ToolStripButton5"
        Me.ToolStripButton5.ToolTipText = "Mode édition"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton10.Image = My.Resources.Resources.vector
        Me.ToolStripButton10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton10.Text = "ToolStripButton10"
        Me.ToolStripButton10.ToolTipText = "Calculer la géométrie"
        Me.ToolStripButton10.Visible = False
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton6.Image = CType(resources.GetObject("ToolStripButton6.Image"), System.Drawing.Image)
        Me.ToolStripButton6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton6.Text = "ToolStripButton6"
        Me.ToolStripButton6.ToolTipText = "Joindre par attributs"
        Me.ToolStripButton6.Visible = False
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton11.Image = CType(resources.GetObject("ToolStripButton11.Image"), System.Drawing.Image)
        Me.ToolStripButton11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Size = New System.Drawing.Size(24, 24)
        Me.ToolStripButton11.Text = "ToolStripButton11"
        Me.ToolStripButton11.Visible = False
        '
        'StatusStrip1
        '
        Me.StatusStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripSplitButton2})
        Me.StatusStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 315)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(532, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'ToolStripSplitButton2
        '
        Me.ToolStripSplitButton2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSplitButton2.BackColor = System.Drawing.SystemColors.Window
        Me.ToolStripSplitButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SeDéplacerToolStripMenuItem1, Me.ZoomerToolStripMenuItem, Me.SituerToolStripMenuItem1})
        Me.ToolStripSplitButton2.Image = CType(resources.GetObject("ToolStripSplitButton2.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton2.Name = "ToolStripSplitButton2"
        Me.ToolStripSplitButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToolStripSplitButton2.Size = New System.Drawing.Size(54, 20)
        Me.ToolStripSplitButton2.Text = "Mode"
        Me.ToolStripSplitButton2.ToolTipText = "Mode de ciblage"
        '
        'SeDéplacerToolStripMenuItem1
        '
        Me.SeDéplacerToolStripMenuItem1.Name = "SeDéplacerToolStripMenuItem1"
        Me.SeDéplacerToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.SeDéplacerToolStripMenuItem1.Text = "Se déplacer"
        '
        'ZoomerToolStripMenuItem
        '
        Me.ZoomerToolStripMenuItem.Name = "ZoomerToolStripMenuItem"
        Me.ZoomerToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ZoomerToolStripMenuItem.Text = "Zoomer"
        '
        'SituerToolStripMenuItem1
        '
        Me.SituerToolStripMenuItem1.Name = "SituerToolStripMenuItem1"
        Me.SituerToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.SituerToolStripMenuItem1.Text = "Situer"
        '
        'Table
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 337)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Table"
        Me.ShowIcon = False
        Me.Text = "Table attributaire"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
