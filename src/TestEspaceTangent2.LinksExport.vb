' Manages a form built around a map control. Toolbar buttons set the map's cursor mode or zoom to
' full extent. Two menu items write a grid shapefile or a links shapefile to a path the user
' picks. Choosing an entry in the combo box reads a semicolon-separated link table from the
' project folder into the shared arrays modelb and illustr, and sets nblignetot. It then reopens
' sfsc on the matching _LIA shapefile and copies that layer's line colour, width and dash style
' from the main map into fcolorbis, fepaiss and fimage. LN chooses French or English file names,
' folders and dialog text throughout.
Imports System.IO
Imports Accord.MachineLearning
Imports Accord.Math
Imports Accord.Statistics
Imports Accord.Statistics.Analysis
Imports MapWinGIS

Partial Public Class TestEspaceTangent2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Map that the toolbar buttons and the selection handler act on; the handler removes all its
    ''' layers when a different entry is picked.
    ''' </summary>
    Friend WithEvents AxMap2 As AxMapWinGIS.AxMap
    ''' <summary>
    ''' Replaced with a new dialog by each export handler before it is shown, so the filter and
    ''' title set there apply only to that export.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Its SelectedIndex is both the number in the link file name and the index into
    ''' Chargement.ListBox3 that supplies the shapefile name, so the two lists must stay in the same
    ''' order.
    ''' </summary>
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox

    ''' <summary>
    ''' Fits the map view to the combined extent of its layers.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        AxMap2.ZoomToMaxExtents()
    End Sub

    ''' <summary>
    ''' Each of the three cursor buttons assigns a fixed numeric CursorMode to the map; the mode
    ''' stays until another button changes it.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        AxMap2.CursorMode = 2
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        AxMap2.CursorMode = 0
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        AxMap2.CursorMode = 1
    End Sub

    Private Sub Splitter1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles Splitter1.SplitterMoved

    End Sub

    ''' <summary>
    ''' Refits the map whenever the split panel is resized; On Error Resume Next discards any error
    ''' raised by the zoom.
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        On Error Resume Next
        AxMap2.ZoomToMaxExtents()
    End Sub

    ''' <summary>
    ''' Shows the Test_espacetangent form through its default instance.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Test_espacetangent.Show()
    End Sub

    ''' <summary>
    ''' Writes sfgrillemodel to the chosen .shp path. The companion paths come from cutting the last
    ''' four characters off the chosen path, e.g. C:\out\grid.shp gives C:\out\grid, then
    ''' C:\out\grid.dbf, .shx and .prj.
    ''' </summary>
    Private Sub ExporterLaGrilleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExporterLaGrilleToolStripMenuItem.Click
        Dim nomF As String
        Dim chem As String
        Dim chemsh As String
        Dim chemdbf As String
        Dim chemshx As String
        Dim chemprj As String
        SaveFileDialog1 = New SaveFileDialog()
        ' Any LN value other than FR gives the English filter and title.
        If LN = "FR" Then
            SaveFileDialog1.Filter = "Fichiers Shapefile(*.shp)|*.shp"
            SaveFileDialog1.Title = "Exporter la grille"
        Else
            SaveFileDialog1.Filter = "Shapefile(*.shp)|*.shp"
            SaveFileDialog1.Title = "Export the grid"
        End If
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sFileName = SaveFileDialog1.FileName
            ' Old files are deleted only when the .shp itself exists; companion files sitting
            ' beside a missing .shp are left in place.
            If System.IO.File.Exists(SaveFileDialog1.FileName) = True Then
                Try
                    chem = Strings.Left(sFileName, Len(sFileName) - 4)
                    chemsh = chem & ".shp"
                    chemdbf = chem & ".dbf"
                    chemshx = chem & ".shx"
                    chemprj = chem & ".prj"
                    ' Files of the set that are missing are skipped. If one cannot be deleted, the
                    ' error is shown and nothing is written.
                    My.Computer.FileSystem.DeleteFile(sFileName)
                    If File.Exists(chemdbf) Then My.Computer.FileSystem.DeleteFile(chemdbf)
                    If File.Exists(chemshx) Then My.Computer.FileSystem.DeleteFile(chemshx)
                    If File.Exists(chemprj) Then My.Computer.FileSystem.DeleteFile(chemprj)

                Catch ex As Exception
                    MsgBox(ex.ToString)
                    Return
                End Try
            End If
            ' Reached for a new path or after a successful cleanup; a cancelled dialog writes
            ' nothing.
            sfgrillemodel.SaveAs(sFileName)
        End If

    End Sub

    Private Sub ToolStripComboBox1_Click(sender As Object, e As EventArgs) Handles ToolStripComboBox1.Click

    End Sub

    ''' <summary>
    ''' Loads the link table for the picked entry, optionally maps its names to shape indices, and
    ''' prepares sfsc and the line-style globals for that entry.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Dim Typ As String
        Dim Nocl As Integer
        Dim num As Long
        ' Both branches do the same work; the French one reads liaison<n>.txt and the Liaisons
        ' folder and sets a French title, the other reads link<n>.txt and the Links folder.
        If LN = "FR" Then
            Nocl = ToolStripComboBox1.SelectedIndex
            Typ = sfsc.ShapefileType
            num = sfsc.NumShapes
            ' ill counts every line of the file, blank ones included, and becomes the row upper
            ' bound of modelb and illustr; ReDim then gives ill+1 rows, so every non-blank line
            ' has a row.
            Dim ill As Integer = File.ReadAllLines(PathPROJET & "\liaison" & Nocl.ToString & ".txt").Length
            Dim chem As String
            Dim Srchem As StreamReader
            Dim st As String = ""

            chem = PathPROJET & "\liaison" & Nocl.ToString & ".txt"
            Srchem = New System.IO.StreamReader(chem)

            ' Clears the map only when the selection differs from the one stored in illliaisindex,
            ' so picking the same entry again keeps the layers shown.
            If ToolStripComboBox1.SelectedIndex <> illliaisindex Then
                AxMap2.RemoveAllLayers()
                AxMap2.Update()
                Me.Text = "Approximation par le modèle ACP"
            End If

            illliaisindex = ToolStripComboBox1.SelectedIndex

            Dim LineSplit() As Object
            Dim Buf As Long = 0
            Dim nbcol As Long = 0
            ' First pass: Buf ends as the largest number of semicolon-separated fields on any
            ' line. ReadLine returns Nothing at end of file, which ends the loop; blank lines
            ' compare equal to vbNullString and are skipped.
            While st IsNot Nothing
                st = Srchem.ReadLine()
                If st <> vbNullString Then
                    For i = 0 To ill - 1
                        LineSplit = st.Split(";"c)
                        nbcol = LineSplit.Length
                        If nbcol >= Buf Then Buf = nbcol
                    Next

                End If
            End While

            Srchem.Close()
            st = ""
            ' A row whose leading count is n fills columns 0 to n, so it fits only when the
            ' longest line has at least n+2 fields. E.g. 2;A;B; splits into four fields, the last
            ' one empty, so Buf is 4 and columns 0 to 2 hold 2, A and B.
            ReDim modelb(ill, Buf - 2)
            ReDim illustr(ill, Buf - 2)

            Dim indL As Long = 0
            Dim indC As Long = 0
            ' Second pass: the first field of each non-blank line is a count n, and fields 0 to n
            ' are copied into row indL of modelb. modelb(r,0) therefore holds the count and
            ' modelb(r,1..n) the names, while any later fields are dropped. indL ends as the
            ' number of non-blank lines.
            Srchem = New System.IO.StreamReader(PathPROJET & "\liaison" & Nocl.ToString & ".txt")
            While st IsNot Nothing
                st = Srchem.ReadLine()
                If st <> vbNullString Then
                    LineSplit = st.Split(";"c)
                    Dim indSplit As Long = 0
                    For indC = 0 To LineSplit(0)
                        modelb(indL, indC) = LineSplit(indSplit)
                        indSplit += 1
                    Next
                    indL += 1
                End If
            End While
            Srchem.Close()


            ' illustr is filled and nblignetot set only when Chargement.RadioButton3 is checked.
            ' Otherwise illustr stays the empty array just allocated, and nblignetot keeps its
            ' earlier value.
            If Chargement.RadioButton3.Checked = True Then

                For i = 0 To sfpb.NumShapes - 1
                    Dim amp5 As Double = Double.Parse(moyajust(memocherch(i), 1))
                    Dim amp95 As Double = Double.Parse(moyajust(memocherch(i), 2))
                    Dim numcl As Integer = Integer.Parse(moyajust(memocherch(i), 0))

                Next

                Dim co As Integer = 0
                ' Turns each name in modelb into a shape index. For name modelb(k,k1), it scans
                ' every sfpb shape and stores memocherch(k2) wherever column 0 of moyajust at that
                ' index equals the name. When several shapes match, the last one wins; with no
                ' match the cell stays empty. Column 0 copies the count so both arrays share one
                ' layout.
                For k = 0 To indL - 1
                    co = 1
                    illustr(k, 0) = modelb(k, 0)
                    For k1 = 1 To modelb(k, 0)
                        Dim tich As String = modelb(k, co)
                        For k2 = 0 To sfpb.NumShapes - 1
                            If moyajust(memocherch(k2), 0) = tich Then
                                illustr(k, k1) = memocherch(k2)
                            End If
                        Next
                        co += 1
                    Next


                Next
                nblignetot = indL

            End If

            ' Refreshes the legend on Contrôle, then closes sfsc and reopens it on the links
            ' shapefile of the picked entry.
            My.Forms.Contrôle.Legend1.Refresh()
            My.Forms.Contrôle.Legend1.Update()
            sfsc.Close()
            Dim nomliai As String
            ' Takes the ListBox3 item at the same index, keeps the text after its last backslash
            ' and places it in the project's Liaisons folder. It then drops the last four
            ' characters and appends _LIA.shp, so D:\data\roads.shp becomes
            ' PathPROJET\Liaisons\roads_LIA.shp.
            nomliai = Chargement.ListBox3.Items(ToolStripComboBox1.SelectedIndex)
            nomliai = PathPROJET & "\Liaisons\" & Strings.Right(nomliai, Len(nomliai) - InStrRev(nomliai, "\"))
            nomliai = Strings.Left(nomliai, Len(nomliai) - 4)
            nomliai = nomliai & "_LIA.shp"
            sfsc.Open(nomliai)



            Dim sfl As New Shapefile

            Dim shap As New Shapefile
            ' Finds the layer of Principal.AxMap1 whose file name equals that path exactly, then
            ' copies its line colour and width into fcolorbis and fepaiss. fimage gets a
            ' dash-style code: 0 solid, 1 dot, 2 dash-dot-dot, 3 dash-dot, 4 dash. Any other style
            ' leaves fimage unchanged. The search stops at the first match, and with no match all
            ' three globals keep their values.
            For ii = 0 To My.Forms.Principal.AxMap1.NumLayers - 1
                Dim cp As Integer = My.Forms.Principal.AxMap1.LayerPosition(ii)
                Dim hcp As Integer = My.Forms.Principal.AxMap1.LayerHandle(cp)
                Dim nomf As String = My.Forms.Principal.AxMap1.Shapefile(hcp).Filename
                If nomf = nomliai Then
                    Dim sf As Shapefile = My.Forms.Principal.AxMap1.Shapefile(hcp)
                    Dim dopt As ShapeDrawingOptions = optionsdessin(sf)
                    fcolorbis = dopt.LineColor
                    fepaiss = dopt.LineWidth

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsSolid Then
                        fimage = 0
                    End If

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDot Then
                        fimage = 1
                    End If

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot Then
                        fimage = 2
                    End If

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDashDot Then
                        fimage = 3
                    End If
                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDash Then
                        fimage = 4
                    End If
                    Exit For
                End If
            Next


        Else
            ' Same steps as the French branch, using link<n>.txt and an English window title.
            Nocl = ToolStripComboBox1.SelectedIndex
            Typ = sfsc.ShapefileType
            num = sfsc.NumShapes
            Dim ill As Integer = File.ReadAllLines(PathPROJET & "\link" & Nocl.ToString & ".txt").Length
            Dim chem As String
            Dim Srchem As StreamReader
            Dim st As String = ""

            chem = PathPROJET & "\link" & Nocl.ToString & ".txt"
            Srchem = New System.IO.StreamReader(chem)

            If ToolStripComboBox1.SelectedIndex <> illliaisindex Then
                AxMap2.RemoveAllLayers()
                AxMap2.Update()
                Me.Text = "Approximation by the PCA model"
            End If

            illliaisindex = ToolStripComboBox1.SelectedIndex

            Dim LineSplit() As Object
            Dim Buf As Long = 0
            Dim nbcol As Long = 0
            While st IsNot Nothing
                st = Srchem.ReadLine()
                If st <> vbNullString Then
                    For i = 0 To ill - 1
                        LineSplit = st.Split(";"c)
                        nbcol = LineSplit.Length
                        If nbcol >= Buf Then Buf = nbcol
                    Next

                End If
            End While

            Srchem.Close()
            st = ""
            ReDim modelb(ill, Buf - 2)
            ReDim illustr(ill, Buf - 2)

            Dim indL As Long = 0
            Dim indC As Long = 0
            Srchem = New System.IO.StreamReader(PathPROJET & "\link" & Nocl.ToString & ".txt")
            While st IsNot Nothing
                st = Srchem.ReadLine()
                If st <> vbNullString Then
                    LineSplit = st.Split(";"c)
                    Dim indSplit As Long = 0
                    For indC = 0 To LineSplit(0)
                        modelb(indL, indC) = LineSplit(indSplit)
                        indSplit += 1
                    Next
                    indL += 1
                End If
            End While
            Srchem.Close()


            If Chargement.RadioButton3.Checked = True Then

                For i = 0 To sfpb.NumShapes - 1
                    Dim amp5 As Double = Double.Parse(moyajust(memocherch(i), 1))
                    Dim amp95 As Double = Double.Parse(moyajust(memocherch(i), 2))
                    Dim numcl As Integer = Integer.Parse(moyajust(memocherch(i), 0))

                Next

                Dim co As Integer = 0
                For k = 0 To indL - 1
                    co = 1
                    illustr(k, 0) = modelb(k, 0)
                    For k1 = 1 To modelb(k, 0)
                        Dim tich As String = modelb(k, co)
                        For k2 = 0 To sfpb.NumShapes - 1
                            If moyajust(memocherch(k2), 0) = tich Then
                                illustr(k, k1) = memocherch(k2)
                            End If
                        Next
                        co += 1
                    Next


                Next
                nblignetot = indL

            End If

            My.Forms.Contrôle.Legend1.Refresh()
            My.Forms.Contrôle.Legend1.Update()
            sfsc.Close()
            Dim nomliai As String
            nomliai = Chargement.ListBox3.Items(ToolStripComboBox1.SelectedIndex)
            ' The Links folder replaces Liaisons here; the rest of the name rule is the same.
            nomliai = PathPROJET & "\Links\" & Strings.Right(nomliai, Len(nomliai) - InStrRev(nomliai, "\"))
            nomliai = Strings.Left(nomliai, Len(nomliai) - 4)
            nomliai = nomliai & "_LIA.shp"
            sfsc.Open(nomliai)



            Dim sfl As New Shapefile

            Dim shap As New Shapefile
            For ii = 0 To My.Forms.Principal.AxMap1.NumLayers - 1
                Dim cp As Integer = My.Forms.Principal.AxMap1.LayerPosition(ii)
                Dim hcp As Integer = My.Forms.Principal.AxMap1.LayerHandle(cp)
                Dim nomf As String = My.Forms.Principal.AxMap1.Shapefile(hcp).Filename
                If nomf = nomliai Then
                    Dim sf As Shapefile = My.Forms.Principal.AxMap1.Shapefile(hcp)
                    Dim dopt As ShapeDrawingOptions = optionsdessin(sf)
                    fcolorbis = dopt.LineColor
                    fepaiss = dopt.LineWidth

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsSolid Then
                        fimage = 0
                    End If

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDot Then
                        fimage = 1
                    End If

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDashDotDot Then
                        fimage = 2
                    End If

                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDashDot Then
                        fimage = 3
                    End If
                    If dopt.LineStipple = MapWinGIS.tkDashStyle.dsDash Then
                        fimage = 4
                    End If
                    Exit For
                End If
            Next
        End If

        ToolStripComboBox1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Writes shapillust2 to the chosen path with the same cleanup as the grid export. An existing
    ''' .shp and its .dbf, .shx and .prj are deleted first, and a failed delete shows the error and
    ''' aborts before anything is written.
    ''' </summary>
    Private Sub ExporterLesLiaisonsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExporterLesLiaisonsToolStripMenuItem.Click
        Dim nomF As String
        Dim chem As String
        Dim chemsh As String
        Dim chemdbf As String
        Dim chemshx As String
        Dim chemprj As String
        Dim sflcarte As Shapefile = New Shapefile()
        SaveFileDialog1 = New SaveFileDialog()

        If LN = "FR" Then
            SaveFileDialog1.Filter = "Fichiers Shapefile(*.shp)|*.shp"
            SaveFileDialog1.Title = "Exporter les liaisons"
        Else
            SaveFileDialog1.Filter = "Shapefiles(*.shp)|*.shp"
            SaveFileDialog1.Title = "Export the links"
        End If

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sFileName = SaveFileDialog1.FileName
            If System.IO.File.Exists(SaveFileDialog1.FileName) = True Then
                Try
                    chem = Strings.Left(sFileName, Len(sFileName) - 4)
                    chemsh = chem & ".shp"
                    chemdbf = chem & ".dbf"
                    chemshx = chem & ".shx"
                    chemprj = chem & ".prj"
                    My.Computer.FileSystem.DeleteFile(sFileName)
                    If File.Exists(chemdbf) Then My.Computer.FileSystem.DeleteFile(chemdbf)
                    If File.Exists(chemshx) Then My.Computer.FileSystem.DeleteFile(chemshx)
                    If File.Exists(chemprj) Then My.Computer.FileSystem.DeleteFile(chemprj)

                Catch ex As Exception
                    MsgBox(ex.ToString)
                    Return
                End Try
            End If
            shapillust2.SaveAs(sFileName)
        End If
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click

    End Sub

    ''' <summary>
    ''' Moving over the form calls Activate, which brings this window to the front and gives it
    ''' focus without a click.
    ''' </summary>
    Private Sub TestEspaceTangent2_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        Activate()
    End Sub

    Private Sub TestEspaceTangent2_Paint(sender As Object, e As PaintEventArgs) Handles MyBase.Paint

    End Sub

    ''' <summary>
    ''' Toggles acpliaisbol and keeps the button's check mark in step with it. Because this runs on
    ''' MouseDown, the flip happens as the button is pressed.
    ''' </summary>
    Private Sub ToolStripButton5_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButton5.MouseDown
        If acpliaisbol = True Then
            ToolStripButton5.Checked = False
            acpliaisbol = False
        Else
            ToolStripButton5.Checked = True
            acpliaisbol = True
        End If
    End Sub

    Private Sub ToolStripButton1_MouseMove(sender As Object, e As MouseEventArgs) Handles ToolStripButton1.MouseMove

    End Sub

    Private Sub ToolStripButton1_MouseHover(sender As Object, e As EventArgs) Handles ToolStripButton1.MouseHover

    End Sub

    ''' <summary>
    ''' Hovering over this button activates the form, as the other hover handlers do.
    ''' </summary>
    Private Sub ToolStripButton5_MouseHover(sender As Object, e As EventArgs) Handles ToolStripButton5.MouseHover
        Activate()

    End Sub

    ''' <summary>
    ''' Hovering anywhere on the form activates it, so toolbar clicks reach it without a focusing
    ''' click first.
    ''' </summary>
    Private Sub TestEspaceTangent2_MouseHover(sender As Object, e As EventArgs) Handles MyBase.MouseHover

        Activate()
    End Sub

    ''' <summary>
    ''' The whole toolstrip activates the form on hover as well.
    ''' </summary>
    Private Sub ToolStrip1_MouseHover(sender As Object, e As EventArgs) Handles ToolStrip1.MouseHover
        Activate()
    End Sub

    ''' <summary>
    ''' Same toggle for acpillbol, but only while Chargement.RadioButton1 is checked; otherwise
    ''' pressing the button changes neither the flag nor the check mark.
    ''' </summary>
    Private Sub ToolStripButton6_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripButton6.MouseDown
        If Chargement.RadioButton1.Checked = True Then
            If acpillbol = True Then
                ToolStripButton6.Checked = False

                acpillbol = False
            Else
                ToolStripButton6.Checked = True
                acpillbol = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Hovering activates the form, matching the other toolbar buttons.
    ''' </summary>
    Private Sub ToolStripButton6_MouseHover(sender As Object, e As EventArgs) Handles ToolStripButton6.MouseHover
        Activate()

    End Sub
End Class
