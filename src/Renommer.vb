''' <summary>
''' Renames the selected map layer in one of the Principal map controls. Load chooses the map and
''' legend from Interfacex and whichever Contrôle tab accepts focus, then puts the layer name, minus
''' its trailing " (selected/total)" count, into TextBox1. OK cleans the text, rebuilds the name
''' with fresh counts from activshapefile, writes it to layer lay on the map chosen by tabactif and
''' Interfacex, and refreshes the matching legend. TabControl1 stays disabled from Shown until
''' FormClosed, so the tab cannot change while the dialog is open.
''' </summary>
Public Class Renommer

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Parentheses are replaced because Load cuts the name at the last " (". A name containing
        ' one would lose text on the next rename. Semicolons are replaced as well.
        TextBox1.Text = TextBox1.Text.Replace(";", "_")
        TextBox1.Text = TextBox1.Text.Replace("(", "_")
        TextBox1.Text = TextBox1.Text.Replace(")", "_")
        ' These two calls run before the branches that read tabactif, lay and activshapefile.
        Call layactif()
        Call tabact()
        If tabactif = 0 Then
            nom = TextBox1.Text

            ' For example, name "Routes" with 2 of 10 shapes selected gives "Routes (2/10)".
            Dim layername As String = nom & " (" & activshapefile.NumSelected.ToString & "/" & activshapefile.NumShapes.ToString & ")"
            Principal.AxMap1.LayerName(lay) = layername
            Contrôle.Legend1.Refresh()
        End If
        If (Interfacex = 2 Or Interfacex = 3) And tabactif = 1 Then
            nom = TextBox1.Text

            Dim layername As String = nom & " (" & activshapefile.NumSelected.ToString & "/" & activshapefile.NumShapes.ToString & ")"
            Principal.AxMap2.LayerName(lay) = layername
            Contrôle.Legend2.Refresh()

        End If
        If Interfacex = 3 And tabactif = 2 Then
            nom = TextBox1.Text

            Dim layername As String = nom & " (" & activshapefile.NumSelected.ToString & "/" & activshapefile.NumShapes.ToString & ")"
            Principal.AxMap3.LayerName(lay) = layername
            Contrôle.Legend3.Refresh()

        End If
        ' With Interfacex 4, the second tab drives AxMap3 and Legend3.
        If Interfacex = 4 And tabactif = 1 Then
            nom = TextBox1.Text

            Dim layername As String = nom & " (" & activshapefile.NumSelected.ToString & "/" & activshapefile.NumShapes.ToString & ")"
            Principal.AxMap3.LayerName(lay) = layername
            Contrôle.Legend3.Refresh()

        End If

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Renommer_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' This runs after either button closes the form, so the tabs are always re-enabled.
        Contrôle.TabControl1.Enabled = True
    End Sub

    Private Sub Renommer_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Owner = Principal
        ' Focus() both moves focus and returns whether it succeeded. That result is what picks the
        ' tab.
        If Contrôle.TabControl1.TabPages(0).Focus() Then
            Dim layname As String
            layname = Principal.AxMap1.LayerName(Contrôle.Legend1.SelectedLayer)
            ' "Routes (2/10)" has " (" at index 6, so Left keeps "Routes".
            Dim int As Integer = layname.LastIndexOf(" (")
            layname = Strings.Left(layname, int)
            TextBox1.Text = layname
        End If


        If (Interfacex = 2 Or Interfacex = 3) AndAlso Contrôle.TabControl1.TabPages(1).Focus() Then
            Dim layname As String
            layname = Principal.AxMap2.LayerName(Contrôle.Legend2.SelectedLayer)
            Dim int As Integer = layname.LastIndexOf(" (")
            layname = Strings.Left(layname, int)
            TextBox1.Text = layname
        End If
        If Interfacex = 3 AndAlso Contrôle.TabControl1.TabPages(2).Focus() Then
            Dim layname As String
            layname = Principal.AxMap3.LayerName(Contrôle.Legend3.SelectedLayer)
            Dim int As Integer = layname.LastIndexOf(" (")
            layname = Strings.Left(layname, int)
            TextBox1.Text = layname
        End If
        If Interfacex = 4 AndAlso Contrôle.TabControl1.TabPages(1).Focus() Then
            Dim layname As String
            layname = Principal.AxMap3.LayerName(Contrôle.Legend3.SelectedLayer)
            Dim int As Integer = layname.LastIndexOf(" (")
            layname = Strings.Left(layname, int)
            TextBox1.Text = layname
        End If

    End Sub

    Private Sub Renommer_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Contrôle.TabControl1.Enabled = False
    End Sub


End Class
