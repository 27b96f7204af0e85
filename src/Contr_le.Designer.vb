<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Contrôle
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Legend1 = New LegendControl.Legend()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Legend2 = New LegendControl.Legend()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Legend3 = New LegendControl.Legend()
        Me.ContextMenuStrip3l = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZoomSurLaCoucheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerLaCoucheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.menu_table = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenommerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SymbologieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterLesSourcesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterUneMoyenneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip3v = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZoomSurLaCoucheToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerLaCoucheToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenommerToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SymbologieToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExporterLesSourcesToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip3g = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ZoomSurLaCoucheToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SupprimerLaCoucheToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenommerToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SymbologieToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenommerLeGroupeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.ContextMenuStrip3l.SuspendLayout()
        Me.ContextMenuStrip3v.SuspendLayout()
        Me.ContextMenuStrip3g.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(264, 521)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Legend1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(256, 492)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Formes"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Legend1
        '
        Me.Legend1.BackColor = System.Drawing.Color.White
        Me.Legend1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Legend1.Location = New System.Drawing.Point(0, 0)
        Me.Legend1.Name = "Legend1"
        Me.Legend1.Size = New System.Drawing.Size(256, 492)
        Me.Legend1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Legend2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(256, 492)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "ACP"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Legend2
        '
        Me.Legend2.BackColor = System.Drawing.Color.White
        Me.Legend2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Legend2.Location = New System.Drawing.Point(0, 0)
        Me.Legend2.Name = "Legend2"
        Me.Legend2.Size = New System.Drawing.Size(256, 492)
        Me.Legend2.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Legend3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(256, 492)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Géographie"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Legend3
        '
        Me.Legend3.BackColor = System.Drawing.Color.White
        Me.Legend3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Legend3.Location = New System.Drawing.Point(0, 0)
        Me.Legend3.Name = "Legend3"
        Me.Legend3.Size = New System.Drawing.Size(256, 492)
        Me.Legend3.TabIndex = 0
        '
        'ContextMenuStrip3l
        '
        Me.ContextMenuStrip3l.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomSurLaCoucheToolStripMenuItem, Me.SupprimerLaCoucheToolStripMenuItem, Me.menu_table, Me.RenommerToolStripMenuItem, Me.SymbologieToolStripMenuItem, Me.ExporterLesSourcesToolStripMenuItem1, Me.ExporterUneMoyenneToolStripMenuItem})
        Me.ContextMenuStrip3l.Name = "ContextMenuStrip3l"
        Me.ContextMenuStrip3l.Size = New System.Drawing.Size(230, 158)
        '
        'ZoomSurLaCoucheToolStripMenuItem
        '
        Me.ZoomSurLaCoucheToolStripMenuItem.Name = "ZoomSurLaCoucheToolStripMenuItem"
        Me.ZoomSurLaCoucheToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ZoomSurLaCoucheToolStripMenuItem.Text = "Zoom sur la couche"
        '
        'SupprimerLaCoucheToolStripMenuItem
        '
        Me.SupprimerLaCoucheToolStripMenuItem.Name = "SupprimerLaCoucheToolStripMenuItem"
        Me.SupprimerLaCoucheToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.SupprimerLaCoucheToolStripMenuItem.Text = "Supprimer la couche"
        '
        'menu_table
        '
        Me.menu_table.Name = "menu_table"
        Me.menu_table.Size = New System.Drawing.Size(229, 22)
        Me.menu_table.Text = "Table attributaire"
        '
        'RenommerToolStripMenuItem
        '
        Me.RenommerToolStripMenuItem.Name = "RenommerToolStripMenuItem"
        Me.RenommerToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.RenommerToolStripMenuItem.Text = "Renommer"
        '
        'SymbologieToolStripMenuItem
        '
        Me.SymbologieToolStripMenuItem.Name = "SymbologieToolStripMenuItem"
        Me.SymbologieToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.SymbologieToolStripMenuItem.Text = "Symbologie"
        '
        'ExporterLesSourcesToolStripMenuItem1
        '
        Me.ExporterLesSourcesToolStripMenuItem1.Name = "ExporterLesSourcesToolStripMenuItem1"
        Me.ExporterLesSourcesToolStripMenuItem1.Size = New System.Drawing.Size(229, 22)
        Me.ExporterLesSourcesToolStripMenuItem1.Text = "Exporter les entités sources"
        '
        'ExporterUneMoyenneToolStripMenuItem
        '
        Me.ExporterUneMoyenneToolStripMenuItem.Name = "ExporterUneMoyenneToolStripMenuItem"
        Me.ExporterUneMoyenneToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ExporterUneMoyenneToolStripMenuItem.Text = "Exporter une moyenne"
        '
        'ContextMenuStrip3v
        '
        Me.ContextMenuStrip3v.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomSurLaCoucheToolStripMenuItem2, Me.SupprimerLaCoucheToolStripMenuItem2, Me.TableToolStripMenuItem2, Me.RenommerToolStripMenuItem2, Me.SymbologieToolStripMenuItem2, Me.ExporterLesSourcesToolStripMenuItem2})
        Me.ContextMenuStrip3v.Name = "ContextMenuStrip3v"
        Me.ContextMenuStrip3v.Size = New System.Drawing.Size(230, 136)
        '
        'ZoomSurLaCoucheToolStripMenuItem2
        '
        Me.ZoomSurLaCoucheToolStripMenuItem2.Name = "ZoomSurLaCoucheToolStripMenuItem2"
        Me.ZoomSurLaCoucheToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.ZoomSurLaCoucheToolStripMenuItem2.Text = "Zoom sur la couche"
        '
        'SupprimerLaCoucheToolStripMenuItem2
        '
        Me.SupprimerLaCoucheToolStripMenuItem2.Name = "SupprimerLaCoucheToolStripMenuItem2"
        Me.SupprimerLaCoucheToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.SupprimerLaCoucheToolStripMenuItem2.Text = "Supprimer la couche"
        '
        'TableToolStripMenuItem2
        '
        Me.TableToolStripMenuItem2.Name = "TableToolStripMenuItem2"
        Me.TableToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.TableToolStripMenuItem2.Text = "Table attributaire"
        '
        'RenommerToolStripMenuItem2
        '
        Me.RenommerToolStripMenuItem2.Name = "RenommerToolStripMenuItem2"
        Me.RenommerToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.RenommerToolStripMenuItem2.Text = "Renommer"
        '
        'SymbologieToolStripMenuItem2
        '
        Me.SymbologieToolStripMenuItem2.Name = "SymbologieToolStripMenuItem2"
        Me.SymbologieToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.SymbologieToolStripMenuItem2.Text = "Symbologie"
        '
        'ExporterLesSourcesToolStripMenuItem2
        '
        Me.ExporterLesSourcesToolStripMenuItem2.Name = "ExporterLesSourcesToolStripMenuItem2"
        Me.ExporterLesSourcesToolStripMenuItem2.Size = New System.Drawing.Size(229, 22)
        Me.ExporterLesSourcesToolStripMenuItem2.Text = "Exporter les entités sources"
        '
        'ContextMenuStrip3g
        '
        Me.ContextMenuStrip3g.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomSurLaCoucheToolStripMenuItem3, Me.SupprimerLaCoucheToolStripMenuItem3, Me.TableToolStripMenuItem3, Me.RenommerToolStripMenuItem3, Me.SymbologieToolStripMenuItem3, Me.RenommerLeGroupeToolStripMenuItem})
        Me.ContextMenuStrip3g.Name = "ContextMenuStrip3g"
        Me.ContextMenuStrip3g.Size = New System.Drawing.Size(230, 136)
        '
        'ZoomSurLaCoucheToolStripMenuItem3
        '
        Me.ZoomSurLaCoucheToolStripMenuItem3.Name = "ZoomSurLaCoucheToolStripMenuItem3"
        Me.ZoomSurLaCoucheToolStripMenuItem3.Size = New System.Drawing.Size(229, 22)
        Me.ZoomSurLaCoucheToolStripMenuItem3.Text = "Zoom sur la couche"
        '
        'SupprimerLaCoucheToolStripMenuItem3
        '
        Me.SupprimerLaCoucheToolStripMenuItem3.Name = "SupprimerLaCoucheToolStripMenuItem3"
        Me.SupprimerLaCoucheToolStripMenuItem3.Size = New System.Drawing.Size(229, 22)
        Me.SupprimerLaCoucheToolStripMenuItem3.Text = "Supprimer la couche"
        '
        'TableToolStripMenuItem3
        '
        Me.TableToolStripMenuItem3.Name = "TableToolStripMenuItem3"
        Me.TableToolStripMenuItem3.Size = New System.Drawing.Size(229, 22)
        Me.TableToolStripMenuItem3.Text = "Table attributaire"
        '
        'RenommerToolStripMenuItem3
        '
        Me.RenommerToolStripMenuItem3.Name = "RenommerToolStripMenuItem3"
        Me.RenommerToolStripMenuItem3.Size = New System.Drawing.Size(229, 22)
        Me.RenommerToolStripMenuItem3.Text = "Renommer"
        '
        'SymbologieToolStripMenuItem3
        '
        Me.SymbologieToolStripMenuItem3.Name = "SymbologieToolStripMenuItem3"
        Me.SymbologieToolStripMenuItem3.Size = New System.Drawing.Size(229, 22)
        Me.SymbologieToolStripMenuItem3.Text = "Symbologie"
        '
        'RenommerLeGroupeToolStripMenuItem
        '
        Me.RenommerLeGroupeToolStripMenuItem.Name = "RenommerLeGroupeToolStripMenuItem"
        Me.RenommerLeGroupeToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.RenommerLeGroupeToolStripMenuItem.Text = "Renommer le groupe"
        '
        'Contrôle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(264, 521)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "Contrôle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Location = New System.Drawing.Point(10, 120)
        Me.Text = "Contrôle"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ContextMenuStrip3l.ResumeLayout(False)
        Me.ContextMenuStrip3v.ResumeLayout(False)
        Me.ContextMenuStrip3g.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents Legend1 As LegendControl.Legend
    Friend WithEvents Legend2 As LegendControl.Legend
    Friend WithEvents Legend3 As LegendControl.Legend
    Friend WithEvents ContextMenuStrip3l As ContextMenuStrip
    Friend WithEvents ZoomSurLaCoucheToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SupprimerLaCoucheToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents menu_table As ToolStripMenuItem
    Friend WithEvents RenommerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SymbologieToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExporterLesSourcesToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ExporterUneMoyenneToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3v As ContextMenuStrip
    Friend WithEvents ZoomSurLaCoucheToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents SupprimerLaCoucheToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents RenommerToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents SymbologieToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ExporterLesSourcesToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3g As ContextMenuStrip
    Friend WithEvents ZoomSurLaCoucheToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents SupprimerLaCoucheToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents TableToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents RenommerToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents SymbologieToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents RenommerLeGroupeToolStripMenuItem As ToolStripMenuItem
End Class
